Namespace Music
''' <summary>
''' The audio of one song, read from the still open response of stream.php. The stream owns the
''' response: closing the stream closes it. The song's client, ip, stream server, key and id are
''' handed in with it; reading needs none of them.
''' </summary>
Public Class GroovesharkAudioStream
    Inherits Stream

    Private ReadOnly response As HttpWebResponse
    Private ReadOnly body As Stream

    Public Sub New(response As HttpWebResponse, client As GroovesharkClient, ip As String, streamServerId As String, streamKey As String, id As Integer)
        Me.response = response
        body = response.GetResponseStream()
    End Sub
    Public Overrides Function Read(buffer() As Byte, offset As Integer, count As Integer) As Integer
        Return body.Read(buffer, offset, count)
    End Function
    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing Then response.Close()
        MyBase.Dispose(disposing)
    End Sub
    Public Overrides ReadOnly Property CanRead As Boolean = True
    Public Overrides ReadOnly Property CanSeek As Boolean = False
    Public Overrides ReadOnly Property CanWrite As Boolean = False
    Public Overrides ReadOnly Property Length As Long
        Get
            Throw New NotSupportedException()
        End Get
    End Property
    Public Overrides Property Position As Long
        Get
            Throw New NotSupportedException()
        End Get
        Set(value As Long)
            Throw New NotSupportedException()
        End Set
    End Property
    Public Overrides Sub Flush()
    End Sub
    Public Overrides Function Seek(offset As Long, origin As SeekOrigin) As Long
        Throw New NotSupportedException()
    End Function
    Public Overrides Sub SetLength(value As Long)
        Throw New NotSupportedException()
    End Sub
    Public Overrides Sub Write(buffer() As Byte, offset As Integer, count As Integer)
        Throw New NotSupportedException()
    End Sub
End Class
End Namespace
