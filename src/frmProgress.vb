' Declares the public class frmProgress in the RenreDex namespace, with an empty body.
Namespace RenreDex
Public Class frmProgress

End Class
End Namespace
