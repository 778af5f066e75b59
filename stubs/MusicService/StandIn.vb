' Stand-in for the music service that the library talks to, which can't be had here; not the
' service itself. It listens on 127.0.0.1, http on port 80 and https on 443 with a self-signed
' certificate that it makes at start and writes as PEM to the file named by its first argument.
' From catalogue.json and audio/ it answers the JSON methods at /more.php and the audio at
' /stream.php; the library maker's update check at /updatecheck.php it always refuses. With
' --old-search it answers searches in the older form.
Public Class StandIn
    Private Class Session
        Public Token As String
        Public UserID As Integer
    End Class

    Private Shared ReadOnly jsqueueMethods As String() = {"getStreamKeyFromSongIDEx", "GetStreamKeysFromSongIDs", "addSongsToQueue", "getCountry"}
    Private ReadOnly catalogue As JsonNode = JsonNode.Parse(File.ReadAllText(Path.Combine(AppContext.BaseDirectory, "catalogue.json")))
    Private ReadOnly songs As JsonNode() = catalogue("songs").AsArray().ToArray()
    Private ReadOnly users As JsonNode() = catalogue("users").AsArray().ToArray()
    Private ReadOnly sessions As New Dictionary(Of String, Session)
    Private ReadOnly streamKeys As New Dictionary(Of String, String)
    Private ReadOnly oldSearch As Boolean

    Public Shared Sub Main(args As String())
        Start(args(0), args.Contains("--old-search")).WaitForShutdown()
    End Sub

    ''' <summary>
    ''' Starts the stand-in and returns once it listens and the certificate is written.
    ''' </summary>
    Public Shared Function Start(certificateFile As String, oldSearch As Boolean) As WebApplication
        Dim names As New SubjectAlternativeNameBuilder()
        names.AddIpAddress(IPAddress.Loopback)
        names.AddDnsName("localhost")
        Dim request As New CertificateRequest("CN=localhost", RSA.Create(2048), HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1)
        request.CertificateExtensions.Add(names.Build())
        Dim certificate = request.CreateSelfSigned(DateTimeOffset.Now.AddDays(-1), DateTimeOffset.Now.AddYears(1))

        Dim builder = WebApplication.CreateBuilder()
        builder.Logging.ClearProviders()
        builder.WebHost.ConfigureKestrel(Sub(options)
                                             options.Listen(IPAddress.Loopback, 80)
                                             options.Listen(IPAddress.Loopback, 443, Sub(listen) listen.UseHttps(certificate))
                                         End Sub)
        Dim app = builder.Build()
        app.Run(AddressOf New StandIn(oldSearch).Answer)
        app.Start()
        File.WriteAllText(certificateFile, certificate.ExportCertificatePem())
        Return app
    End Function

    Private Sub New(oldSearch As Boolean)
        Me.oldSearch = oldSearch
    End Sub

    Private Async Function Answer(context As HttpContext) As Task
        Select Case context.Request.Path.Value
            Case "/more.php"
                Dim request = Await JsonNode.ParseAsync(context.Request.Body)
                Dim reply As JsonObject
                SyncLock sessions
                    reply = More(request, context.Request)
                End SyncLock
                context.Response.ContentType = "application/json"
                Await context.Response.WriteAsync(reply.ToJsonString())
            Case "/stream.php"
                Dim key = If(context.Request.HasFormContentType, (Await context.Request.ReadFormAsync())("streamKey"), context.Request.Query("streamKey")).ToString()
                Dim songID As String = Nothing
                SyncLock sessions
                    streamKeys.TryGetValue(key, songID)
                End SyncLock
                If songID Is Nothing Then
                    context.Response.StatusCode = 404
                Else
                    context.Response.ContentType = "audio/mpeg"
                    Await context.Response.SendFileAsync(AudioFile(songID))
                End If
            Case "/updatecheck.php"
                ' The library maker's build check, a licence-like check: always refused.
                Await context.Response.WriteAsync("0")
            Case Else
                context.Response.StatusCode = 404
        End Select
    End Function

    Private Function More(request As JsonNode, http As HttpRequest) As JsonObject
        Dim method = request("method")?.ToString()
        Dim header = request("header")
        Dim client = header?("client")?.ToString()
        Dim sessionID = If(header?("session")?.ToString(), "")
        Dim token = header?("token")?.ToString()
        Dim p = request("parameters")
        Dim session As Session = Nothing

        If client <> "htmlshark" AndAlso client <> "jsqueue" Then Return Fault(sessionID, 1, "unknown client " & client)
        If client <> If(jsqueueMethods.Contains(method), "jsqueue", "htmlshark") Then Return Fault(sessionID, 2, method & " is not taken from client " & client)
        If method <> "initiateSession" AndAlso Not sessions.TryGetValue(sessionID, session) Then Return Fault(sessionID, 3, "unknown session")
        If method <> "initiateSession" AndAlso method <> "getCommunicationToken" AndAlso (session.Token Is Nothing OrElse session.Token <> token) Then Return Fault(sessionID, 4, "wrong communication token")
        If (method = "getCommunicationToken" OrElse method = "authenticateUser") AndAlso Not http.IsHttps Then Return Fault(sessionID, 5, method & " is taken only over https")

        Dim result As JsonNode = Nothing
        Select Case method
            Case "initiateSession"
                sessionID = RandomNumberGenerator.GetHexString(32, True)
                sessions(sessionID) = New Session()
                result = sessionID
            Case "getCommunicationToken"
                If p?("secretKey")?.ToString() <> Convert.ToHexStringLower(MD5.HashData(System.Text.Encoding.UTF8.GetBytes(sessionID))) Then Return Fault(sessionID, 6, "wrong secret key")
                session.Token = RandomNumberGenerator.GetHexString(13, True)
                result = session.Token
            Case "getCountry"
                result = catalogue("country").DeepClone()
            Case "authenticateUser"
                Dim user = users.FirstOrDefault(Function(u) u("username").ToString() = p("username")?.ToString() AndAlso u("password").ToString() = p("password")?.ToString())
                session.UserID = If(user Is Nothing, 0, CInt(user("userID")))
                result = If(user Is Nothing, New JsonObject From {{"userID", 0}}, New JsonObject From {{"userID", session.UserID}, {"username", user("username").DeepClone()}, {"authRealm", user("authRealm").DeepClone()}})
            Case "logoutUser"
                ' The id of the user whose login ended, 0 when none was.
                result = session.UserID.ToString()
                session.UserID = 0
            Case "getResultsFromSearch"
                Dim found = SongList(songs.Where(Function(s) {"Name", "ArtistName", "AlbumName"}.Any(Function(field) s(field).ToString().Contains(p("query").ToString(), StringComparison.OrdinalIgnoreCase))))
                ' Search results carry SongName where the lists carry Name.
                For Each song As JsonObject In found
                    song("SongName") = song("Name").DeepClone()
                    song.Remove("Name")
                Next
                result = New JsonObject From {{"result", If(oldSearch, found, New JsonObject From {{"Songs", found}})}}
            Case "getAutocomplete"
                result = New JsonArray(songs.Select(Function(s) s("ArtistName").ToString()).Distinct().Where(Function(name) name.StartsWith(p("query").ToString(), StringComparison.OrdinalIgnoreCase)).Select(Function(name) New JsonObject From {{"Name", name}}).ToArray())
            Case "getFavorites"
                Dim user = users.FirstOrDefault(Function(u) u("userID").ToString() = p("userID")?.ToString())
                Dim favorites = songs.Where(Function(s) user IsNot Nothing AndAlso user("favorites").AsArray().Any(Function(id) id.ToString() = s("SongID").ToString()))
                If p("ofWhat")?.ToString() = "Songs" Then
                    result = SongList(favorites)
                Else
                    result = New JsonArray(favorites.GroupBy(Function(s) s("AlbumID").ToString()).Select(Function(album) New JsonObject From {{"AlbumID", album.First()("AlbumID").DeepClone()}, {"Name", album.First()("AlbumName").DeepClone()}, {"ArtistID", album.First()("ArtistID").DeepClone()}, {"ArtistName", album.First()("ArtistName").DeepClone()}}).ToArray())
                End If
            Case "albumGetAllSongs"
                result = SongList(songs.Where(Function(s) s("AlbumID").ToString() = p("albumID")?.ToString()))
            Case "artistGetArtistSongs"
                result = SongList(songs.Where(Function(s) s("ArtistID").ToString() = p("artistID")?.ToString()))
            Case "getStreamKeyFromSongIDEx"
                result = StreamKey(p("songID"), http)
            Case "GetStreamKeysFromSongIDs"
                Dim keys As New JsonObject()
                For Each id In p("songIDs").AsArray()
                    keys(id.ToString()) = StreamKey(id, http)
                Next
                result = keys
            Case "getTokenForSong"
                If FindSong(p("songID")) IsNot Nothing Then result = New JsonObject From {{"Token", RandomNumberGenerator.GetHexString(8, True)}}
            Case "addSongsToQueue"
                result = p("songIDsArtistIDs").AsArray().All(Function(entry) FindSong(entry("songID")) IsNot Nothing)
            Case Else
                Return Fault(sessionID, 7, "unknown method " & method)
        End Select
        Return Reply(sessionID, "result", result)
    End Function

    Private Function StreamKey(songID As JsonNode, http As HttpRequest) As JsonNode
        Dim song = FindSong(songID)
        If song Is Nothing Then Return Nothing
        Dim key = RandomNumberGenerator.GetHexString(40, True)
        Dim id = song("SongID").ToString()
        streamKeys(key) = id
        ' uSecs is the audio's length at 128 kbit/s; the stand-in is one stream server.
        Return New JsonObject From {
            {"uSecs", New FileInfo(AudioFile(id)).Length * 125 \ 2},
            {"FileToken", RandomNumberGenerator.GetHexString(6, True)},
            {"FileID", id},
            {"ts", DateTimeOffset.UtcNow.ToUnixTimeSeconds()},
            {"streamKey", key},
            {"streamServerID", 1},
            {"ip", http.Host.Value}}
    End Function

    Private Function FindSong(songID As JsonNode) As JsonNode
        Return songs.FirstOrDefault(Function(s) s("SongID").ToString() = songID?.ToString())
    End Function

    Private Shared Function SongList(found As IEnumerable(Of JsonNode)) As JsonArray
        Return New JsonArray(found.Select(Function(s) s.DeepClone()).ToArray())
    End Function

    Private Shared Function AudioFile(songID As String) As String
        Return Path.Combine(AppContext.BaseDirectory, "audio", songID & ".mp3")
    End Function

    Private Shared Function Fault(sessionID As String, code As Integer, message As String) As JsonObject
        Return Reply(sessionID, "fault", New JsonObject From {{"code", code}, {"message", message}})
    End Function

    Private Shared Function Reply(sessionID As String, name As String, value As JsonNode) As JsonObject
        Dim answer As New JsonObject From {{"header", New JsonObject From {{"session", sessionID}}}}
        If value IsNot Nothing Then answer(name) = value
        Return answer
    End Function
End Class
