' Stand-in for Microsoft.Office.Core (Office's shared library): the command bars that
' modOutlookSubs' online/offline helpers use. Nothing on a job's path calls them.
Namespace Microsoft.Office.Core
  Public Class CommandBarControl
    Public Property Enabled As Boolean
    Public Property State As Integer
    Public Sub Execute()
    End Sub
  End Class
  Public Class CommandBars
    Public Function FindControl(Optional ByVal type As Object = Nothing, Optional ByVal id As Object = Nothing, Optional ByVal tag As Object = Nothing, Optional ByVal visible As Object = Nothing) As CommandBarControl
      Return Nothing
    End Function
    Public Sub ExecuteMso(ByVal idMso As String)
    End Sub
  End Class
End Namespace

Namespace Microsoft.Office.Core
  ''' <summary>An entry of the host's COMAddIns: the add-ins it has loaded.</summary>
  Public Class COMAddIn
    Public Property Description As String
    Public Property ProgId As String
    Public Property Connect As Boolean
    Public Property [Object] As Object
  End Class
End Namespace
