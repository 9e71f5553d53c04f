' Stand-in for SQL Server (it cannot be had here). A small TDS 7.4 server on loopback that the
' programs' System.Data.SqlClient talks to: PRELOGIN (no encryption), LOGIN7 checked against the
' login and password it was started with, SQL batches and sp_executesql RPCs. The T-SQL is turned
' into SQLite's (Translate.vb) and run by SQLite; results go back as TDS tokens.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

''' <summary>
''' Each connection is served on its own thread with its own Session, which is opened only after a
''' good LOGIN7. Every reply goes back in packets of at most 4096 bytes, whatever packet size the
''' client asked for at login, whereas SQL Server uses the size negotiated there.
''' </summary>
Module Program
    Public Login As String = "sa"
    Public Password As String = ""
    Public DbPath As String = "mellafen.db"
    Public Verbose As Boolean

    Sub Main(args As String())
        Dim port As Integer = 1433
        Dim schema As New List(Of String)
        Dim programs As New List(Of String())
        Dim i As Integer = 0
        Do While i < args.Length
            Select Case args(i)
                Case "--port" : i += 1 : port = CInt(args(i))
                Case "--login" : i += 1 : Login = args(i)
                Case "--password" : i += 1 : Password = args(i)
                Case "--db" : i += 1 : DbPath = args(i)
                Case "--sql" : i += 1 : schema.Add(args(i))
                Case "--program" : programs.Add({args(i + 1), args(i + 2), args(i + 3)}) : i += 3
                Case "--verbose" : Verbose = True
            End Select
            i += 1
        Loop
        Dim setup As New Session(Nothing)
        setup.Run("IF NOT EXISTS (SELECT * FROM sqlite_master WHERE name = 'sysobjects') BEGIN CREATE VIEW sysobjects AS SELECT name, type FROM sqlite_master END")
        For Each tmpFile In schema
            setup.Run(File.ReadAllText(tmpFile))
        Next
        For Each p In programs 'environment, program name, file: a Programs row as the Navigator's are delivered
            setup.RunWith("DELETE FROM Programs WHERE Environment = @e AND ProgramName = @n; INSERT INTO Programs (Environment, ProgramName, DateTime, Status, Program) VALUES (@e, @n, @d, 'ACTIVE', @b)",
                New Dictionary(Of String, Object) From {{"@e", p(0)}, {"@n", p(1)}, {"@d", File.GetLastWriteTime(p(2))}, {"@b", File.ReadAllBytes(p(2))}})
        Next
        setup.Close()
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:" & port)
        Do
            Dim client = listener.AcceptTcpClient()
            Dim t As New Threading.Thread(Sub() Serve(client)) With {.IsBackground = True}
            t.Start()
        Loop
    End Sub

    Private Sub Serve(client As TcpClient)
        Dim session As Session = Nothing
        Try
            Dim stream = client.GetStream()
            Do
                Dim type As Byte
                Dim payload = ReadMessage(stream, type)
                If payload Is Nothing Then Exit Do
                Dim w As New TokenWriter
                Select Case type
                    Case &H12 : SendPrelogin(stream) : Continue Do
                    Case &H10
                        If Not CheckLogin(payload, w, session) Then
                            Send(stream, w) : Exit Do
                        End If
                    Case &H1 : session.Batch(Encoding.Unicode.GetString(payload, SkipHeaders(payload), payload.Length - SkipHeaders(payload)), w)
                    Case &H3 : session.Rpc(payload, SkipHeaders(payload), w)
                    Case &H6 : w.Done(&H20, 0, False)
                    Case Else : w.Done(0, 0, False)
                End Select
                Send(stream, w)
            Loop
        Catch ex As IOException
        Catch ex As Exception
            Console.Error.WriteLine(ex.ToString())
        Finally
            If session IsNot Nothing Then session.Close()
            client.Close()
        End Try
    End Sub

    Private Function SkipHeaders(p As Byte()) As Integer
        Return BitConverter.ToInt32(p, 0)
    End Function

    Private Function ReadMessage(s As Stream, ByRef type As Byte) As Byte()
        Dim msg As New MemoryStream
        Dim head(7) As Byte
        Do
            If Not ReadFull(s, head, 8) Then Return Nothing
            type = head(0)
            Dim body((head(2) * 256 + head(3)) - 9) As Byte
            If Not ReadFull(s, body, body.Length) Then Return Nothing
            msg.Write(body, 0, body.Length)
        Loop Until (head(1) And 1) = 1
        Return msg.ToArray()
    End Function

    Private Function ReadFull(s As Stream, buf As Byte(), count As Integer) As Boolean
        Dim got As Integer = 0
        Do While got < count
            Dim n = s.Read(buf, got, count - got)
            If n <= 0 Then Return False
            got += n
        Loop
        Return True
    End Function

    Private Sub Send(s As Stream, w As TokenWriter)
        Dim data = w.ToArray()
        Dim pos As Integer = 0
        Dim packet As Byte = 1
        Do
            Dim size = Math.Min(4096 - 8, data.Length - pos)
            Dim last = pos + size >= data.Length
            Dim head As Byte() = {4, If(last, 1, 0), CByte((size + 8) >> 8), CByte((size + 8) And 255), 0, 0, packet, 0}
            s.Write(head, 0, 8)
            s.Write(data, pos, size)
            pos += size
            packet = CByte((packet + 1) And 255)
            If last Then Exit Do
        Loop
        s.Flush()
    End Sub

    Private Sub SendPrelogin(s As Stream)
        'VERSION, ENCRYPTION (not supported: no TLS), INSTOPT, THREADID, MARS
        Dim opts As Byte()() = {New Byte() {15, 0, 7, 208, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {0, 0, 0, 0}, New Byte() {0}}
        Dim w As New TokenWriter
        Dim offset = opts.Length * 5 + 1
        For k = 0 To opts.Length - 1
            w.Bytes({CByte(k), CByte(offset >> 8), CByte(offset And 255), 0, CByte(opts(k).Length)})
            offset += opts(k).Length
        Next
        w.Byte1(&HFF)
        For Each o In opts
            w.Bytes(o)
        Next
        Send(s, w)
    End Sub

    Private Function CheckLogin(p As Byte(), w As TokenWriter, ByRef session As Session) As Boolean
        Dim user = LoginString(p, 40, False)
        Dim pass = LoginString(p, 44, True)
        Dim db = LoginString(p, 68, False)
        ' The login name and password are compared exactly, so the login name is case-sensitive
        ' here, while SQL Server with its default case-insensitive server collation ignores case
        ' in login names.
        If user <> Login OrElse pass <> Password Then
            w.Err(18456, 1, 14, "Login failed for user '" & user & "'.")
            w.Done(2, 0, False)
            Return False
        End If
        ' Any database name in LOGIN7 is accepted and handed to Session, even one that does not
        ' exist; SQL Server refuses a login to such a database.
        session = New Session(db)
        w.EnvChange(1, If(db = "", "master", db), "master")
        w.Byte1(&HE3) : w.Int16(8) : w.Byte1(7) : w.Byte1(5) : w.Bytes(Session.Collation) : w.Byte1(0)
        w.EnvChange(4, "4096", "4096")
        Dim ack As New TokenWriter
        ' The server name, the version and the TDS version in LOGINACK are fixed here, whatever
        ' the client sent in LOGIN7; SQL Server answers with the TDS version agreed for that
        ' client.
        ack.Byte1(1) : ack.Bytes({&H74, 0, 0, 4}) : ack.BVarChar("Microsoft SQL Server") : ack.Bytes({15, 0, 7, 208})
        w.Byte1(&HAD) : w.Int16(ack.Length) : w.Bytes(ack.ToArray())
        w.Done(0, 0, False)
        Return True
    End Function

    Private Function LoginString(p As Byte(), at As Integer, password As Boolean) As String
        Dim offset = BitConverter.ToUInt16(p, at)
        Dim chars = BitConverter.ToUInt16(p, at + 2)
        Dim b(chars * 2 - 1) As Byte
        Array.Copy(p, offset, b, 0, b.Length)
        If password Then
            For k = 0 To b.Length - 1
                Dim x = b(k) Xor &HA5
                b(k) = CByte(((x << 4) And &HF0) Or (x >> 4))
            Next
        End If
        Return Encoding.Unicode.GetString(b)
    End Function
End Module

''' <summary>Writes TDS tokens (little-endian) into one response message.</summary>
Public Class TokenWriter
    Private ms As New MemoryStream
    Private bw As New BinaryWriter(ms)

    Public ReadOnly Property Length As Integer
        Get
            Return CInt(ms.Length)
        End Get
    End Property
    Public Function ToArray() As Byte()
        bw.Flush()
        Return ms.ToArray()
    End Function
    Public Sub Byte1(b As Integer)
        bw.Write(CByte(b))
    End Sub
    Public Sub Bytes(b As Byte())
        bw.Write(b)
    End Sub
    Public Sub Int16(v As Integer)
        bw.Write(CUShort(v))
    End Sub
    Public Sub Int32(v As Integer)
        bw.Write(v)
    End Sub
    Public Sub Int64(v As Long)
        bw.Write(v)
    End Sub
    Public Sub BVarChar(s As String)
        bw.Write(CByte(s.Length)) : bw.Write(Encoding.Unicode.GetBytes(s))
    End Sub
    Public Sub USVarChar(s As String)
        bw.Write(CUShort(s.Length)) : bw.Write(Encoding.Unicode.GetBytes(s))
    End Sub
    Public Sub EnvChange(type As Integer, newValue As String, oldValue As String)
        Byte1(&HE3) : Int16(3 + 2 * (newValue.Length + oldValue.Length)) : Byte1(type) : BVarChar(newValue) : BVarChar(oldValue)
    End Sub
    Public Sub Done(status As Integer, count As Long, more As Boolean)
        Byte1(&HFD) : Int16(status Or If(more, 1, 0)) : Int16(0) : Int64(count)
    End Sub
    Public Sub Err(number As Integer, state As Integer, severity As Integer, message As String)
        Dim e As New TokenWriter
        e.Int32(number) : e.Byte1(state) : e.Byte1(severity) : e.USVarChar(message) : e.BVarChar("MELLAFEN") : e.BVarChar("") : e.Int32(1)
        Byte1(&HAA) : Int16(e.Length) : Bytes(e.ToArray())
    End Sub
    ''' <summary>A value in the PLP form of nvarchar(max) and varbinary(max).</summary>
    Public Sub Plp(b As Byte())
        If b Is Nothing Then
            Int64(-1)
            Return
        End If
        Int64(b.Length)
        If b.Length > 0 Then Int32(b.Length) : Bytes(b)
        Int32(0)
    End Sub
End Class
