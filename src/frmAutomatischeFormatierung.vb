Namespace RenreDex
''' <summary>
''' Display-only dialog; btnOk closes it with DialogResult.Cancel, not OK.
''' </summary>
Public Class frmAutomatischeFormatierung
End Class
End Namespace
