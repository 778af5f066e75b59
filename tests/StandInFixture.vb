' The stand-in of stubs/MusicService, run in the tests' process on 127.0.0.1. The tests trust its
' certificate and send GrooveCheck's update check to it through their own process's settings.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class StandInFixture
    Implements IDisposable

    Private ReadOnly app As Microsoft.AspNetCore.Builder.WebApplication

    Public Sub New()
        Me.New(False)
    End Sub
    Protected Sub New(oldSearch As Boolean)
        Dim certificateFile = Path.GetTempFileName()
        app = MusicService.StandIn.Start(certificateFile, oldSearch)
        Dim certificate = X509Certificate2.CreateFromPem(File.ReadAllText(certificateFile))
        ServicePointManager.ServerCertificateValidationCallback = Function(sender, presented, chain, errors) presented.GetCertHashString() = certificate.Thumbprint
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1", BypassOnLocal:=True)
    End Sub

    ''' <summary>
    ''' A client of the stand-in with a session and its communication token.
    ''' </summary>
    Public Shared Function NewClient() As GroovesharkClient
        Dim client As New GroovesharkClient() With {.Host = "127.0.0.1"}
        client.SessionID = New initiateSession.initiateSessionRequest(client).MakeRequest().result
        Dim request As New CommunicationToken.GetCommunicationTokenRequest(client)
        request.Parameters.secretKey = HashHelper.GetMD5Hash(client.SessionID)
        client.CommunicationToken = request.MakeRequest().result
        Return client
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        app.StopAsync().Wait()
    End Sub
End Class

Public Class OldSearchStandInFixture
    Inherits StandInFixture
    Public Sub New()
        MyBase.New(True)
    End Sub
End Class
