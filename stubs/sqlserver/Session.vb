' Part of the SQL Server stand-in: one client connection, its SQLite connection and its SET options.
Imports System.IO
Imports System.Text
Imports Mono.Data.Sqlite

Public Class Session
    'Collation sent to the client: LCID 0x0409, case-insensitive (SQL_Latin1_General_CP1_CI_AS).
    Public Shared ReadOnly Collation As Byte() = {9, 4, &HD0, 0, &H34}
    Private cn As SqliteConnection
    Private FmtOnly As Boolean
    Private Browse As Boolean
    Private doneToken As Integer = &HFD
    Private pending As Long() 'status, curcmd, count of the DONE not yet written

    ''' <summary>
    ''' The database argument is ignored: every session in this stub opens the one SQLite file at
    ''' Program.DbPath, where SQL Server would connect to the named database.
    ''' </summary>
    Public Sub New(database As String)
        cn = New SqliteConnection("Data Source=" & Program.DbPath & ";Version=3")
        cn.Open()
        Using c = cn.CreateCommand()
            c.CommandText = "PRAGMA busy_timeout = 10000"
            c.ExecuteNonQuery()
        End Using
    End Sub

    Public Sub Close()
        cn.Close()
    End Sub

    Public Sub Run(sql As String)
        RunWith(sql, New Dictionary(Of String, Object))
    End Sub

    Public Sub RunWith(sql As String, params As Dictionary(Of String, Object))
        Dim w As New TokenWriter
        If Not Execute(Translate.Split(sql), params, w) Then Throw New Exception("Setup failed: " & Encoding.Unicode.GetString(w.ToArray()))
    End Sub

    Public Sub Batch(sql As String, w As TokenWriter)
        If Program.Verbose Then Console.Error.WriteLine("BATCH: " & sql)
        doneToken = &HFD
        Dim ok = Execute(Translate.Split(sql), New Dictionary(Of String, Object), w)
        Flush(w, False, If(ok, 0, 2))
    End Sub

    ''' <summary>sp_executesql (or any procedure named by its first parameter's SQL): statement, declarations, values.</summary>
    Public Sub Rpc(p As Byte(), pos As Integer, w As TokenWriter)
        Dim r As New ParamReader(p, pos)
        Dim nameLen = r.UInt16()
        ' The procedure name or id is skipped, and the first parameter's text is always run as
        ' SQL, where SQL Server would run the procedure it names.
        If nameLen = &HFFFF Then r.UInt16() Else r.Skip(nameLen * 2)
        r.UInt16()
        Dim values As New List(Of KeyValuePair(Of String, Object))
        Do While r.More
            values.Add(r.Param())
        Loop
        Dim params As New Dictionary(Of String, Object)
        For k = 2 To values.Count - 1
            params(values(k).Key) = values(k).Value
        Next
        If Program.Verbose Then Console.Error.WriteLine("RPC: " & CStr(values(0).Value) & " " & String.Join(", ", params.Select(Function(x) x.Key & "=" & Convert.ToString(x.Value))))
        doneToken = &HFF
        Dim ok = Execute(Translate.Split(CStr(values(0).Value)), params, w)
        Flush(w, True, If(ok, 0, 2))
        w.Byte1(&H79) : w.Int32(If(ok, 0, 1))
        w.Byte1(&HFE) : w.Int16(If(ok, 0, 2)) : w.Int16(0) : w.Int64(0)
        doneToken = &HFD
    End Sub

    Private Sub Flush(w As TokenWriter, more As Boolean, errorStatus As Integer)
        If pending Is Nothing Then
            If doneToken = &HFD Then w.Done(errorStatus, 0, more)
            Return
        End If
        w.Byte1(doneToken) : w.Int16(CInt(pending(0)) Or errorStatus Or If(more, 1, 0)) : w.Int16(CInt(pending(1))) : w.Int64(pending(2))
        pending = Nothing
    End Sub

    Private Sub Completed(w As TokenWriter, status As Integer, curCmd As Integer, count As Long)
        If pending IsNot Nothing Then Flush(w, True, 0)
        pending = {status, curCmd, count}
    End Sub

    ''' <summary>Runs the statements; IF ... BEGIN ... END ELSE ... is worked out here. False after an error.</summary>
    Private Function Execute(stmts As List(Of String), params As Dictionary(Of String, Object), w As TokenWriter) As Boolean
        Dim i = 0
        Do While i < stmts.Count
            Dim s = stmts(i)
            Dim head = Translate.FirstWord(s)
            If head = "IF" Then
                Dim cond As Boolean
                Try
                    cond = CLng(Scalar("SELECT CASE WHEN " & Translate.ToSqlite(s.Substring(2)) & " THEN 1 ELSE 0 END", params)) = 1
                Catch ex As Exception
                    ReportError(w, ex) : Return False
                End Try
                Dim thenEnd = BlockEnd(stmts, i + 1)
                Dim elseStart = -1, elseEnd = thenEnd
                If thenEnd < stmts.Count AndAlso Translate.FirstWord(stmts(thenEnd)) = "ELSE" Then
                    elseStart = thenEnd + 1
                    elseEnd = BlockEnd(stmts, elseStart)
                End If
                If cond Then
                    If Not Execute(stmts.GetRange(i + 1, thenEnd - i - 1), params, w) Then Return False
                ElseIf elseStart > 0 Then
                    If Not Execute(stmts.GetRange(elseStart, elseEnd - elseStart), params, w) Then Return False
                End If
                i = elseEnd
                Continue Do
            End If
            If head <> "BEGIN" AndAlso head <> "END" Then
                If Not Statement(s, params, w) Then Return False
            End If
            i += 1
        Loop
        Return True
    End Function

    'The index after the statement or BEGIN ... END block that starts at i.
    Private Function BlockEnd(stmts As List(Of String), i As Integer) As Integer
        If i >= stmts.Count Then Return i
        If Translate.FirstWord(stmts(i)) <> "BEGIN" Then Return i + 1
        Dim depth = 0
        Do While i < stmts.Count
            Dim h = Translate.FirstWord(stmts(i))
            If h = "BEGIN" Then depth += 1
            If h = "END" Then depth -= 1
            i += 1
            If depth = 0 Then Return i
        Loop
        Return i
    End Function

    Private Function Statement(s As String, params As Dictionary(Of String, Object), w As TokenWriter) As Boolean
        If pending IsNot Nothing Then Flush(w, True, 0)
        Dim words = s.Trim().ToUpperInvariant().Split({" "c, vbTab, vbCr, vbLf, "("c}, StringSplitOptions.RemoveEmptyEntries)
        ' Only FMTONLY and NO_BROWSETABLE are kept; every other SET statement is answered as done
        ' and has no effect, unlike SQL Server, which applies them.
        If words(0) = "SET" Then
            If words.Length > 2 AndAlso words(1) = "FMTONLY" Then FmtOnly = words(2) = "ON"
            If words.Length > 2 AndAlso words(1) = "NO_BROWSETABLE" Then Browse = words(2) = "ON"
            Completed(w, 0, 0, 0)
            Return True
        End If
        Try
            Using c = cn.CreateCommand()
                c.CommandText = Translate.ToSqlite(s)
                For Each p In params
                    c.Parameters.Add(New SqliteParameter(p.Key, ToSqliteValue(p.Value)))
                Next
                If words(0) = "SELECT" OrElse words(0) = "WITH" Then
                    Using rd = c.ExecuteReader()
                        Completed(w, &H10, &HC1, Results(rd, s, w))
                    End Using
                ElseIf FmtOnly Then
                    Completed(w, 0, 0, 0)
                Else
                    Dim n = c.ExecuteNonQuery()
                    Dim cmd = If(words(0) = "INSERT", &HC3, If(words(0) = "DELETE", &HC4, If(words(0) = "UPDATE", &HC5, 0)))
                    Completed(w, If(cmd = 0, 0, &H10), cmd, Math.Max(n, 0))
                End If
            End Using
            Return True
        Catch ex As Exception
            If Program.Verbose Then Console.Error.WriteLine("ERROR: " & ex.Message & " IN " & Translate.ToSqlite(s))
            ReportError(w, ex)
            Return False
        End Try
    End Function

    Private Function Scalar(sql As String, params As Dictionary(Of String, Object)) As Object
        Using c = cn.CreateCommand()
            c.CommandText = sql
            For Each p In params
                c.Parameters.Add(New SqliteParameter(p.Key, ToSqliteValue(p.Value)))
            Next
            Return c.ExecuteScalar()
        End Using
    End Function

    Private Shared Function ToSqliteValue(v As Object) As Object
        If TypeOf v Is DateTime Then Return CDate(v).ToString("yyyy-MM-dd HH:mm:ss.fff")
        If TypeOf v Is Boolean Then Return If(CBool(v), 1, 0)
        If TypeOf v Is Decimal Then Return CDbl(v)
        Return If(v, DBNull.Value)
    End Function

    'SQL Server's numbers and wording for the errors the programs can meet.
    Private Sub ReportError(w As TokenWriter, ex As Exception)
        If pending IsNot Nothing Then Flush(w, True, 0)
        Dim m = ex.Message
        ' Messages not matched below go out as error 50000 with SQLite's own text, where SQL
        ' Server would give its own number and wording.
        Dim number = 50000
        Dim text = m
        Dim x = Text2(m, "no such table: ")
        If x IsNot Nothing Then number = 208 : text = "Invalid object name '" & x & "'."
        x = Text2(m, "no such column: ")
        If x IsNot Nothing Then number = 207 : text = "Invalid column name '" & x & "'."
        x = Text2(m, "near """)
        If x IsNot Nothing Then number = 102 : text = "Incorrect syntax near '" & x.TrimEnd(""""c, ":"c) & "'."
        ' Any SQLite UNIQUE failure is reported as 2627 with SQLite's message appended, without
        ' the constraint and table names SQL Server puts in its text.
        If m.Contains("UNIQUE constraint failed") Then number = 2627 : text = "Violation of PRIMARY KEY constraint. Cannot insert duplicate key. " & m
        If m.Contains("NOT NULL constraint failed") Then number = 515 : text = "Cannot insert the value NULL into column. " & m
        w.Err(number, 1, 16, text)
        Completed(w, 2, 0, 0)
    End Sub

    Private Shared Function Text2(m As String, prefix As String) As String
        Dim k = m.IndexOf(prefix)
        If k < 0 Then Return Nothing
        Return m.Substring(k + prefix.Length).Split({" "c, vbLf, vbCr}, StringSplitOptions.RemoveEmptyEntries).FirstOrDefault()
    End Function

    ''' <summary>Sends one result set: COLMETADATA, the browse tokens when asked for, the rows. Returns the row count.</summary>
    Private Function Results(rd As SqliteDataReader, sql As String, w As TokenWriter) As Long
        Dim rows As New List(Of Object())
        Do While rd.Read()
            Dim row(rd.FieldCount - 1) As Object
            For k = 0 To rd.FieldCount - 1
                Try
                    row(k) = rd.GetValue(k)
                Catch ex As Exception
                    row(k) = rd.GetString(k)
                End Try
            Next
            rows.Add(row)
        Loop
        Dim table = Translate.FromTable(sql)
        Dim info = TableInfo(table)
        Dim cols As New List(Of Column)
        For k = 0 To rd.FieldCount - 1
            Dim c As New Column With {.Name = rd.GetName(k)}
            Dim ti As String() = Nothing
            If info.TryGetValue(c.Name.ToUpperInvariant(), ti) Then
                c.Kind = Column.FromDeclared(ti(0)) : c.Size = Column.DeclaredSize(ti(0)) : c.InTable = True : c.Key = ti(1) <> "0"
                c.Identity = c.Key AndAlso ti(0).ToUpperInvariant() = "INTEGER"
            Else
                Dim decl = ""
                Try
                    decl = rd.GetDataTypeName(k)
                Catch ex As Exception
                End Try
                c.Kind = If(decl <> "", Column.FromDeclared(decl), Column.FromValue(rows.Select(Function(r) r(k)).FirstOrDefault(Function(v) v IsNot Nothing AndAlso Not IsDBNull(v))))
                If rows.Any(Function(r) TypeOf r(k) Is String AndAlso CStr(r(k)).Length > 4000) Then c.Size = 0
            End If
            cols.Add(c)
        Next
        w.Byte1(&H81) : w.Int16(cols.Count)
        For Each c In cols
            c.WriteMeta(w)
        Next
        If Browse AndAlso table <> "" Then
            Dim t As New TokenWriter
            t.Byte1(1) : t.USVarChar(table)
            w.Byte1(&HA4) : w.Int16(t.Length) : w.Bytes(t.ToArray())
            Dim ci As New TokenWriter
            For k = 0 To cols.Count - 1
                ci.Byte1(k + 1) : ci.Byte1(If(cols(k).InTable, 1, 0)) : ci.Byte1(If(cols(k).InTable, If(cols(k).Key, 8, 0), 4))
            Next
            w.Byte1(&HA5) : w.Int16(ci.Length) : w.Bytes(ci.ToArray())
        End If
        If FmtOnly Then Return 0
        For Each row In rows
            w.Byte1(&HD1)
            For k = 0 To cols.Count - 1
                cols(k).WriteValue(w, row(k))
            Next
        Next
        Return rows.Count
    End Function

    'Column name (upper case) -> declared type, primary key position.
    Private Function TableInfo(table As String) As Dictionary(Of String, String())
        Dim d As New Dictionary(Of String, String())
        If table = "" Then Return d
        Using c = cn.CreateCommand()
            c.CommandText = "PRAGMA table_info([" & table & "])"
            Using rd = c.ExecuteReader()
                Do While rd.Read()
                    d(CStr(rd("name")).ToUpperInvariant()) = {CStr(rd("type")), CStr(rd("pk"))}
                Loop
            End Using
        End Using
        Return d
    End Function
End Class
