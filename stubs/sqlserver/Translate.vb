' Part of the SQL Server stand-in: splits a T-SQL batch into statements and turns each into SQLite's SQL.
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' Rewrites a statement token by token and changes only the constructs handled below, keeping
''' spacing and comments. Any other T-SQL is passed to SQLite unchanged and may fail there.
''' </summary>
Public Module Translate
    Private Class Token
        Public Text As String
        Public Kind As Char 'W word, S string, N number, Q quoted name, " " space, O other
        Public ReadOnly Property Upper As String
            Get
                Return If(Kind = "W"c, Text.ToUpperInvariant(), "")
            End Get
        End Property
    End Class

    Private Function Tokens(sql As String) As List(Of Token)
        Dim list As New List(Of Token)
        Dim i = 0
        Do While i < sql.Length
            Dim c = sql(i)
            Dim j = i + 1
            Dim kind = "O"c
            If Char.IsWhiteSpace(c) Then
                Do While j < sql.Length AndAlso Char.IsWhiteSpace(sql(j)) : j += 1 : Loop
                kind = " "c
            ElseIf c = "-"c AndAlso j < sql.Length AndAlso sql(j) = "-"c Then
                j = sql.IndexOf(vbLf, i) : If j < 0 Then j = sql.Length
                kind = " "c
            ElseIf c = "/"c AndAlso j < sql.Length AndAlso sql(j) = "*"c Then
                j = sql.IndexOf("*/", i + 2) + 2 : If j < 2 Then j = sql.Length
                kind = " "c
            ElseIf c = "'"c Then
                Do While j < sql.Length
                    If sql(j) = "'"c Then
                        If j + 1 < sql.Length AndAlso sql(j + 1) = "'"c Then j += 2 : Continue Do
                        Exit Do
                    End If
                    j += 1
                Loop
                j = Math.Min(j + 1, sql.Length)
                kind = "S"c
            ElseIf c = "["c OrElse c = """"c Then
                j = sql.IndexOf(If(c = "["c, "]"c, """"c), j) + 1 : If j = 0 Then j = sql.Length
                kind = "Q"c
            ElseIf Char.IsDigit(c) Then
                Do While j < sql.Length AndAlso (Char.IsLetterOrDigit(sql(j)) OrElse sql(j) = "."c) : j += 1 : Loop
                kind = "N"c
            ElseIf Char.IsLetter(c) OrElse c = "_"c OrElse c = "@"c OrElse c = "#"c Then
                Do While j < sql.Length AndAlso (Char.IsLetterOrDigit(sql(j)) OrElse "_@#$".Contains(sql(j))) : j += 1 : Loop
                kind = "W"c
            End If
            list.Add(New Token With {.Text = sql.Substring(i, j - i), .Kind = kind})
            i = j
        Loop
        Return list
    End Function

    Private ReadOnly Starters As String() = {"INSERT", "UPDATE", "DELETE", "IF", "BEGIN", "ELSE", "END", "CREATE", "DROP", "ALTER", "DECLARE", "EXEC", "EXECUTE", "PRINT"}

    ''' <summary>The statements of a batch: split at ';' and where a new statement's first word stands.</summary>
    Public Function Split(sql As String) As List(Of String)
        Dim stmts As New List(Of String)
        Dim cur As New StringBuilder
        Dim first = "", prev = ""
        Dim depth = 0, caseDepth = 0
        Dim seenValues = False, seenSet = False
        Dim finish = Sub()
                         If cur.ToString().Trim() <> "" Then stmts.Add(cur.ToString().Trim())
                         cur.Clear() : first = "" : prev = "" : seenValues = False : seenSet = False : caseDepth = 0
                     End Sub
        For Each t In Tokens(sql)
            If t.Text = ";" AndAlso depth = 0 Then finish() : Continue For
            Dim u = t.Upper
            If u <> "" AndAlso depth = 0 Then
                Dim starts = Starters.Contains(u)
                If (u = "END" OrElse u = "ELSE") AndAlso caseDepth > 0 Then starts = False
                If u = "SELECT" Then starts = Not (first = "INSERT" AndAlso Not seenValues) AndAlso first <> "CREATE" AndAlso Not {"UNION", "ALL", "EXCEPT", "INTERSECT"}.Contains(prev)
                If u = "SET" Then starts = Not (first = "UPDATE" AndAlso Not seenSet)
                If u = "IF" AndAlso {"TABLE", "VIEW", "INDEX"}.Contains(prev) Then starts = False 'DROP TABLE IF EXISTS
                If first = "BEGIN" OrElse first = "END" OrElse first = "ELSE" Then starts = True
                If starts Then finish()
            End If
            If u <> "" Then
                If first = "" Then first = u
                If u = "CASE" Then caseDepth += 1
                If u = "END" AndAlso caseDepth > 0 Then caseDepth -= 1
                If u = "VALUES" Then seenValues = True
                If u = "SET" Then seenSet = True
                prev = u
            End If
            If t.Text = "(" Then depth += 1
            If t.Text = ")" Then depth -= 1
            cur.Append(t.Text)
        Next
        finish()
        Return stmts
    End Function

    Public Function FirstWord(s As String) As String
        Dim t = Tokens(s).FirstOrDefault(Function(x) x.Kind = "W"c)
        Return If(t Is Nothing, "", t.Upper)
    End Function

    ''' <summary>The one table a SELECT reads, or "" (a join, or no table).</summary>
    Public Function FromTable(s As String) As String
        Dim m = Regex.Match(s, "\bFROM\s+(?:\[?dbo\]?\.)?\[?(\w+)\]?(\s*(,|\bJOIN\b|\bINNER\b|\bLEFT\b))?", RegexOptions.IgnoreCase)
        If Not m.Success OrElse m.Groups(2).Success Then Return ""
        Return m.Groups(1).Value
    End Function

    ''' <summary>One T-SQL statement in SQLite's words.</summary>
    Public Function ToSqlite(s As String) As String
        Dim t = Tokens(s)
        Dim sb As New StringBuilder
        Dim depth = 0
        Dim limit As String = Nothing
        Dim prevWord = ""
        Dim i = 0
        Do While i < t.Count
            Dim tok = t(i)
            Dim u = tok.Upper
            Dim nextTok = If(i + 1 < t.Count, t(i + 1), Nothing)
            If tok.Text = "(" Then depth += 1
            If tok.Text = ")" Then depth -= 1
            If u = "N" AndAlso nextTok IsNot Nothing AndAlso nextTok.Kind = "S"c Then
                i += 1 : Continue Do
            ElseIf u = "DBO" AndAlso nextTok IsNot Nothing AndAlso nextTok.Text = "." Then
                i += 2 : Continue Do
            ElseIf tok.Kind = "N"c AndAlso tok.Text.StartsWith("0x", StringComparison.OrdinalIgnoreCase) Then
                sb.Append("X'" & tok.Text.Substring(2) & "'")
            ElseIf u = "TOP" AndAlso (prevWord = "SELECT" OrElse prevWord = "DISTINCT") Then
                Dim k = i + 1
                Do While t(k).Kind = " "c OrElse t(k).Text = "(" : k += 1 : Loop
                ' A TOP inside parentheses, as in a subquery, is dropped with no LIMIT put in its
                ' place, so that subquery returns all its rows instead of only the first ones.
                If depth = 0 Then limit = t(k).Text
                k += 1
                Do While k < t.Count AndAlso (t(k).Kind = " "c OrElse t(k).Text = ")") : k += 1 : Loop
                sb.Append(" ")
                i = k : prevWord = "TOP" : Continue Do
            ElseIf u = "SCOPE_IDENTITY" Then
                sb.Append("last_insert_rowid")
            ElseIf u = "@@IDENTITY" Then
                sb.Append("last_insert_rowid()")
            ElseIf u = "GETDATE" Then
                'datetime keeps 1/300 s (25920000 a day), so a time read back compares equal to the stored one
                sb.Append("strftime('%Y-%m-%d %H:%M:%f',ROUND(julianday('now','localtime')*25920000)/25920000.0)")
                i += 3 : Continue Do
            ElseIf u = "ISNULL" Then
                sb.Append("IFNULL")
            ElseIf u = "LEN" Then
                ' SQLite's length counts trailing spaces, which SQL Server's LEN leaves out, so
                ' 'ab  ' gives 4 here and 2 on SQL Server.
                sb.Append("LENGTH")
            Else
                sb.Append(tok.Text)
            End If
            If u <> "" Then prevWord = u
            i += 1
        Loop
        Dim r = sb.ToString()
        If limit IsNot Nothing Then r = r.TrimEnd() & " LIMIT " & limit
        If FirstWord(s) = "CREATE" Then
            ' The seed and step of IDENTITY are dropped, so numbering always starts at 1 and goes
            ' up by 1, whatever IDENTITY(s, i) said.
            r = Regex.Replace(r, "\b(BIG)?INT\s+IDENTITY\s*\(\s*\d+\s*,\s*\d+\s*\)(\s+NOT\s+NULL)?(\s+PRIMARY\s+KEY)?", "INTEGER PRIMARY KEY AUTOINCREMENT", RegexOptions.IgnoreCase)
            r = Regex.Replace(r, "(\w+\s+)DATETIME2?\b", "$1SQLDATETIME", RegexOptions.IgnoreCase)
            r = Regex.Replace(r, "\bVARBINARY\s*\(\s*(\d+|MAX)\s*\)", "BLOB", RegexOptions.IgnoreCase)
            r = Regex.Replace(r, "\(\s*MAX\s*\)", "", RegexOptions.IgnoreCase)
            ' SQLite's NOCASE folds only ASCII letters, so non-ASCII letters still compare by
            ' case, unlike SQL Server's default case-insensitive collation.
            r = Regex.Replace(r, "\bN?(VAR)?CHAR\b(\s*\(\s*\d+\s*\))?", "$0 COLLATE NOCASE", RegexOptions.IgnoreCase)
        End If
        Return r
    End Function
End Module
