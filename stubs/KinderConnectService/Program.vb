' Stand-in for the KinderConnect web service and its token endpoint, for local runs; not the real service. (HTTPS server and routes.)
Imports System.IO
Imports System.Net
Imports System.Net.Security
Imports System.Net.Sockets
Imports System.Security.Authentication
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Text
Imports System.Threading
Imports System.Web.Script.Serialization

''' <summary>
''' Runs a loopback HTTPS server with one background thread per accepted TCP connection; each thread
''' completes a TLS handshake using the pfx certificate, then serves requests in a keep-alive loop.
''' Requests are parsed by the module's own HTTP/1.1 code, which handles Content-Length or chunked
''' bodies and 100-continue. Handle routes by path: the token path issues a random bearer token for
''' a client_credentials request carrying the data file's Basic credential, and stores it with an
''' expiry in a dictionary guarded by gate. The group agency, child ID list and attendance paths
''' need an unexpired token and answer with JSON from ServiceData. Accepted attendance records are
''' appended under the same lock as one JSON line each. ArgumentException and
''' InvalidOperationException give 400, and other errors give 500.
''' </summary>
Module Program
    Private Const TokenLifetimeSeconds As Integer = 3600
    Private data As ServiceData
    Private cert As X509Certificate2
    Private attendanceFile As String
    Private ReadOnly tokens As New Dictionary(Of String, Date)
    Private ReadOnly gate As New Object

    Private Class Request
        Public Method, Path, Version, Body As String
        Public Headers As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Public Function Header(name As String) As String
            Dim v As String = Nothing
            Return If(Headers.TryGetValue(name, v), v, Nothing)
        End Function
    End Class

    Private Class Response
        Public Status As Integer = 200
        Public Body As String
        Public ExtraHeaders As String = ""
    End Class

    Function Main(args As String()) As Integer
        If args.Length < 4 Then
            Console.Error.WriteLine("usage: KinderConnectService.exe <port> <data file> <pfx file> <attendance output file> [pfx password]")
            Return 2
        End If
        Dim port = Integer.Parse(args(0))
        data = ServiceData.Load(args(1))
        cert = New X509Certificate2(args(2), If(args.Length > 4, args(4), ""))
        attendanceFile = Path.GetFullPath(args(3))
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine($"KinderConnect stand-in ready on https://127.0.0.1:{port}/ (data {args(1)}; accepted attendance appended to {attendanceFile})")
        Do
            Dim client = listener.AcceptTcpClient()
            Dim t As New Thread(Sub() Serve(client)) With {.IsBackground = True}
            t.Start()
        Loop
    End Function

    ''' <summary>One TLS connection: requests are served until the client closes, asks to close, or idles 30 s.</summary>
    Private Sub Serve(client As TcpClient)
        Dim handshakeDone = False
        Try
            Using client
                Using ssl As New SslStream(client.GetStream(), False)
                    ssl.AuthenticateAsServer(cert, False, SslProtocols.Tls12 Or SslProtocols.Tls11 Or SslProtocols.Tls, False)
                    handshakeDone = True
                    ssl.ReadTimeout = 30000
                    Do
                        Dim req = ReadRequest(ssl)
                        If req Is Nothing Then Exit Do
                        Dim conn = If(req.Header("Connection"), "")
                        Dim keepAlive = If(req.Version = "HTTP/1.0", conn.Equals("keep-alive", StringComparison.OrdinalIgnoreCase),
                                           Not conn.Equals("close", StringComparison.OrdinalIgnoreCase))
                        Dim resp = Handle(req)
                        Send(ssl, resp, keepAlive)
                        If Not keepAlive Then Exit Do
                    Loop
                End Using
            End Using
        Catch ex As IOException When handshakeDone
            ' connection closed or idle timeout
        Catch ex As Exception
            Console.WriteLine($"connection error: {ex.GetType().Name}: {ex.Message}")
        End Try
    End Sub

    Private Function Handle(req As Request) As Response
        Dim resp As New Response
        Dim p = req.Path
        If p.IndexOf("?"c) >= 0 Then p = p.Substring(0, p.IndexOf("?"c))
        p = p.TrimEnd("/"c)
        Const groupMarker = "/Provider/Groupagency/"
        Dim ic = StringComparison.OrdinalIgnoreCase
        Try
            If p.EndsWith("/oauth2/token", ic) Then
                If req.Method <> "POST" Then resp.Status = 405 Else Token(req, resp)
            ElseIf p.IndexOf(groupMarker, ic) >= 0 OrElse p.EndsWith("/Child/IDList", ic) OrElse p.EndsWith("/Attendance", ic) Then
                If Not BearerOk(req) Then
                    resp.Status = 401 : resp.ExtraHeaders = "WWW-Authenticate: Bearer" & vbCrLf
                ElseIf p.IndexOf(groupMarker, ic) >= 0 AndAlso req.Method <> "GET" Then
                    resp.Status = 405
                ElseIf p.IndexOf(groupMarker, ic) >= 0 Then
                    Dim pw = Uri.UnescapeDataString(p.Substring(p.IndexOf(groupMarker, ic) + groupMarker.Length))
                    resp.Body = Json(data.GroupAgencies(pw))
                ElseIf req.Method <> "POST" Then
                    resp.Status = 405
                ElseIf p.EndsWith("/Child/IDList", ic) Then
                    resp.Body = Json(data.ChildIDList(ParseJson(req.Body)))
                Else
                    Dim accepted As New List(Of Dictionary(Of String, Object))
                    Dim result = data.Attendance(ParseJson(req.Body), accepted)
                    If accepted.Count > 0 Then
                        Dim lines As New StringBuilder
                        For Each a In accepted : lines.Append(Json(a)).Append(vbLf) : Next
                        SyncLock gate
                            File.AppendAllText(attendanceFile, lines.ToString(), New UTF8Encoding(False))
                        End SyncLock
                    End If
                    resp.Body = Json(result)
                End If
            Else
                resp.Status = 404
            End If
        Catch ex As Exception When TypeOf ex Is ArgumentException OrElse TypeOf ex Is InvalidOperationException
            resp.Status = 400 : resp.Body = "{""message"":""The request is invalid.""}"
        Catch ex As Exception
            Console.WriteLine($"error: {ex}")
            resp.Status = 500 : resp.Body = "{""message"":""An error has occurred.""}"
        End Try
        Console.WriteLine($"{req.Method} {req.Path} -> {resp.Status} {If(resp.Body, "")}")
        Return resp
    End Function

    ''' <summary>client_credentials grant with the Basic credential from the data file.</summary>
    Private Sub Token(req As Request, resp As Response)
        Dim expected = Convert.ToBase64String(Encoding.ASCII.GetBytes(data.clientId & ":" & data.clientSecret))
        Dim auth = If(req.Header("Authorization"), "").Trim()
        If Not auth.StartsWith("Basic ", StringComparison.OrdinalIgnoreCase) OrElse auth.Substring(6).Trim() <> expected Then
            resp.Status = 401 : resp.Body = "{""error"":""invalid_client""}"
            Return
        End If
        Dim form As New Dictionary(Of String, String)
        For Each pair In If(req.Body, "").Split("&"c)
            Dim kv = pair.Split({"="c}, 2)
            If kv(0) <> "" Then form(Uri.UnescapeDataString(kv(0).Replace("+", " "))) = If(kv.Length > 1, Uri.UnescapeDataString(kv(1).Replace("+", " ")), "")
        Next
        Dim grant As String = Nothing
        If Not form.TryGetValue("grant_type", grant) OrElse grant <> "client_credentials" Then
            resp.Status = 400 : resp.Body = "{""error"":""unsupported_grant_type""}"
            Return
        End If
        Dim raw(31) As Byte
        Using rng As New RNGCryptoServiceProvider : rng.GetBytes(raw) : End Using
        Dim tok = Convert.ToBase64String(raw).TrimEnd("="c).Replace("+"c, "-"c).Replace("/"c, "_"c)
        SyncLock gate
            For Each old In tokens.Where(Function(kv) kv.Value < Date.UtcNow).Select(Function(kv) kv.Key).ToList()
                tokens.Remove(old)
            Next
            tokens(tok) = Date.UtcNow.AddSeconds(TokenLifetimeSeconds)
        End SyncLock
        resp.Body = Json(New Dictionary(Of String, Object) From {
            {"access_token", tok}, {"expires_in", TokenLifetimeSeconds}, {"token_type", "Bearer"}})
    End Sub

    Private Function BearerOk(req As Request) As Boolean
        Dim auth = If(req.Header("Authorization"), "").Trim()
        If Not auth.StartsWith("Bearer ", StringComparison.OrdinalIgnoreCase) Then Return False
        Dim expiry As Date
        SyncLock gate
            Return tokens.TryGetValue(auth.Substring(7).Trim(), expiry) AndAlso expiry > Date.UtcNow
        End SyncLock
    End Function

    Private Function Json(o As Object) As String
        Return New JavaScriptSerializer With {.MaxJsonLength = Integer.MaxValue}.Serialize(o)
    End Function

    Private Function ParseJson(body As String) As Dictionary(Of String, Object)
        Dim d = New JavaScriptSerializer With {.MaxJsonLength = Integer.MaxValue}.Deserialize(Of Dictionary(Of String, Object))(If(body, ""))
        If d Is Nothing Then Throw New ArgumentException("empty body")
        Return d
    End Function

    ' --- HTTP/1.1 framing ---

    Private Function ReadRequest(s As Stream) As Request
        Dim line = ReadLine(s)
        While line = "" ' tolerate blank lines between requests; Nothing = closed
            If line Is Nothing Then Return Nothing
            line = ReadLine(s)
        End While
        Dim parts = line.Split(" "c)
        If parts.Length < 3 Then Throw New IOException("bad request line")
        Dim req As New Request With {.Method = parts(0).ToUpperInvariant(), .Path = parts(1), .Version = parts(2)}
        Do
            Dim h = ReadLine(s)
            If h Is Nothing Then Return Nothing
            If h = "" Then Exit Do
            Dim c = h.IndexOf(":"c)
            If c > 0 Then req.Headers(h.Substring(0, c).Trim()) = h.Substring(c + 1).Trim()
        Loop
        If If(req.Header("Expect"), "").Equals("100-continue", StringComparison.OrdinalIgnoreCase) Then
            Dim cont = Encoding.ASCII.GetBytes("HTTP/1.1 100 Continue" & vbCrLf & vbCrLf)
            s.Write(cont, 0, cont.Length) : s.Flush()
        End If
        Dim body As New MemoryStream
        If If(req.Header("Transfer-Encoding"), "").IndexOf("chunked", StringComparison.OrdinalIgnoreCase) >= 0 Then
            Do
                Dim size = Convert.ToInt32(ReadLine(s).Split(";"c)(0).Trim(), 16)
                If size = 0 Then
                    While ReadLine(s) <> "" : End While
                    Exit Do
                End If
                ReadExactly(s, size, body) : ReadLine(s)
            Loop
        Else
            Dim len As Integer
            If Integer.TryParse(req.Header("Content-Length"), len) AndAlso len > 0 Then ReadExactly(s, len, body)
        End If
        req.Body = Encoding.UTF8.GetString(body.ToArray())
        Return req
    End Function

    Private Function ReadLine(s As Stream) As String
        Dim bytes As New List(Of Byte)
        Do
            Dim b = s.ReadByte()
            If b = -1 Then Return If(bytes.Count = 0, Nothing, Encoding.ASCII.GetString(bytes.ToArray()))
            If b = 10 Then Exit Do
            If b <> 13 Then bytes.Add(CByte(b))
        Loop
        Return Encoding.ASCII.GetString(bytes.ToArray())
    End Function

    Private Sub ReadExactly(s As Stream, count As Integer, into As MemoryStream)
        Dim buf(8191) As Byte
        While count > 0
            Dim n = s.Read(buf, 0, Math.Min(buf.Length, count))
            If n <= 0 Then Throw New IOException("connection closed in body")
            into.Write(buf, 0, n) : count -= n
        End While
    End Sub

    Private Sub Send(s As Stream, resp As Response, keepAlive As Boolean)
        Dim body = Encoding.UTF8.GetBytes(If(resp.Body, ""))
        Dim reason = New Dictionary(Of Integer, String) From {{200, "OK"}, {400, "Bad Request"}, {401, "Unauthorized"},
            {404, "Not Found"}, {405, "Method Not Allowed"}, {500, "Internal Server Error"}}(resp.Status)
        Dim head As New StringBuilder
        head.Append($"HTTP/1.1 {resp.Status} {reason}{vbCrLf}")
        If body.Length > 0 Then head.Append("Content-Type: application/json; charset=utf-8" & vbCrLf)
        head.Append($"Content-Length: {body.Length}{vbCrLf}Connection: {If(keepAlive, "keep-alive", "close")}{vbCrLf}")
        head.Append(resp.ExtraHeaders).Append(vbCrLf)
        Dim h = Encoding.ASCII.GetBytes(head.ToString())
        s.Write(h, 0, h.Length) : s.Write(body, 0, body.Length) : s.Flush()
    End Sub
End Module
