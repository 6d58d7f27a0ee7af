Namespace RenreDex
''' <summary>
''' One slot of the format editor (frmTelephoneNumberFormats): the text on its button, the icon,
''' its position among the slots and the mask code it stands for (e.g. "~CC").
''' </summary>
Public Class TelephoneNumberElement
    Public Property Text As String
    Public Property ImageIndex As Integer
    Public Property Position As Integer
    Public Property ShortCut As String

    Public Sub New(ByVal text As String, ByVal imageIndex As Integer, ByVal position As Integer, ByVal shortCut As String)
        Me.Text = text
        Me.ImageIndex = imageIndex
        Me.Position = position
        Me.ShortCut = shortCut
    End Sub
End Class
End Namespace
