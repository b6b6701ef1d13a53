' Web stand-in: an HTTP proxy on 127.0.0.1 that answers the programs' web calls itself, ending https (CONNECT) with certificates of its own authority, which it makes Mono trust.
Public Class ProxyServer

    Private ReadOnly mPort As Integer
    Private ReadOnly mDataDir As String
    Private ReadOnly mServices As Services
    Private ReadOnly mClients As New List(Of TcpClient)
    Private ReadOnly mCertificates As New Dictionary(Of String, X509Certificate2)(StringComparer.OrdinalIgnoreCase)
    Private mListener As TcpListener
    Private mAuthority As Mono.Security.X509.X509Certificate
    Private mAuthorityKey, mServerKey As RSA

    ' dataDir keeps the uploads and the certificate authority between runs; without it both live as long as the server.
    Public Sub New(port As Integer, Optional dataDir As String = Nothing)
        mPort = port
        mDataDir = dataDir
        mServices = New Services(dataDir)
    End Sub

    Public Sub Start()
        LoadAuthority()
        TrustCertificate()
        mListener = New TcpListener(IPAddress.Loopback, mPort)
        mListener.Start()
        Dim t As New Threading.Thread(AddressOf AcceptClients) With {.IsBackground = True}
        t.Start()
    End Sub

    Public Sub [Stop]()
        mListener.Stop()
        SyncLock mClients
            For Each c In mClients
                c.Close()
            Next
        End SyncLock
        ' An authority made for this run only is no longer trusted once it ends.
        If mDataDir Is Nothing Then TrustStore().Remove(mAuthority)
    End Sub

    ' Mono's TLS (btls) takes the user's trusted authorities from ~/.config/.mono/new-certs/Trust.
    Private Shared Function TrustStore() As Mono.Security.X509.X509Store
        Return Mono.Security.X509.X509StoreManager.NewCurrentUser.TrustedRoot
    End Function

    Private Sub TrustCertificate()
        TrustStore().Import(mAuthority)
    End Sub

    ' Loads the authority from dataDir (webstandin-ca.cer and its key webstandin-ca.key) or makes a new one; a new name each
    ' time keeps the store's files of different authorities apart.
    Private Sub LoadAuthority()
        Dim cer As String = Nothing, key As String = Nothing
        mAuthorityKey = New RSACryptoServiceProvider(2048)
        mServerKey = New RSACryptoServiceProvider(2048)
        If mDataDir IsNot Nothing Then
            Directory.CreateDirectory(mDataDir)
            cer = Path.Combine(mDataDir, "webstandin-ca.cer")
            key = Path.Combine(mDataDir, "webstandin-ca.key")
        End If
        If cer IsNot Nothing AndAlso File.Exists(cer) AndAlso File.Exists(key) Then
            mAuthorityKey.FromXmlString(File.ReadAllText(key))
            mAuthority = New Mono.Security.X509.X509Certificate(File.ReadAllBytes(cer))
        Else
            Dim name = "CN=WebStandIn CA " & Guid.NewGuid().ToString("N")
            mAuthority = New Mono.Security.X509.X509Certificate(MakeCertificate(name, name, mAuthorityKey, Nothing))
            If cer IsNot Nothing Then
                File.WriteAllText(key, mAuthorityKey.ToXmlString(True))
                File.WriteAllBytes(cer, mAuthority.RawData)
            End If
        End If
    End Sub

    ' host Nothing makes the authority, signed by itself; otherwise a server certificate for host signed by the authority.
    Private Function MakeCertificate(subject As String, issuer As String, key As RSA, host As String) As Byte()
        Dim b As New Mono.Security.X509.X509CertificateBuilder(3)
        Dim serial = Guid.NewGuid().ToByteArray()
        serial(0) = serial(0) And &H7F
        serial(15) = serial(15) And &H7F
        b.SerialNumber = serial
        b.SubjectName = subject
        b.IssuerName = issuer
        b.NotBefore = Date.UtcNow.AddDays(-1)
        b.NotAfter = Date.UtcNow.AddYears(10)
        b.SubjectPublicKey = key
        b.Hash = "SHA256"
        If host Is Nothing Then
            b.Extensions.Add(New Mono.Security.X509.Extensions.BasicConstraintsExtension() With {.CertificateAuthority = True, .Critical = True})
            b.Extensions.Add(New Mono.Security.X509.Extensions.KeyUsageExtension() With {.KeyUsage = Mono.Security.X509.Extensions.KeyUsages.keyCertSign Or Mono.Security.X509.Extensions.KeyUsages.cRLSign})
        Else
            b.Extensions.Add(New Mono.Security.X509.Extensions.SubjectAltNameExtension(Nothing, {host}, Nothing, Nothing))
        End If
        Return b.Sign(mAuthorityKey)
    End Function

    Private Function CertificateFor(host As String) As X509Certificate2
        SyncLock mCertificates
            If Not mCertificates.ContainsKey(host) Then
                Dim p12 As New Mono.Security.X509.PKCS12() With {.Password = "webstandin"}
                p12.AddCertificate(New Mono.Security.X509.X509Certificate(MakeCertificate("CN=" & host, mAuthority.SubjectName, mServerKey, host)))
                p12.AddPkcs8ShroudedKeyBag(mServerKey)
                mCertificates(host) = New X509Certificate2(p12.GetBytes(), "webstandin")
            End If
            Return mCertificates(host)
        End SyncLock
    End Function

    Private Sub AcceptClients()
        Do
            Dim client As TcpClient
            Try
                client = mListener.AcceptTcpClient()
            Catch ex As Exception
                Exit Do
            End Try
            SyncLock mClients
                mClients.Add(client)
            End SyncLock
            Dim t As New Threading.Thread(Sub() Serve(client)) With {.IsBackground = True}
            t.Start()
        Loop
    End Sub

    ' Answers the requests of one connection in turn. Plain requests name the whole address; after CONNECT host:443 the
    ' connection carries TLS to that host, and its requests name the path only.
    Private Sub Serve(client As TcpClient)
        Dim stream As Stream = client.GetStream()
        Dim tunnel As String = Nothing
        Try
            Do
                Dim head = ReadHead(stream)
                If head Is Nothing Then Exit Do
                Dim lines = head.Split({vbCrLf}, StringSplitOptions.None)
                Dim request = lines(0).Split(" "c)
                Dim headers As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                For Each line In lines.Skip(1)
                    Dim i = line.IndexOf(":"c)
                    If i > 0 Then headers(line.Substring(0, i).Trim()) = line.Substring(i + 1).Trim()
                Next
                If request(0) = "CONNECT" Then
                    WriteText(stream, "HTTP/1.1 200 Connection established" & vbCrLf & vbCrLf)
                    tunnel = request(1).Split(":"c)(0)
                    Dim ssl As New Net.Security.SslStream(stream)
                    ssl.AuthenticateAsServer(CertificateFor(tunnel), False, Global.System.Security.Authentication.SslProtocols.Tls Or Global.System.Security.Authentication.SslProtocols.Tls11 Or Global.System.Security.Authentication.SslProtocols.Tls12, False)
                    stream = ssl
                    Continue Do
                End If
                Dim body As Byte() = {}
                If headers.ContainsKey("Content-Length") Then
                    If headers.ContainsKey("Expect") Then WriteText(stream, "HTTP/1.1 100 Continue" & vbCrLf & vbCrLf)
                    body = ReadBytes(stream, CInt(headers("Content-Length")))
                End If
                Dim url = If(tunnel Is Nothing, New Uri(request(1)), New Uri("https://" & tunnel & request(1)))
                Dim status = 200
                Dim answer = Encoding.UTF8.GetBytes(mServices.Answer(request(0), url, headers, Encoding.UTF8.GetString(body), status))
                WriteText(stream, "HTTP/1.1 " & status & " " & CType(status, HttpStatusCode).ToString() & vbCrLf &
                          "Content-Type: application/json; charset=utf-8" & vbCrLf & "Content-Length: " & answer.Length & vbCrLf & vbCrLf)
                stream.Write(answer, 0, answer.Length)
                stream.Flush()
            Loop
        Catch ex As Exception
            ' The client dropped the connection or sent what is not HTTP: the connection ends.
        Finally
            client.Close()
            SyncLock mClients
                mClients.Remove(client)
            End SyncLock
        End Try
    End Sub

    ' The request line and headers, up to the blank line; Nothing when the client has closed the connection.
    Private Shared Function ReadHead(stream As Stream) As String
        Dim bytes As New List(Of Byte)
        Do Until bytes.Count >= 4 AndAlso bytes(bytes.Count - 4) = 13 AndAlso bytes(bytes.Count - 3) = 10 AndAlso bytes(bytes.Count - 2) = 13 AndAlso bytes(bytes.Count - 1) = 10
            Dim b = stream.ReadByte()
            If b < 0 Then Return Nothing
            bytes.Add(CByte(b))
        Loop
        Return Encoding.UTF8.GetString(bytes.ToArray(), 0, bytes.Count - 4)
    End Function

    Private Shared Function ReadBytes(stream As Stream, count As Integer) As Byte()
        Dim buffer(count - 1) As Byte
        Dim done = 0
        Do While done < count
            Dim n = stream.Read(buffer, done, count - done)
            If n <= 0 Then Throw New EndOfStreamException()
            done += n
        Loop
        Return buffer
    End Function

    Private Shared Sub WriteText(stream As Stream, text As String)
        Dim bytes = Encoding.UTF8.GetBytes(text)
        stream.Write(bytes, 0, bytes.Length)
        stream.Flush()
    End Sub

End Class
