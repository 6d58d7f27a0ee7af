Namespace RenreDex
''' <summary>
''' The language list of ucCommonOptions: each item has a text, a flag and a tag (the culture
''' name), and the flag is drawn before the text.
''' </summary>
Public Class LanguageComboBox
    Inherits ComboBox

    ''' <summary>
    ''' ToString returns Text, so wherever the base combo turns an item into text, it shows the
    ''' language name.
    ''' </summary>
    Public Class LanguageItem
        Public Property Text As String
        Public Property Image As Image
        Public Property Tag As Object

        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    ''' <summary>
    ''' This collection shadows the base Items. A caller holding the control as a ComboBox still
    ''' reaches the base list, and the DirectCast in Item fails for any entry not added through Add.
    ''' </summary>
    Public Class LanguageItemCollection
        Private ReadOnly owner As LanguageComboBox

        Public Sub New(ByVal owner As LanguageComboBox)
            Me.owner = owner
        End Sub

        Public Function Add(ByVal text As String, ByVal image As Image, ByVal tag As Object) As Integer
            Return owner.BaseItems.Add(New LanguageItem With {.Text = text, .Image = image, .Tag = tag})
        End Function

        Public Sub Clear()
            owner.BaseItems.Clear()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return owner.BaseItems.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As LanguageItem
            Get
                Return DirectCast(owner.BaseItems(index), LanguageItem)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' With OwnerDrawFixed, every item is painted by OnDrawItem at one fixed height.
    ''' </summary>
    Public Sub New()
        DrawMode = DrawMode.OwnerDrawFixed
        DropDownStyle = ComboBoxStyle.DropDownList
        Items = New LanguageItemCollection(Me)
    End Sub

    Public Shadows ReadOnly Property Items As LanguageItemCollection

    Private ReadOnly Property BaseItems As ComboBox.ObjectCollection
        Get
            Return MyBase.Items
        End Get
    End Property

    ''' <summary>
    ''' The flag is drawn at 16x16, 2 px from the left and centred vertically. With a row 20 px
    ''' high, it sits (20-16)\2 = 2 px below the top. The text starts 20 px further right, or
    ''' directly at the margin if there is no image.
    ''' </summary>
    Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
        e.DrawBackground()
        ' An index of -1 means there is no item to draw, so only the background and focus are
        ' painted.
        If e.Index >= 0 Then
            Dim item As LanguageItem = Items(e.Index)
            Dim x As Integer = e.Bounds.Left + 2
            If item.Image IsNot Nothing Then
                e.Graphics.DrawImage(item.Image, x, e.Bounds.Top + (e.Bounds.Height - 16) \ 2, 16, 16)
                x += 20
            End If
            TextRenderer.DrawText(e.Graphics, item.Text, e.Font, New Point(x, e.Bounds.Top + 1), e.ForeColor)
        End If
        e.DrawFocusRectangle()
        MyBase.OnDrawItem(e)
    End Sub
End Class
End Namespace
