' The stand-in Outlook's inspector: a contact's fields, editable, and Save.
Imports Outlook = Microsoft.Office.Interop.Outlook

Public Class InspectorForm
    Inherits Form

    ''' <summary>
    ''' Only these fields are shown and edited, unlike Outlook's contact inspector, which also shows
    ''' the name, e-mail and full address fields of the contact.
    ''' </summary>
    Public Shared ReadOnly Fields As String() = {"FileAs", "AssistantTelephoneNumber", "BusinessTelephoneNumber", "Business2TelephoneNumber", "BusinessFaxNumber",
        "CallbackTelephoneNumber", "CarTelephoneNumber", "CompanyMainTelephoneNumber", "HomeTelephoneNumber", "Home2TelephoneNumber", "HomeFaxNumber", "ISDNNumber",
        "MobileTelephoneNumber", "OtherTelephoneNumber", "OtherFaxNumber", "PagerNumber", "PrimaryTelephoneNumber", "RadioTelephoneNumber", "TelexNumber",
        "TTYTDDTelephoneNumber", "BusinessAddressCountry", "HomeAddressCountry", "OtherAddressCountry", "Body"}

    Private ReadOnly host As OutlookHost
    Public ReadOnly Contact As Outlook.ContactItem
    Public ReadOnly Inspector As New Outlook.Inspector
    Public ReadOnly Boxes As New Dictionary(Of String, TextBox)
    Public ReadOnly SaveButton As New Button With {.Text = "Speichern", .Dock = DockStyle.Bottom}
    Public Event Saved As EventHandler

    Public Sub New(ByVal host As OutlookHost, ByVal contact As Outlook.ContactItem)
        Me.host = host
        Me.Contact = contact
        Inspector.CurrentItem = contact
        Inspector.Caption = contact.FileAs & " - Kontakt"
        Text = Inspector.Caption
        ClientSize = New Size(460, 640)
        Dim grid As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .AutoScroll = True}
        grid.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 200))
        grid.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
        For Each fieldName In Fields
            Dim box As New TextBox With {.Dock = DockStyle.Fill, .Multiline = fieldName = "Body", .Height = If(fieldName = "Body", 60, 22)}
            Boxes(fieldName) = box
            grid.Controls.Add(New Label With {.Text = fieldName, .AutoSize = True, .Anchor = AnchorStyles.Left})
            grid.Controls.Add(box)
        Next
        Controls.Add(grid)
        Controls.Add(SaveButton)
        AddHandler SaveButton.Click, Sub() SaveContact()
        ShowFields()
    End Sub

    Private Sub ShowFields()
        For Each fieldName In Fields
            Boxes(fieldName).Text = Contact.Field(fieldName)
        Next
    End Sub

    ''' <summary>Takes the changed fields and saves the contact; its events reach the add-in.</summary>
    Public Sub SaveContact()
        For Each fieldName In Fields
            If Boxes(fieldName).Text <> Contact.Field(fieldName) Then Contact.Field(fieldName) = Boxes(fieldName).Text
        Next
        Contact.Save()
        ShowFields()
        RaiseEvent Saved(Me, EventArgs.Empty)
    End Sub

    Protected Overrides Sub OnActivated(ByVal e As EventArgs)
        MyBase.OnActivated(e)
        host.Application.ActiveInspectorValue = Inspector
        host.Application.ActiveWindowValue = Inspector
        host.AppEvents.RaiseInspectorActivate(Inspector, CType(Contact.Parent, Outlook.Folder).Name)
    End Sub

    Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
        host.AppEvents.RaiseInspectorClose(Inspector, CType(Contact.Parent, Outlook.Folder).Name)
        host.Application.ActiveInspectorValue = Nothing
        host.Application.ActiveWindowValue = host.Explorer
        MyBase.OnFormClosed(e)
    End Sub
End Class
