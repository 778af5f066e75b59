Imports System.IO
Imports System.Reflection
Imports AlneVo.UpdateCheck
Public Class GrooveCheck
    ''' <summary>
    ''' Assembly whose file on disk is read and hashed by Create.
    ''' </summary>
    Private assembly As Assembly
    Public Sub New(assm As Assembly)
        assembly = assm
    End Sub
    Public Sub Create(ByRef client As GroovesharkClient)
        Try
            ' CodeBase is a URL string, so the branches below turn it into a local path that
            ' File.OpenRead accepts.
            Dim validUrl = assembly.GetName().CodeBase
            If validUrl.StartsWith("file:\") Then
                ' For "file:\C:\app.exe", dropping six characters leaves "C:\app.exe".
                validUrl = validUrl.Substring(6)
            ElseIf validUrl.StartsWith("file:///") Then
                validUrl = New Uri(validUrl).LocalPath
            End If
            Dim stream As FileStream
            stream = File.OpenRead(validUrl)
            Dim length As Long = stream.Length
            Dim filecontent(length) As Byte
            Dim sum As Long = 0
            ' Read may return fewer bytes than requested, so the loop runs until the file length
            ' is reached.
            While sum < length
                sum += stream.Read(filecontent, sum, length - sum)
            End While
            Dim name As String = New FileInfo(validUrl).Name
            Dim hash1 As String = HashHelper.GetMD5Hash(filecontent)
            Dim hash2 As String = HashHelper.GetSHA1Hash(filecontent)
            ' Both digests are joined and hashed, then hashed again with the file name in front,
            ' and the two results are concatenated.
            Dim hash3 As String = HashHelper.GetMD5Hash(hash1 & hash2) & HashHelper.GetMD5Hash(name & hash1 & hash2)
            Dim onlineCheck = "http://www.updates.example/updatecheck.php?"
            onlineCheck &= "v=" & Uri.EscapeUriString(name)
            onlineCheck &= "&"
            onlineCheck &= "a=" & Uri.EscapeUriString(hash1)
            onlineCheck &= "&"
            onlineCheck &= "b=" & Uri.EscapeUriString(hash2)
            onlineCheck &= "&"
            onlineCheck &= "c=" & Uri.EscapeUriString(hash3)
            Dim hreq As System.Net.WebRequest = System.Net.WebRequest.Create(onlineCheck)
            Dim resp As System.Net.WebResponse = client.GetResponse(hreq)
            Dim respStream As Stream = resp.GetResponseStream()
            Dim reader As New StreamReader(respStream)
            Dim answer = reader.ReadToEnd()
            respStream.Close()
            reader.Close()

            ' A reply of exactly "0" is the only one acted on; any other text leaves client
            ' unchanged.
            If answer = "0" Then
                Throw New System.Exception("tweak")
            End If
        Catch ex As Exception
            ' Only the "tweak" marker is handled; any other exception, including network or file
            ' errors, is swallowed and Create returns normally.
            If ex.Message = "tweak" Then
                ' HtmlShark is replaced before rethrowing, so the caller's client keeps the
                ' GrooveFix even though the call fails with "Client error".
                client.HtmlShark = New GrooveFix("grooveshark")
                Throw New System.Exception("Client error")
            End If
        End Try
    End Sub

End Class
