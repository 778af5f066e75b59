Public Class RequestTests
    Implements IClassFixture(Of StandInFixture)

    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test gets a fresh session and token, and
    ''' changes one test makes to the client do not reach the others.
    ''' </summary>
    Private ReadOnly client As GroovesharkClient = StandInFixture.NewClient()

    Private Function SongNames(songs As IEnumerable(Of SearchArtist.SearchArtistResult)) As String()
        Return songs.Select(Function(song) song.SongName).ToArray()
    End Function

    <Fact>
    Public Sub InitiateSessionIssuesTheSession()
        Dim response = New initiateSession.initiateSessionRequest(New GroovesharkClient() With {.Host = "127.0.0.1"}).MakeRequest()
        Assert.Null(response.fault)
        Assert.Matches("^[0-9a-f]{32}$", response.result)
        Assert.Equal(response.result, response.header.session)
    End Sub

    <Fact>
    Public Sub CommunicationTokenIsIssuedForTheSessionsSecretKey()
        ' The token was obtained in NewClient with the MD5 of the session id as the secret key.
        Assert.Matches("^[0-9a-f]{13}$", client.CommunicationToken)
    End Sub

    <Fact>
    Public Sub GetCountryAnswersTheCatalogueCountry()
        Dim country = New getCountry.getCountryRequest(client).MakeRequest().result
        ' Both values are read from the country in catalogue.json, so they change if that file
        ' does.
        Assert.Equal(223, country.ID)
        Assert.Equal(1073741824, country.CC4)
    End Sub

    <Fact>
    Public Sub LoginGivesTheUserAndAWrongPasswordUserIDZero()
        Dim login As New AuthenticateUserEx.authenticateUserExRequest(client)
        login.Parameters.username = "alice"
        login.Parameters.password = "secret"
        Dim user = login.MakeRequest().result
        Assert.Equal({42, 1}, {user.userID, user.authRealm})
        Assert.Equal("alice", user.username)
        login.Parameters.password = "wrong"
        Assert.Equal(0, login.MakeRequest().result.userID)
    End Sub

    <Fact>
    Public Sub LogoutEndsTheLogin()
        Dim login As New AuthenticateUserEx.authenticateUserExRequest(client)
        login.Parameters.username = "bob"
        login.Parameters.password = "hunter2"
        login.MakeRequest()
        ' logoutUser answers the id of the user who was logged in, as a string, and clears it. The
        ' second call therefore answers "0".
        Assert.Equal("7", New LogoutUser.logoutUserRequest(client).MakeRequest().result)
        Assert.Equal("0", New LogoutUser.logoutUserRequest(client).MakeRequest().result)
    End Sub

    <Fact>
    Public Sub SearchFindsSongsAndCopiesSongNameToName()
        Dim search As New SearchArtistFix.getSearchArtistResultsRequest(client)
        search.Parameters.query = "LOVE"
        Dim songs = search.MakeRequest().result.result.Songs
        Assert.Equal({"Love in the Harbour", "Lantern Love", "Lovesick Rain", "Love Me Slowly"}, songs.Select(Function(song) song.Name))
    End Sub

    <Fact>
    Public Sub ArtistAutocompleteGivesTheArtistsStartingWithTheQuery()
        Dim autocomplete As New ArtistAutocomplete.getArtistAutocompleteResultsRequest(client)
        ' Only distinct artist names that start with the query match, again without regard to
        ' case.
        autocomplete.Parameters.query = "the"
        Assert.Equal({"The Quiet Orchard"}, autocomplete.MakeRequest().result.Select(Function(artist) artist.Name))
    End Sub

    <Fact>
    Public Sub FavoritesGiveTheUsersSongsOrAlbums()
        Dim favorites As New getFavorites.getFavoritesResultsRequest(client)
        ' The userID is compared as text with the catalogue's ids. While ofWhat is unset, the
        ' answer is the user's songs.
        favorites.Parameters.userID = "42"
        Assert.Equal({"Love in the Harbour", "Lantern Love", "Lovesick Rain"}, SongNames(favorites.MakeRequest().result))
        ' Any other ofWhat value groups the favorites by AlbumID, in the order each album first
        ' appears.
        favorites.Parameters.ofWhat = "Albums"
        Assert.Equal({"Night Ferry", "Lanterns", "Orchard Lights"}, SongNames(favorites.MakeRequest().result))
    End Sub

    <Fact>
    Public Sub AlbumGetSongsGivesTheAlbumsSongsWithSongName()
        Dim album As New albumGetSongs.albumGetSongsRequest(client)
        album.Parameters.albumID = 21
        Assert.Equal({"Apple Blossom", "Lovesick Rain", "Quiet Hours"}, SongNames(album.MakeRequest().result))
    End Sub

    <Fact>
    Public Sub ArtistGetSongsGivesTheArtistsSongsWithSongName()
        Dim artist As New artistGetSongs.artistGetSongsRequest(client)
        artist.Parameters.artistID = 3
        Assert.Equal({"Undertow", "Love Me Slowly", "Tidewater"}, SongNames(artist.MakeRequest().result))
    End Sub

    <Fact>
    Public Sub StreamKeyIsIssuedForASong()
        Dim request As New GetStreamKeyFromSongIDEx.GetStreamKeyFromSongIDExRequest(client)
        request.Parameters.songID = 101
        Dim key = request.MakeRequest().result
        Assert.Matches("^[0-9a-f]{40}$", key.streamKey)
        Assert.Equal("101", key.FileID)
        Assert.Equal("http://127.0.0.1/stream.php?streamKey=" & key.streamKey, key.DirectUrl())
    End Sub

    <Fact>
    Public Sub StreamKeysAreIssuedForEachSong()
        Dim request As New GetStreamKeysFromSongIDs.GetStreamKeysFromSongIDsRequest(client)
        request.Parameters.songIDs = New List(Of Integer) From {102, 203}
        Dim keys = request.MakeRequest().result
        ' The answer is keyed by song id, and each key is drawn separately, so two songs never
        ' share a key here.
        Assert.Equal({"102", "203"}, {keys(102).FileID, keys(203).FileID})
        Assert.NotEqual(keys(102).streamKey, keys(203).streamKey)
    End Sub

    <Fact>
    Public Sub TokenForSongIsIssued()
        Dim request As New GetTokenForSong.GetTokenForSongRequest(client)
        request.Parameters.songID = "105"
        Assert.Matches("^[0-9a-f]{8}$", request.MakeRequest().result.Token)
    End Sub

    <Fact>
    Public Sub AddSongsToQueueIsTrueOnlyWhenEverySongExists()
        Dim queue As New addSongsToQueue.Request(client)
        queue.Parameters.songIDsArtistIDs = New List(Of addSongsToQueue.songIdArtistId) From {New addSongsToQueue.songIdArtistId With {.songID = 101, .artistID = 1}, New addSongsToQueue.songIdArtistId With {.songID = 301, .artistID = 3}}
        Assert.True(queue.MakeRequest().result)
        queue.Parameters.songIDsArtistIDs(1).songID = 999
        ' One unknown song id turns the whole answer false rather than into a fault.
        Assert.False(queue.MakeRequest().result)
    End Sub

    <Fact>
    Public Sub GetMusicStreamReadsTheSongsAudio()
        Dim request As New GetStreamKeyFromSongIDEx.GetStreamKeyFromSongIDExRequest(client)
        request.Parameters.songID = 104
        Dim key = request.MakeRequest().result
        Dim music As New GetMusicStream(client) With {.ip = key.ip, .streamServerId = key.streamServerID, .streamKey = key.streamKey, .id = 104}
        Using audio = music.MakeRequest().result, bytes As New MemoryStream()
            audio.CopyTo(bytes)
            ' The stream must return the song's file byte for byte, which checks that the key is
            ' tied to song 104.
            Assert.Equal(File.ReadAllBytes(Path.Combine(AppContext.BaseDirectory, "audio", "104.mp3")), bytes.ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub GrooveCheckIsRefusedAndThenSoAreHtmlSharkRequests()
        Dim ex = Assert.Throws(Of Exception)(Sub() Call New GrooveCheck(GetType(GroovesharkClient).Assembly).Create(client))
        Assert.Equal("Client error", ex.Message)
        Assert.Equal("grooveshark", client.HtmlShark.Client)
        Dim search As New SearchArtistFix.getSearchArtistResultsRequest(client)
        search.Parameters.query = "love"
        Assert.Equal(1, search.MakeRequest().fault.code)
    End Sub
End Class

Public Class OldSearchTests
    Implements IClassFixture(Of OldSearchStandInFixture)

    <Fact>
    Public Sub OlderSearchFormIsReadAndCopiesSongNameToName()
        Dim search As New SearchArtist.getSearchArtistResultsRequest(StandInFixture.NewClient())
        search.Parameters.query = "orchard"
        Assert.Equal({"Apple Blossom", "Lovesick Rain", "Quiet Hours"}, search.MakeRequest().result.result.Select(Function(song) song.Name))
    End Sub
End Class
