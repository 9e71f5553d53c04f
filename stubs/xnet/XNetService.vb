' Stand-in for the XNet sign-in service (login.example) and the connection-string web service
' (webservices2.example), which cannot be had here. One small HTTPS server on loopback answers both
' names (stubs/xnet/start points them at 127.0.0.1 and makes this machine trust its certificate).
' Its clients, users, their locations and the connection strings come from a JSON data file.
'   POST /auth, /signin            {client_id, client_secret, username, password, location_id}
'        -> {"token"} | {"locations": [{Nav_Id, Name}]} | {"message"} with 400/401
'   POST /auth/password, /signin/password   Bearer token, {password}
'   POST /token                    grant_type=password&username&password -> {"access_token"}
'   GET  /connectionstrings        Bearer token -> [{"Name": "Inside"|"Outside", "CNN"}]
Imports System.IO
Imports System.Net
Imports System.Net.Security
Imports System.Net.Sockets
Imports System.Security.Cryptography.X509Certificates
Imports System.Text
Imports System.Web.Script.Serialization

''' <summary>
''' Issued tokens and changed passwords are kept only in this process's memory. They are lost when
''' it stops, a changed password is never written back to the data file, and tokens never expire
''' while it runs.
''' </summary>
Module XNetService
    Private Json As New JavaScriptSerializer
    Private Data As Dictionary(Of String, Object)
    Private Tokens As New Dictionary(Of String, Dictionary(Of String, Object))
    Private Cert As X509Certificate2

    Sub Main(args As String())
        Dim port = CInt(args(Array.IndexOf(args, "--port") + 1))
        Cert = New X509Certificate2(args(Array.IndexOf(args, "--pfx") + 1), "")
        Data = Json.Deserialize(Of Dictionary(Of String, Object))(File.ReadAllText(args(Array.IndexOf(args, "--data") + 1)))
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("XNet stand-in listening on 127.0.0.1:" & port)
        Do
            Dim client = listener.AcceptTcpClient()
            Dim t As New Threading.Thread(Sub() Serve(client)) With {.IsBackground = True}
            t.Start()
        Loop
    End Sub

    Private Sub Serve(client As TcpClient)
        Try
            Using ssl As New SslStream(client.GetStream())
                ssl.AuthenticateAsServer(Cert, False, Global.System.Security.Authentication.SslProtocols.Tls12, False)
                Dim head As New StringBuilder
                Do Until head.ToString().EndsWith(vbCrLf & vbCrLf)
                    Dim b = ssl.ReadByte()
                    If b < 0 Then Return
                    head.Append(ChrW(b))
                Loop
                Dim lines = head.ToString().Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
                Dim headers = lines.Skip(1).Where(Function(l) l.Contains(":")).ToDictionary(Function(l) l.Substring(0, l.IndexOf(":")).Trim().ToLowerInvariant(), Function(l) l.Substring(l.IndexOf(":") + 1).Trim())
                Dim body(If(headers.ContainsKey("content-length"), CInt(headers("content-length")), 0) - 1) As Byte
                Dim got = 0
                Do While got < body.Length
                    Dim n = ssl.Read(body, got, body.Length - got)
                    If n <= 0 Then Exit Do
                    got += n
                Loop
                Dim status = 200
                Dim answer = Handle(lines(0).Split(" "c)(0), lines(0).Split(" "c)(1), headers, Encoding.UTF8.GetString(body), status)
                Dim bytes = Encoding.UTF8.GetBytes(answer)
                Dim reply = Encoding.ASCII.GetBytes("HTTP/1.1 " & status & " " & CType(status, HttpStatusCode).ToString() & vbCrLf &
                    "Content-Type: application/json; charset=utf-8" & vbCrLf & "Content-Length: " & bytes.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                ssl.Write(reply) : ssl.Write(bytes) : ssl.Flush()
            End Using
        Catch ex As Exception
            Console.Error.WriteLine(ex.Message)
        Finally
            client.Close()
        End Try
    End Sub

    Private Function Handle(method As String, path As String, headers As Dictionary(Of String, String), body As String, ByRef status As Integer) As String
        Dim user As Dictionary(Of String, Object) = Nothing
        If headers.ContainsKey("authorization") Then Tokens.TryGetValue(headers("authorization").Replace("Bearer ", ""), user)
        Select Case True
            Case method = "POST" AndAlso (path = "/auth" OrElse path = "/signin")
                Return Authenticate(Json.Deserialize(Of Dictionary(Of String, Object))(body), status)
            Case method = "POST" AndAlso path.EndsWith("/password") AndAlso user IsNot Nothing
                user("password") = Json.Deserialize(Of Dictionary(Of String, Object))(body)("password")
                Return "{}"
            Case method = "POST" AndAlso path = "/token"
                Dim form = body.Split("&"c).Select(Function(p) p.Split("="c)).ToDictionary(Function(p) p(0), Function(p) Uri.UnescapeDataString(p(1).Replace("+", " ")))
                user = FindUser(form("username"))
                If user Is Nothing OrElse CStr(user("password")) <> form("password") Then
                    status = 400
                    Return "{""error"":""invalid_grant"",""error_description"":""The user name or password is incorrect.""}"
                End If
                Return Json.Serialize(New Dictionary(Of String, Object) From {{"access_token", NewToken(user)}, {"token_type", "bearer"}})
            Case method = "GET" AndAlso path = "/connectionstrings" AndAlso user IsNot Nothing
                Return Json.Serialize(Data("connections"))
        End Select
        status = If(path.EndsWith("/password") OrElse path = "/connectionstrings", 401, 404)
        Return "{""message"":""Not authorized""}"
    End Function

    Private Function Authenticate(req As Dictionary(Of String, Object), ByRef status As Integer) As String
        Dim client = CType(Data("clients"), ArrayList).Cast(Of Dictionary(Of String, Object)).FirstOrDefault(Function(c) CStr(c("id")) = CStr(req("client_id")) AndAlso CStr(c("secret")) = CStr(req("client_secret")))
        Dim user = FindUser(CStr(req("username")))
        Dim message As String = Nothing
        If client Is Nothing Then
            status = 401 : message = "Invalid client"
        ElseIf user Is Nothing Then
            status = 400 : message = "User does not exist"
        ElseIf CStr(user("password")) <> CStr(req("password")) Then
            status = 401 : message = "The user name or password is incorrect"
        Else
            Dim locations = CType(user("locations"), ArrayList)
            Dim wanted = If(req.ContainsKey("location_id"), CStr(req("location_id")), "")
            If wanted = "" AndAlso locations.Count > 1 Then Return Json.Serialize(New Dictionary(Of String, Object) From {{"locations", locations}})
            If wanted <> "" AndAlso Not locations.Cast(Of Dictionary(Of String, Object)).Any(Function(l) CStr(l("Nav_Id")) = wanted) Then
                status = 400 : message = "Location not valid for user"
            Else
                Return Json.Serialize(New Dictionary(Of String, Object) From {{"token", NewToken(user)}})
            End If
        End If
        Return Json.Serialize(New Dictionary(Of String, Object) From {{"message", message}})
    End Function

    Private Function FindUser(name As String) As Dictionary(Of String, Object)
        Return CType(Data("users"), ArrayList).Cast(Of Dictionary(Of String, Object)).FirstOrDefault(Function(u) String.Equals(CStr(u("username")), name, StringComparison.OrdinalIgnoreCase))
    End Function

    Private Function NewToken(user As Dictionary(Of String, Object)) As String
        Dim token = Guid.NewGuid().ToString("N")
        SyncLock Tokens
            Tokens(token) = user
        End SyncLock
        Return token
    End Function
End Module
