Namespace My.Resources
''' <summary>
''' The project's own images (Resources.resx); a module, so that My.Resources.de reaches them.
''' </summary>
Friend Module Resources
    Private ReadOnly resourceMan As New Global.System.Resources.ResourceManager("My.Resources.Resources", GetType(Resources).Assembly)

    Friend ReadOnly Property de() As Bitmap
        Get
            Return CType(resourceMan.GetObject("de"), Bitmap)
        End Get
    End Property
End Module
End Namespace
