''' <summary>
''' What the requests share: the client fixes, the service's host, and the session and
''' communication token that the caller got from initiateSession and getCommunicationToken.
''' </summary>
Public Class GroovesharkClient
    Public Property HtmlShark As New GrooveFix("htmlshark")
    Public Property JSQueue As New GrooveFix("jsqueue")
    Public Property Host As String
    Public Property SessionID As String
    Public Property CommunicationToken As String

    Public Function GetResponse(request As WebRequest) As WebResponse
        Return request.GetResponse()
    End Function
End Class
