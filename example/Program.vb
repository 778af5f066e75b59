' The library used as a caller would: Example HOST USER PASSWORD QUERY.
Module Program
    Sub Main(args As String())
        ' args holds HOST, USER, PASSWORD and QUERY in that order, and a missing one throws
        ' IndexOutOfRangeException where it is first read. The host is set before any request
        ' because each request builds its URL from it.
        Dim client As New GroovesharkClient() With {.Host = args(0)}
        Dim session = New initiateSession.initiateSessionRequest(client).MakeRequest()
        ' The session id must be on the client before the next request, because MakeRequest copies
        ' it into the header of every later request.
        client.SessionID = session.result
        ' Print takes the value as a lambda, so a refused request's empty result is never read.
        Print("session", session, Function() session.result)

        Dim tokenRequest As New CommunicationToken.GetCommunicationTokenRequest(client)
        ' The secret key is derived from the session id just stored. A key made from any other
        ' string is refused with fault 6.
        tokenRequest.Parameters.secretKey = HashHelper.GetMD5Hash(client.SessionID)
        Dim token = tokenRequest.MakeRequest()
        ' Every later request carries this token in its header. The service refuses requests
        ' without it, except initiateSession and getCommunicationToken.
        client.CommunicationToken = token.result
        Print("token", token, Function() token.result)

        Dim country = New getCountry.getCountryRequest(client).MakeRequest()
        Print("country", country, Function() "ID " & country.result.ID)

        Dim login As New AuthenticateUserEx.authenticateUserExRequest(client)
        login.Parameters.username = args(1)
        login.Parameters.password = args(2)
        Dim user = login.MakeRequest()
        Print("user id", user, Function() user.result.userID)

        Dim search As New SearchArtistFix.getSearchArtistResultsRequest(client)
        search.Parameters.query = args(3)
        Dim found = search.MakeRequest()
        Print("songs", found, Function() found.result.result.Songs.Count)
        ' The fault is checked first, because a refused search leaves result as Nothing and
        ' reading Songs would throw.
        If found.fault Is Nothing AndAlso found.result.result.Songs.Count > 0 Then
            For Each song In found.result.result.Songs
                Console.WriteLine("  " & song.SongID & " " & song.Name & " - " & song.ArtistName)
            Next
            Dim keyRequest As New GetStreamKeyFromSongIDEx.GetStreamKeyFromSongIDExRequest(client)
            keyRequest.Parameters.songID = found.result.result.Songs(0).SongID
            ' The whole country object from getCountry goes back as a parameter, not only its ID.
            keyRequest.Parameters.country = country.result
            Dim key = keyRequest.MakeRequest()
            Print("stream key", key, Function() key.result.streamKey)

            ' The stream server, ip and key all come from the same stream-key answer, so they
            ' belong to the first song.
            Dim music As New GetMusicStream(client) With {.ip = key.result.ip, .streamServerId = key.result.streamServerID, .streamKey = key.result.streamKey, .id = keyRequest.Parameters.songID}
            ' Using disposes the audio and the buffer even if copying throws.
            Using audio = music.MakeRequest().result, bytes As New IO.MemoryStream()
                audio.CopyTo(bytes)
                Console.WriteLine("audio: " & bytes.Length & " bytes")
            End Using
        End If

        Dim logout = New LogoutUser.logoutUserRequest(client).MakeRequest()
        Print("logged out user", logout, Function() logout.result)

        Try
            ' This call runs after all the other requests. In the tests, a refused GrooveCheck
            ' leaves HtmlShark sending as grooveshark, and the service then refuses every
            ' htmlshark request.
            Call New GrooveCheck(GetType(GroovesharkClient).Assembly).Create(client)
            Console.WriteLine("GrooveCheck: passed")
        Catch ex As Exception
            Console.WriteLine("GrooveCheck: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Prints what a request answered, or the service's fault when it refused the request.
    ''' </summary>
    Sub Print(label As String, response As IJsonResponse, result As Func(Of Object))
        ' A fault is reported in place of the result, so a refused request prints its code and
        ' message instead of throwing.
        Console.WriteLine(label & ": " & If(response.Fault Is Nothing, result(), "refused, " & response.Fault.code & " " & response.Fault.message))
    End Sub
End Module
