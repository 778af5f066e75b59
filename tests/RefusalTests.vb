Public Class RefusalTests
    Implements IClassFixture(Of StandInFixture)

    <Fact>
    Public Sub WrongSecretKeyAndMissingTokenComeBackAsFaults()
        Dim client As New GroovesharkClient() With {.Host = "127.0.0.1"}
        client.SessionID = New initiateSession.initiateSessionRequest(client).MakeRequest().result
        Dim request As New CommunicationToken.GetCommunicationTokenRequest(client)
        ' A key made from any string other than the session id is refused with code 6 and leaves
        ' result empty.
        request.Parameters.secretKey = HashHelper.GetMD5Hash("another session")
        Dim response = request.MakeRequest()
        Assert.Null(response.result)
        Assert.Equal(6, response.fault.code)
        ' The client still has no token, so logoutUser passes the client and session checks and
        ' fails the token check with code 4.
        Assert.Equal(4, New LogoutUser.logoutUserRequest(client).MakeRequest().fault.code)
    End Sub

    <Fact>
    Public Sub RequestWithTheWrongClientFixIsRefused()
        Dim client = StandInFixture.NewClient()
        client.JSQueue = client.HtmlShark
        Dim response = New getCountry.getCountryRequest(client).MakeRequest()
        Assert.Null(response.result)
        Assert.Equal(2, response.fault.code)
    End Sub

    <Fact>
    Public Sub EmptyStreamKeyGetsNoAudio()
        Dim music As New GetMusicStream(StandInFixture.NewClient()) With {.ip = "127.0.0.1"}
        Assert.Throws(Of WebException)(Function() music.MakeRequest())
    End Sub
End Class
