''' <summary>
''' Base of the request classes: posts the JSON request for one method of the service and reads
''' its answer into TResponse.
''' </summary>
Public MustInherit Class GroovesharkRequestBuilder(Of TParams As New, TResponse)
    Protected myWebRequest As HttpWebRequest
    Protected isHttps As Boolean
    Public ReadOnly Property GroovesharkClient As GroovesharkClient
    Public Property Parameters As New TParams

    Public Sub New(client As GroovesharkClient)
        GroovesharkClient = client
    End Sub
    Protected MustOverride Function GetMethodName() As String
    Protected Overridable Function GetRequestUrl() As String
        Return If(isHttps, "https://", "http://") & GroovesharkClient.Host & "/more.php?" & GetMethodName()
    End Function
    Protected Overridable Sub SetHttpHeaders()
        myWebRequest = CType(WebRequest.Create(GetRequestUrl()), HttpWebRequest)
        myWebRequest.Method = "POST"
        myWebRequest.ContentType = "application/json"
    End Sub
    Protected Overridable Function GetClientFix() As GrooveFix
        Return GroovesharkClient.HtmlShark
    End Function
    Public Overridable Function AllowedMobile() As Boolean
        Return False
    End Function
    ''' <summary>
    ''' A fault of the service comes back in the response; it is not thrown.
    ''' </summary>
    Public Overridable Function MakeRequest() As TResponse
        SetHttpHeaders()
        Dim header = New With {.client = GetClientFix().Client, .session = GroovesharkClient.SessionID, .token = GroovesharkClient.CommunicationToken}
        Dim body = System.Text.Encoding.UTF8.GetBytes(JsonConvert.SerializeObject(New With {header, .method = GetMethodName(), .parameters = Parameters}))
        myWebRequest.ContentLength = body.Length
        Using stream = myWebRequest.GetRequestStream()
            stream.Write(body, 0, body.Length)
        End Using
        Using response = GroovesharkClient.GetResponse(myWebRequest), reader = New StreamReader(response.GetResponseStream())
            Return JsonConvert.DeserializeObject(Of TResponse)(reader.ReadToEnd())
        End Using
    End Function
End Class
