' Wraps a late-bound window object as an IWin32Window by reading its Caption and using that text
' to look up a native window handle.
Imports System.Windows.Forms

Namespace RenreDex

Public Class OutlookWin32Window
    Implements IWin32Window
    Private _windowHandle As IntPtr = IntPtr.Zero

    Public Sub New(windowObject As Object)
        Dim strCaption As String
        Dim objType As Type

        objType = windowObject.GetType()

        ' Reflection reads Caption without a compile-time type reference; a Nothing caption makes
        ' ToString throw.
        strCaption = objType.InvokeMember("Caption", System.Reflection.BindingFlags.GetProperty, Nothing, windowObject, Nothing).ToString()
        _windowHandle = FindWindowByTitle(strCaption, False, False)
    End Sub

    Public ReadOnly Property Handle() As IntPtr Implements IWin32Window.Handle
        Get
            Return _windowHandle
        End Get
    End Property
End Class

End Namespace
