Namespace Utilities
Public Class log
    Public Shared Sub logDebug(source As String, message As String)
        ' Trace.WriteLine takes source as the category, so listeners show it before the message.
        Trace.WriteLine(message, source)
    End Sub
End Class
End Namespace
