''' <summary>
''' The client name that a request is sent as.
''' </summary>
Public Class GrooveFix
    Public ReadOnly Property Client As String
    Public Sub New(client As String)
        Me.Client = client
    End Sub
End Class
