' Defines the request and response models for a remote JSON-style API. Most outer classes group
' three nested types: a params class, a response class implementing IJsonResponse, and a request
' class derived from GroovesharkRequestBuilder(Of params, response). Those request classes only
' supply a method name, plus optional overrides for the isHttps flag, AllowedMobile and
' GetClientFix. GetMusicStream is the exception: it overrides MakeRequest, posts a stream key to
' the host in its ip property, and wraps the raw HTTP reply in an audio stream object. The
' stream-key result types carry ip, streamKey and streamServerID, which are the values
' GetMusicStream takes as properties, and search results can hold such a result in StreamKeyInfo.
Namespace Functions
''' <summary>
''' Unlike the other requests here, this one makes no JSON method call: MakeRequest builds a form
''' POST carrying only streamKey and returns the open HTTP reply inside an audio stream object, so
''' ip and streamKey must be set before calling it.
''' </summary>
Public Class GetMusicStream
    Inherits GroovesharkRequestBuilder(Of GetMusicStreamParams, GetMusicStreamResponse)

    Public Sub New(ByVal client As GroovesharkClient)
        MyBase.New(client)
        ' streamKey starts as Nothing; String.Format renders Nothing as empty text, so a caller
        ' that never sets it sends a body of just "streamKey=" with no value.
        streamKey = Nothing
    End Sub
#Region "params"
    ''' <summary>
    ''' Host for the stream request; GetRequestUrl places it between the http scheme and
    ''' /stream.php, so it must be a bare host (optionally with a port) with no scheme or path.
    ''' </summary>
    Private _ip As String
    Public Property ip() As String
        Get
            Return _ip
        End Get
        Set(ByVal value As String)
            _ip = value
        End Set
    End Property

    ''' <summary>
    ''' Not sent in the request; it is only logged and passed on to the audio stream.
    ''' </summary>
    Private _streamServerId As String
    Public Property streamServerId() As String
        Get
            Return _streamServerId
        End Get
        Set(ByVal value As String)
            _streamServerId = value
        End Set
    End Property

    ''' <summary>
    ''' The only value written into the POST body.
    ''' </summary>
    Private _streamKey As String
    Public Property streamKey() As String
        Get
            Return _streamKey
        End Get
        Set(ByVal value As String)
            _streamKey = value
        End Set
    End Property

    ''' <summary>
    ''' Like streamServerId, used only for logging and handed to the audio stream.
    ''' </summary>
    Private _id As Integer
    Public Property id() As Integer
        Get
            Return _id
        End Get
        Set(ByVal value As Integer)
            _id = value
        End Set
    End Property
    Public Class GetMusicStreamParams

    End Class
#End Region
    ''' <summary>
    ''' An empty method name; the request targets stream.php directly, and MakeRequest here does not
    ''' read this value.
    ''' </summary>
    Protected Overrides Function GetMethodName() As String
        Return ""
    End Function
    ''' <summary>
    ''' The scheme is written into the string, so this request always goes over plain HTTP to the
    ''' stream.php path on the host in ip.
    ''' </summary>
    Protected Overrides Function GetRequestUrl() As String
        Return "http://" & ip & "/stream.php"
    End Function
    ''' <summary>
    ''' Runs the base header setup first, then turns on write buffering and a catch-all Accept,
    ''' because the reply is handed to an audio stream rather than read as a JSON response here.
    ''' </summary>
    Protected Overrides Sub SetHttpHeaders()
        MyBase.SetHttpHeaders()
        myWebRequest.AllowWriteStreamBuffering = True
        myWebRequest.Accept = "*/*"
    End Sub
    ''' <summary>
    ''' Must run after SetHttpHeaders and before GetResponse, because HttpWebRequest rejects header
    ''' changes once GetRequestStream has been called, and the body has to be complete before the
    ''' response is requested. ContentLength is the character count, which equals the byte count
    ''' because ASCII writes one byte per character. For example, a 12-character key gives
    ''' "streamKey=" plus 12 characters, a length of 22.
    ''' </summary>
    Private Sub WriteRequestContent()
        Dim urlEncodedParams = String.Format("streamKey={0}", streamKey)
        myWebRequest.ContentLength = urlEncodedParams.Length
        myWebRequest.ContentType = "application/x-www-form-urlencoded"
        ' Both Using blocks close the writer and the request stream before returning, which
        ' completes the body so GetResponse can send it.
        Using writeStream = myWebRequest.GetRequestStream()
            Using writer = New IO.StreamWriter(writeStream, System.Text.Encoding.ASCII)
                writer.Write(urlEncodedParams)
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Returns the response unchanged.
    ''' </summary>
    Private Function CreateResponse(httpWebResponse As Net.HttpWebResponse) As Net.HttpWebResponse
        Return httpWebResponse
    End Function
    ''' <summary>
    ''' Drives the whole exchange in a fixed order: headers, body, debug logging, then the blocking
    ''' GetResponse call. A WebException from GetResponse, for an error status or a network failure,
    ''' is not caught here and reaches the caller of MakeRequest.
    ''' </summary>
    Private Function GetAudioStream() As Music.GroovesharkAudioStream
        SetHttpHeaders()
        WriteRequestContent()

        Utilities.log.logDebug("GetMusicStream", "ip" & ip)
        Utilities.log.logDebug("GetMusicStream", "streamServerId" & streamServerId)
        Utilities.log.logDebug("GetMusicStream", "streamKey" & streamKey)
        Utilities.log.logDebug("GetMusicStream", "id" & id)
        ' The response is not closed here; it is passed open to the audio stream together with the
        ' client and all four properties, so reading and closing it falls to that object.
        Return New Music.GroovesharkAudioStream(CreateResponse(CType(myWebRequest.GetResponse(), System.Net.HttpWebResponse)), GroovesharkClient, ip, streamServerId, streamKey, id)
    End Function
    ''' <summary>
    ''' Replaces the base request flow entirely: header and fault stay Nothing on the returned
    ''' response, and result holds the audio stream.
    ''' </summary>
    Public Overrides Function MakeRequest() As GetMusicStreamResponse
        Dim myResponse = New GetMusicStreamResponse()
        myResponse.result = GetAudioStream()
        Return myResponse
    End Function
    Public Class GetMusicStreamResponse
        Implements IJsonResponse

        Public Property header As JsonResponseHeader Implements IJsonResponse.Header
        Public Property fault As JsonResponseFault Implements IJsonResponse.Fault
        Public Property result() As Music.GroovesharkAudioStream
    End Class

End Class
''' <summary>
''' Token request sent over HTTPS; its params carry a secretKey, and the token comes back as a plain
''' string in result.
''' </summary>
Public Class CommunicationToken
    Public Class GetCommunicationTokenRequest
        Inherits GroovesharkRequestBuilder(Of GetCommunicationTokenParams, GetCommunicationTokenResponse)

        Public Sub New(client As GroovesharkClient)
            MyBase.New(client)
            ' Among the requests in this file, isHttps is set only here and in
            ' authenticateUserExRequest.
            isHttps = True
        End Sub
        Protected Overrides Function GetMethodName() As String
            Return "getCommunicationToken"
        End Function
        ''' <summary>
        ''' Returns True here, as in initiateSession, both stream-key requests and both search
        ''' requests; every other request keeps the base AllowedMobile.
        ''' </summary>
        Public Overrides Function AllowedMobile() As Boolean
            Return True
        End Function
    End Class
    Public Class GetCommunicationTokenParams
        Public secretKey As String
    End Class

    Public Class GetCommunicationTokenResponse
        Implements IJsonResponse

        Public Property header As JsonResponseHeader Implements IJsonResponse.Header
        Public Property result As String
        Public Property fault As JsonResponseFault Implements IJsonResponse.Fault
    End Class
End Class
''' <summary>
''' Login request: username and password go in the params over HTTPS, and the result gives userID,
''' username and authRealm.
''' </summary>
Public Class AuthenticateUserEx
    Public Class authenticateUserExRequest
        Inherits GroovesharkRequestBuilder(Of authenticateUserExParams, authenticateUserExResponse)

        Public Sub New(ByVal client As GroovesharkClient)
            MyBase.New(client)
            isHttps = True
        End Sub
        Protected Overrides Function GetMethodName() As String
            ' The remote method name sent is authenticateUser, not the class name.
            Return "authenticateUser"
        End Function
    End Class
    Public Class authenticateUserExParams

        Public password As String

        Public username As String

    End Class
    Public Class [MyResult]
        Public userID As Integer
        Public username As String
        Public authRealm As Integer
    End Class
    Public Class authenticateUserExResponse
        Implements IJsonResponse

        Public Property header As JsonResponseHeader Implements IJsonResponse.Header
        Public Property fault As JsonResponseFault Implements IJsonResponse.Fault
        Public Property result() As [MyResult]
    End Class
End Class
''' <summary>
''' Takes no parameters; the result is a single string.
''' </summary>
Public Class initiateSession

    Public Class initiateSessionRequest
        Inherits GroovesharkRequestBuilder(Of initiateSessionParams, initiateSessionResponse)

        Public Sub New(ByVal client As GroovesharkClient)
            MyBase.New(client)
        End Sub
        Protected Overrides Function GetMethodName() As String
            Return "initiateSession"
        End Function
        Public Overrides Function AllowedMobile() As Boolean
            Return True
        End Function
    End Class
    Public Class initiateSessionParams
    End Class
    Public Class initiateSessionResponse
        Implements IJsonResponse

        Public Property header As JsonResponseHeader Implements IJsonResponse.Header
        Public Property fault As JsonResponseFault Implements IJsonResponse.Fault
        Public Property result As String
    End Class
End Class
Public Class GetStreamKeysFromSongIDs
#Region "Params"
    ''' <summary>
    ''' Batch form of GetStreamKeyFromSongIDExParams: it has the same flags and country, but takes a
    ''' list of song IDs instead of one.
    ''' </summary>
    Public Class GetStreamKeysFromSongIDsParams
        Public prefetch As Boolean = False
        Public mobile As Boolean = False
        ''' <summary>
        ''' if Low Quality Bitrate 64kbps 1, else 0
        ''' </summary>
        Public type As Integer = 0

        Public country As GroovesharkCountry
        ''' <summary>
        ''' songIDs has no default and stays Nothing unless the caller assigns a list.
        ''' </summary>
        Public songIDs As List(Of Integer)
    End Class
#End Region
#Region "Response"
    Public Class GetStreamKeysFromSongIDsResponse
        Implements IJsonResponse

        Public Property header As JsonResponseHeader Implements IJsonResponse.Header
        Public Property fault As JsonResponseFault Implements IJsonResponse.Fault
        ''' <summary>
        ''' Holds one stream-key result per Integer key, the same type as the entries of songIDs.
        ''' </summary>
        Public Property result() As Dictionary(Of Integer, GetStreamKeyFromSongIDEx.GetStreamKeyFromSongIDExResult)
    End Class
#End Region
#Region "Request"
    Public Class GetStreamKeysFromSongIDsRequest
        Inherits GroovesharkRequestBuilder(Of GetStreamKeysFromSongIDs.GetStreamKeysFromSongIDsParams, GetStreamKeysFromSongIDs.GetStreamKeysFromSongIDsResponse)

        Public Sub New(ByVal client As GroovesharkClient)
            MyBase.New(client)
        End Sub
        Protected Overrides Function GetMethodName() As String
            Return "GetStreamKeysFromSongIDs"
        End Function

        ''' <summary>
        ''' Both stream-key requests, addSongsToQueue and getCountry return the client's JSQueue
        ''' value here; the other requests keep the base GetClientFix.
        ''' </summary>
        Protected Overrides Function GetClientFix() As GrooveFix
            Return GroovesharkClient.JSQueue
        End Function
        Public Overrides Function AllowedMobile() As Boolean
            Return True
        End Function
    End Class
#End Region
End Class
Public Class GetStreamKeyFromSongIDEx
#Region "Params"
    Public Class GetStreamKeyFromSongIDExParams
        Public mobile As Boolean = False
        Public prefetch As Boolean = False
        ''' <summary>
        ''' if Low Quality Bitrate 64kbps 1, else 0
        ''' </summary>
        Public type As Integer = 0
        Public songID As Integer
        Public country As GroovesharkCountry

    End Class
#End Region
#Region "Response"
    ''' <summary>
    ''' ip and streamKey here are the values GetMusicStream needs in its own ip and streamKey
    ''' properties, and streamServerID matches its streamServerId.
    ''' </summary>
    Public Class GetStreamKeyFromSongIDExResult
        Public uSecs As String
        Public FileToken As String
        Public FileID As String
        Public ts As String
        Public streamKey As String
        Public streamServerID As String
        Public ip As String
        ''' <summary>
        ''' Builds a GET form of the same request GetMusicStream makes: same host and stream.php
        ''' path, but streamKey goes into the query string instead of a POST body, appended as is.
        ''' </summary>
        Public Function DirectUrl() As String
            Return "http://" & ip & "/stream.php?streamKey=" & streamKey
        End Function
    End Class
    Public Class GetStreamKeyFromSongIDExResponse
        Implements IJsonResponse

        Public Property header As JsonResponseHeader Implements IJsonResponse.Header
        Public Property fault As JsonResponseFault Implements IJsonResponse.Fault
        Public Property result() As GetStreamKeyFromSongIDExResult
    End Class
#End Region
#Region "Request"
    Public Class GetStreamKeyFromSongIDExRequest
        Inherits GroovesharkRequestBuilder(Of GetStreamKeyFromSongIDExParams, GetStreamKeyFromSongIDExResponse)

        Public Sub New(ByVal client As GroovesharkClient)
            MyBase.New(client)
        End Sub
        Protected Overrides Function GetMethodName() As String
            Return "getStreamKeyFromSongIDEx"
        End Function

        Protected Overrides Function GetClientFix() As GrooveFix
            Return GroovesharkClient.JSQueue
        End Function
        Public Overrides Function AllowedMobile() As Boolean
            Return True
        End Function
    End Class
#End Region
End Class
''' <summary>
''' Queues songs: each entry pairs a songID with its artistID, the list travels with a songQueueID
''' string, and the result is a Boolean.
''' </summary>
Public Class addSongsToQueue
    Public Class Request
        Inherits GroovesharkRequestBuilder(Of Params, Response)

        Public Sub New(ByVal client As GroovesharkClient)
            MyBase.New(client)
        End Sub
        Protected Overrides Function GetMethodName() As String
            Return "addSongsToQueue"
        End Function

        Protected Overrides Function GetClientFix() As GrooveFix
            Return GroovesharkClient.JSQueue
        End Function
    End Class
    Public Class Params
        Public songIDsArtistIDs As List(Of songIdArtistId)
        Public songQueueID As String
    End Class
    Public Class songIdArtistId
        ''' <summary>
        ''' Each new entry gets source "user" and songQueueSongID 1 until the caller changes them,
        ''' so a list built without changes carries the same songQueueSongID on every entry.
        ''' </summary>
        Public source As String = "user"
        Public songQueueSongID As Integer = 1
        Public artistID As Integer
        Public songID As Integer
    End Class
    Public Class Response
        Implements IJsonResponse

        Public Property header As JsonResponseHeader Implements IJsonResponse.Header
        Public Property fault As JsonResponseFault Implements IJsonResponse.Fault
        Public Property result() As Boolean
    End Class
End Class



''' <summary>
''' Takes no parameters; the result is read into GroovesharkCountry, the same type the stream-key
''' and token params take as country.
''' </summary>
Public Class getCountry
#Region "params"
    Public Class getCountryParams
    End Class
#End Region
#Region "request"
    Public Class getCountryRequest
        Inherits GroovesharkRequestBuilder(Of getCountryParams, getCountryResponse)

        Public Sub New(ByVal client As GroovesharkClient)
            MyBase.New(client)
        End Sub
        Protected Overrides Function GetMethodName() As String
            Return "getCountry"
        End Function

        Protected Overrides Function GetClientFix() As GrooveFix
            Return GroovesharkClient.JSQueue
        End Function
    End Class
#End Region
#Region "Response"
    Public Class getCountryResponse
        Implements IJsonResponse

        Public Property header As JsonResponseHeader Implements IJsonResponse.Header
        Public Property fault As JsonResponseFault Implements IJsonResponse.Fault
        Public Property result() As GroovesharkCountry
    End Class
#End Region
End Class
Public Class GetTokenForSong
#Region "Params"
    Public Class GetTokenForSongParams
        ''' <summary>
        ''' songID is a String here, unlike the Integer songID of the stream-key params.
        ''' </summary>
        Public songID As String
        Public country As GroovesharkCountry
        ''' <summary>
        ''' Filling country in the constructor means a freshly created params object never has it as
        ''' Nothing.
        ''' </summary>
        Public Sub New()
            country = New GroovesharkCountry()
        End Sub
    End Class
#End Region
#Region "Response"
    Public Class GetTokenForSongResponse
        Implements IJsonResponse
        Public Property header As JsonResponseHeader Implements IJsonResponse.Header
        Public Property result() As MyResult
        Public Property fault As JsonResponseFault Implements IJsonResponse.Fault
    End Class
    Public Class MyResult
        Public Token As String
    End Class
#End Region
#Region "Request"
    Public Class GetTokenForSongRequest
        Inherits GroovesharkRequestBuilder(Of GetTokenForSongParams, GetTokenForSongResponse)

        Public Sub New(ByVal client As GroovesharkClient)
            MyBase.New(client)
        End Sub
        Protected Overrides Function GetMethodName() As String
            Return "getTokenForSong"
        End Function
    End Class
#End Region
End Class

''' <summary>
''' Search request sent as getResultsFromSearch, with the results read from a flat list under
''' result.result.
''' </summary>
Public Class SearchArtist
#Region "Params"
    Public Class getSearchArtistResultsParams
        Public query As String
        ''' <summary>
        ''' type defaults to "Songs", while guts and ppOverride default to "0" and an empty string,
        ''' all typed as String.
        ''' </summary>
        Public type As String = "Songs"
        Public guts As String = "0"

        Public [ppOverride] As String = ""

    End Class
#End Region
#Region "Response"

    Public Class MyResult
        Public result As List(Of SearchArtistResult)
    End Class
    Public Class getSearchArtistResultsResponse
        Implements IJsonResponse

        Public Property header As JsonResponseHeader Implements IJsonResponse.Header
        Public Property fault As JsonResponseFault Implements IJsonResponse.Fault

        ''' <summary>
        ''' Setting the property copies SongName into Name for every result, so code reading Name
        ''' gets the song name field. A Nothing value or a Nothing inner list skips the copy. The
        ''' copy happens only at assignment, so items added to the list later keep their own Name.
        ''' </summary>
        Public Property result() As MyResult
            Get
                Return _result
            End Get
            Set(ByVal value As MyResult)
                _result = value
                If _result Is Nothing Then Return
                If _result.result Is Nothing Then Return
                For Each r As SearchArtistResult In _result.result
                    r.Name = r.SongName
                Next
            End Set
        End Property
        Dim _result As MyResult
    End Class
#End Region
#Region "Request"

    ''' <summary>
    ''' Shared song record also used by the favorites, album and artist responses. Those responses
    ''' copy Name into SongName, while search copies SongName into Name, so after either setter both
    ''' fields hold the same text.
    ''' </summary>
    Public Class SearchArtistResult
        Public SongID As Integer
        Public ArtistID As Integer
        Public Flags As String
        Public AlbumID As Integer
        Public TrackNum As String
        Public Score As Double
        Public Name As String
        Public SongName As String
        Public ArtistName As String
        Public AlbumName As String
        Public CoverArtFilename As String
        Public AvgRating As String
        Public Year As String
        Public IsVerified As Byte
        Public SongVerified As Byte
        Public ArtistVerified As Byte
        Public AlbumVerified As Byte
        Public AvgDuration As Double
        Public EstimateDuration As Double
        Public IsLowBitrateAvailable As Byte
        Public QuerySongClicks As Integer
        Public QueryAlbumClicks As Integer
        Public QueryArtistClicks As Integer
        Public SongPlays As Integer
        Public ArtistPlays As Integer
        Public SongClicks As Integer
        Public AlbumCliks As Integer
        Public ArtistClicks As Integer
        Public Popularity As String
        Public TSAdded As String
        Public SphinxWeight As Long
        Public DSName As String
        Public DALName As String
        Public DANName As String
        Public TSAddedInt As Long
        Public Rank As String

        ''' <summary>
        ''' BitRate starts at -1 and StreamKeyInfo at Nothing until they are set; because
        ''' StreamKeyInfo uses the stream-key result type, a search hit can carry the ip and
        ''' streamKey that a GetMusicStream request needs.
        ''' </summary>
        Public BitRate As Integer = -1
        Public StreamKeyInfo As GetStreamKeyFromSongIDEx.GetStreamKeyFromSongIDExResult
    End Class

    Public Class getSearchArtistResultsRequest
        Inherits GroovesharkRequestBuilder(Of getSearchArtistResultsParams, getSearchArtistResultsResponse)

        Public Sub New(ByVal client As GroovesharkClient)
            MyBase.New(client)
        End Sub

        Public Overrides Function AllowedMobile() As Boolean
            Return True
        End Function


        Protected Overrides Function GetMethodName() As String
            Return "getResultsFromSearch"
        End Function
    End Class
    ''' <summary>
    ''' Has the same field list as SearchArtistResult, but every received field is typed as String,
    ''' so numeric values are held as text.
    ''' </summary>
    Public Class SearchArtistResultX
        Public SongID As String
        Public ArtistID As String
        Public Flags As String
        Public AlbumID As String
        Public TrackNum As String
        Public Score As String
        Public Name As String
        Public SongName As String
        Public ArtistName As String
        Public AlbumName As String
        Public CoverArtFilename As String
        Public AvgRating As String
        Public Year As String
        Public IsVerified As String
        Public SongVerified As String
        Public ArtistVerified As String
        Public AlbumVerified As String
        Public AvgDuration As String
        Public EstimateDuration As String
        Public IsLowBitrateAvailable As String
        Public QuerySongClicks As String
        Public QueryAlbumClicks As String
        Public QueryArtistClicks As String
        Public SongPlays As String
        Public ArtistPlays As String
        Public SongClicks As String
        Public AlbumCliks As String
        Public ArtistClicks As String
        Public Popularity As String
        Public TSAdded As String
        Public SphinxWeight As String
        Public DSName As String
        Public DALName As String
        Public DANName As String
        Public TSAddedInt As String
        Public Rank As String

        Public BitRate As Integer = -1
        Public StreamKeyInfo As GetStreamKeyFromSongIDEx.GetStreamKeyFromSongIDExResult
    End Class
#End Region
End Class

''' <summary>
''' Uses the same method name and params as SearchArtist, but reads the reply with the songs nested
''' one level deeper, under result.result.Songs.
''' </summary>
Public Class SearchArtistFix

#Region "Params"
    Public Class getSearchArtistResultsParams
        Public query As String
        Public type As String = "Songs"
        Public guts As String = "0"

        Public [ppOverride] As String = ""

    End Class
#End Region
#Region "Response"

    Public Class MyResult
        Public result As MyResult2
    End Class
    Public Class MyResult2
        Public Songs As List(Of Functions.SearchArtist.SearchArtistResult)
    End Class
    Public Class getSearchArtistResultsResponse
        Implements IJsonResponse

        Public Property header As JsonResponseHeader Implements IJsonResponse.Header
        Public Property fault As JsonResponseFault Implements IJsonResponse.Fault

        ''' <summary>
        ''' Like the SearchArtist setter, it copies SongName into Name. It walks
        ''' _result.result.Songs directly, so an assigned value must contain both the inner result
        ''' and its Songs list.
        ''' </summary>
        Public Property result() As MyResult
            Get
                Return _result
            End Get
            Set(ByVal value As MyResult)
                _result = value

                For Each r As SearchArtist.SearchArtistResult In _result.result.Songs
                    r.Name = r.SongName
                Next
            End Set
        End Property
        Dim _result As MyResult
    End Class
#End Region
#Region "Request"


    Public Class getSearchArtistResultsRequest
        Inherits GroovesharkRequestBuilder(Of getSearchArtistResultsParams, getSearchArtistResultsResponse)

        Public Sub New(ByVal client As GroovesharkClient)
            MyBase.New(client)
        End Sub

        Public Overrides Function AllowedMobile() As Boolean
            Return True
        End Function


        Protected Overrides Function GetMethodName() As String
            Return "getResultsFromSearch"
        End Function
    End Class
#End Region
End Class

''' <summary>
''' Fetches a user's favorites as a flat list of SearchArtistResult records.
''' </summary>
Public Class getFavorites


#Region "Params"
    Public Class getFavoritesResultsParams
        Public userID As String
        ''' <summary>
        ''' Defaults to "Songs" unless the caller sets another value.
        ''' </summary>
        Public ofWhat As String = "Songs"
    End Class

#End Region
#Region "Response"

    Public Class MyResult
        Public Songs As List(Of SearchArtist.SearchArtistResult)
    End Class
    Public Class getFavoritesResultsResponse
        Implements IJsonResponse

        Public Property header As JsonResponseHeader Implements IJsonResponse.Header
        Public Property fault As JsonResponseFault Implements IJsonResponse.Fault

        ''' <summary>
        ''' Copies Name into SongName for each record, the reverse of the search responses, so code
        ''' reading SongName finds it filled. The loop runs over the value directly, so assigning
        ''' Nothing throws.
        ''' </summary>
        Public Property result() As List(Of SearchArtist.SearchArtistResult)
            Get
                Return _result
            End Get
            Set(ByVal value As List(Of SearchArtist.SearchArtistResult))
                _result = value
                For Each r As SearchArtist.SearchArtistResult In _result
                    r.SongName = r.Name
                Next
            End Set
        End Property
        Dim _result As List(Of SearchArtist.SearchArtistResult)
    End Class
#End Region
    Public Class getFavoritesResultsRequest
        Inherits GroovesharkRequestBuilder(Of getFavoritesResultsParams, getFavoritesResultsResponse)

        Public Sub New(ByVal client As GroovesharkClient)
            MyBase.New(client)
        End Sub
        Protected Overrides Function GetMethodName() As String
            Return "getFavorites"
        End Function
    End Class
End Class
''' <summary>
''' Fetches an album's songs by albumID, with includeUnlisted passed as a flag; the reply is read as
''' a flat list, and the method name sent is albumGetAllSongs.
''' </summary>
Public Class albumGetSongs

#Region "Params"
    Public Class albumGetSongsParams
        Public albumID As Integer
        Public includeUnlisted As Boolean
    End Class

#End Region
#Region "Response"

    Public Class MyResult
        Public songs As List(Of SearchArtist.SearchArtistResult)
        Public hasMore As Boolean
    End Class
    Public Class albumGetSongsResponse
        Implements IJsonResponse

        Public Property header As JsonResponseHeader Implements IJsonResponse.Header
        Public Property fault As JsonResponseFault Implements IJsonResponse.Fault

        ''' <summary>
        ''' Uses the same Name-to-SongName copy as getFavorites, and likewise cannot take a Nothing
        ''' list.
        ''' </summary>
        Public Property result() As List(Of SearchArtist.SearchArtistResult)
            Get
                Return _result
            End Get
            Set(ByVal value As List(Of SearchArtist.SearchArtistResult))
                _result = value
                For Each r As SearchArtist.SearchArtistResult In _result
                    r.SongName = r.Name
                Next
            End Set
        End Property
        Dim _result As List(Of SearchArtist.SearchArtistResult)
    End Class
#End Region
#Region "Request"

    Public Class albumGetSongsRequest
        Inherits GroovesharkRequestBuilder(Of albumGetSongs.albumGetSongsParams, albumGetSongs.albumGetSongsResponse)

        Public Sub New(ByVal client As GroovesharkClient)
            MyBase.New(client)
        End Sub
        Protected Overrides Function GetMethodName() As String
            Return "albumGetAllSongs"
        End Function
    End Class
#End Region
End Class

''' <summary>
''' Fetches the songs for one artistID, sent as artistGetArtistSongs.
''' </summary>
Public Class artistGetSongs

#Region "Params"
    Public Class artistGetSongsParams
        Public artistID As Integer
    End Class

#End Region
#Region "Response"

    Public Class MyResult
        Public songs As List(Of SearchArtist.SearchArtistResult)
        Public hasMore As Boolean
    End Class
    Public Class artistGetSongsResponse
        Implements IJsonResponse

        Public Property header As JsonResponseHeader Implements IJsonResponse.Header
        Public Property fault As JsonResponseFault Implements IJsonResponse.Fault

        ''' <summary>
        ''' Uses the same Name-to-SongName copy as getFavorites, applied once at assignment.
        ''' </summary>
        Public Property result() As List(Of SearchArtist.SearchArtistResult)
            Get
                Return _result
            End Get
            Set(ByVal value As List(Of SearchArtist.SearchArtistResult))
                _result = value
                For Each r As SearchArtist.SearchArtistResult In _result
                    r.SongName = r.Name
                Next
            End Set
        End Property
        Dim _result As List(Of SearchArtist.SearchArtistResult)
    End Class
#End Region
#Region "Request"

    Public Class artistGetSongsRequest
        Inherits GroovesharkRequestBuilder(Of artistGetSongs.artistGetSongsParams, artistGetSongs.artistGetSongsResponse)

        Public Sub New(ByVal client As GroovesharkClient)
            MyBase.New(client)
        End Sub
        Protected Overrides Function GetMethodName() As String
            Return "artistGetArtistSongs"
        End Function
    End Class
#End Region
End Class


''' <summary>
''' Takes no parameters; the result is read as a string.
''' </summary>
Public Class LogoutUser

#Region "Params"
    Public Class logoutUserParams
    End Class

#End Region
#Region "Response"

    Public Class MyResult
    End Class
    Public Class logoutUserResponse
        Implements IJsonResponse

        Public Property header As JsonResponseHeader Implements IJsonResponse.Header
        Public Property fault As JsonResponseFault Implements IJsonResponse.Fault
        Public Property result() As String
    End Class
#End Region
#Region "Request"

    Public Class logoutUserRequest
        Inherits GroovesharkRequestBuilder(Of logoutUserParams, logoutUserResponse)

        Public Sub New(ByVal client As GroovesharkClient)
            MyBase.New(client)
        End Sub
        Protected Overrides Function GetMethodName() As String
            Return "logoutUser"
        End Function
    End Class
#End Region
End Class

''' <summary>
''' Autocomplete request sent as getAutocomplete, with type "artist" by default; each result item
''' keeps only its Name.
''' </summary>
Public Class ArtistAutocomplete
#Region "Params"
    Public Class getArtistAutocompleteResultsParams
        Public query As String
        Public type As String = "artist"

    End Class

#End Region
#Region "Response"
    Public Class ArtistList
        Public Name As String

    End Class
    Public Class getArtistAutocompleteResultsResponse
        Implements IJsonResponse

        Public Property header As JsonResponseHeader Implements IJsonResponse.Header
        Public Property fault As JsonResponseFault Implements IJsonResponse.Fault
        Public Property result() As List(Of ArtistList)
    End Class
#End Region
#Region "Request"
    Public Class getArtistAutocompleteResultsRequest
        Inherits GroovesharkRequestBuilder(Of getArtistAutocompleteResultsParams, getArtistAutocompleteResultsResponse)

        Public Sub New(ByVal client As GroovesharkClient)
            MyBase.New(client)

        End Sub


        Protected Overrides Function GetMethodName() As String
            Return "getAutocomplete"
        End Function
    End Class
#End Region
End Class

End Namespace
