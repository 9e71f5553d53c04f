Imports System.Data.SqlClient


Partial Public Class clsDS
    ''' <summary>
    ''' CNN is the connection that New creates. Methods open it when needed and most of them close
    ''' it again when they finish. Row_Add leaves it open, and a reader from ExecuteReader holds it
    ''' open until that reader is closed.
    ''' </summary>
    Private CNN As SqlConnection
    ''' <summary>
    ''' DA starts on "select top 0 *" for the table, which gives it the table's columns. Fill,
    ''' DS_Get, Row_Get, Row_GetOrCreate and Row_Exists each replace its SelectCommand with their
    ''' own query, and that query stays in place for whatever runs next.
    ''' </summary>
    Public DA As SqlDataAdapter
    ''' <summary>
    ''' CB is held in a field so the builder stays attached to DA. The builder produces the insert
    ''' and update commands that DA.Update runs in Row_Add and Update.
    ''' </summary>
    Private CB As SqlCommandBuilder
    ''' <summary>
    ''' DS.Tables(0) is the table that Row_New, Row_Add, Row_Count and Update work on. When the
    ''' cache supplies DS, every instance for that table name shares the same DataSet object.
    ''' </summary>
    Public DS As New DataSet
    ''' <summary>
    ''' CMD is bound to CNN in New and shared by Identity, ExecuteNonQuery and ExecuteNonQueryCEH.
    ''' Each of them overwrites CommandText, so no call can count on text left by an earlier one.
    ''' </summary>
    Public CMD As New SqlCommand
    Private gFlgAdd As Boolean
    ''' <summary>
    ''' This timeout, in seconds, is applied only by Fill. The other query methods keep the timeout
    ''' their commands were created with.
    ''' </summary>
    Public gCommandTimeout As Integer = 30

    Private handle As IntPtr
    Private disposed As Boolean = False
    Public Declare Function CloseHandle Lib "kernel32" (ByVal hObject As Long) As Long
    ''' <summary>
    ''' TableName is pFile with any "|" options removed. Identity and Row_AddOrUpdate_IfExists_SQL
    ''' put it straight into their SQL.
    ''' </summary>
    Public TableName As String
    ''' <summary>
    ''' This is the thread that ran New. NetworkError suspends it, and NetworkError_Show resumes or
    ''' aborts it.
    ''' </summary>
    Private currentThread As System.Threading.Thread
    Private threadNetworkError As System.Threading.Thread
    Private pausedThreads As Collection
    ''' <summary>
    ''' When True, the methods show no dialogs. Network errors are retried a fixed number of times
    ''' with pauses between attempts, and other errors go to the event log. New does not read this
    ''' flag.
    ''' </summary>
    Public gBatchMode As Boolean
    ''' <summary>
    ''' Created the first time EventLog_Write runs, then reused for later entries.
    ''' </summary>
    Private tmpLog As EventLog


    ''' <summary>
    ''' pFile holds a table name and may be followed by "|" options. With pFile "ORDERS|NOCACHE",
    ''' TableName becomes "ORDERS" and the cache is skipped. New either reuses the adapter, dataset
    ''' and command cached under the upper-case name, or builds them from the table's schema and
    ''' registers them in the cache. When pTable is given, its structure is used instead of querying
    ''' the server.
    ''' </summary>
    Public Sub New(pFile As String, pCNNStr As String, Optional pTable As DataTable = Nothing)
        Dim x As Integer
        Dim FlgFound As Boolean
        Dim FlgUseCache = True

        ' Captured here so that a later network error can pause this thread while the dialog is
        ' shown.
        currentThread = System.Threading.Thread.CurrentThread

        ' The dialog is created once, using the first connection string seen. Later instances
        ' reuse it no matter which connection string they were given.
        If fNetworkError Is Nothing Then fNetworkError = New frmNetworkError(pCNNStr)

        ' For "ORDERS| nocache", s is {"ORDERS", " nocache"}. UBound is 1, so the options are
        ' scanned, and Trim with UCase makes the match ignore case and surrounding spaces.
        Dim s As String() = Split(pFile, "|")
        If UBound(s) > 0 Then
            For x = LBound(s) To UBound(s)
                If UCase(Trim(s(x))) = "NOCACHE" Then
                    FlgUseCache = False
                    Exit For
                End If
            Next
            ' This keeps the text before the first "|". For "ORDERS|NOCACHE", InStr gives 7 and
            ' Mid(pFile, 1, 6) gives "ORDERS". The branch runs only when a "|" exists, so InStr
            ' cannot return 0 here.
            pFile = Mid(pFile, 1, InStr(pFile, "|") - 1)
        End If
        CNN = New SqlConnection(pCNNStr)
        Me.TableName = pFile

        ' XREFMST is never cached. The upper-case comparison also catches "xrefmst".
        If (UCase(pFile) = "XREFMST") Then
            FlgUseCache = False
        End If

        ' The lookup scans the cache one entry at a time. Entries are stored under upper-case
        ' names, so pFile is upper-cased before comparing. On a hit, CB stays Nothing, and CMD
        ' keeps the connection of the instance that first registered the entry rather than this
        ' instance's CNN.
        If FlgUseCache Then
            If cLORLEVONav IsNot Nothing Then
                If cLORLEVONav.aDataset IsNot Nothing Then
                    For x = 0 To UBound(cLORLEVONav.aDataset)
                        If cLORLEVONav.aDataset(x).Name = UCase(pFile) Then
                            Me.DA = cLORLEVONav.aDataset(x).DA
                            Me.DS = cLORLEVONav.aDataset(x).DS
                            Me.CMD = cLORLEVONav.aDataset(x).CMD
                            FlgFound = True
                            Exit For
                        End If
                    Next
                End If
            End If
        End If


        If Not FlgFound Then

            ' The loop repeats only when a network error leads to NetworkError and Continue While.
            ' Each pass rebuilds the adapter from the start.
            While True

                Try
                    If CNN.State <> ConnectionState.Open Then
                        CNN.Open()
                    End If
                    ' "top 0" returns the columns with no rows, so the Fill below gives DS an
                    ' empty Tables(0) named "Table" that carries the table's schema.
                    DA = New SqlDataAdapter("select top 0 * from " + pFile, CNN)
                    CB = New SqlCommandBuilder(DA)
                    If pTable Is Nothing Then
                        DA.Fill(DS)
                    Else
                        ' Clone copies the structure of pTable without its rows. The adapter is
                        ' still created, but it is not filled.
                        DS.Tables.Add(pTable.Clone)
                    End If
                    CMD.Connection = CNN

                    ' New entries are appended to the cache. An empty cache gets a one-slot array.
                    ' Otherwise the array grows by one: with three entries at 0 to 2, x becomes 3
                    ' and ReDim Preserve keeps the first three.
                    If FlgUseCache AndAlso cLORLEVONav IsNot Nothing Then
                        If cLORLEVONav.aDataset Is Nothing Then
                            x = 0
                            cLORLEVONav.aDataset = New Object(0) {}
                        Else
                            x = UBound(cLORLEVONav.aDataset) + 1
                            ReDim Preserve cLORLEVONav.aDataset(x)
                        End If
                        cLORLEVONav.aDataset(x).Name = UCase(pFile)
                        cLORLEVONav.aDataset(x).DA = DA
                        cLORLEVONav.aDataset(x).DS = DS
                        cLORLEVONav.aDataset(x).CMD = CMD
                    End If
                    ' The schema read is finished, so the connection is closed and New leaves no
                    ' open connection behind.
                    If CNN.State = ConnectionState.Open Then
                        CNN.Close()
                    End If
                Catch ex As Exception
                    CNN.Close()
                    ' Network errors are recognised by their message text, ignoring case. They
                    ' bring up the dialog no matter what gBatchMode says. Any other error reaches
                    ' the error form once, and New then ends; if the adapter was never assigned,
                    ' DA stays Nothing.
                    If InStr(UCase(Err.Description), "GENERAL NETWORK ERROR") > 0 Or InStr(UCase(Err.Description), "ERROR CONNECTING TO SQL") > 0 Then
                        NetworkError()
                        Continue While
                    Else
                        If Not gBatchMode Then
                            cFrmBTErr.ErrorEvent("", 6, "", "", "", 0, "")
                        End If
                    End If
                End Try
                Exit While
            End While
        End If
    End Sub

    ''' <summary>
    ''' The dialog runs on its own thread, and the calling thread suspends itself. The caller's
    ''' retry step runs only after NetworkError_Show resumes it.
    ''' </summary>
    Private Sub NetworkError()
        threadNetworkError = New System.Threading.Thread(New Threading.ThreadStart(AddressOf Me.NetworkError_Show))
        threadNetworkError.Start()
        currentThread.Suspend()
    End Sub

    ''' <summary>
    ''' Runs on the helper thread and blocks there until the modal dialog closes. Retry resumes the
    ''' caller, which then repeats its failed step. Quit resumes the caller and aborts it, so a
    ''' ThreadAbortException is raised in the caller's code.
    ''' </summary>
    Private Sub NetworkError_Show()
        fNetworkError.ShowDialog()

        Select Case fNetworkError.Action
            Case frmNetworkError.Actions.Retry
                currentThread.Resume()
                threadNetworkError = Nothing
            Case frmNetworkError.Actions.Quit
                currentThread.Resume()
                currentThread.Abort()
        End Select
    End Sub


    ''' <summary>
    ''' Returns a detached row with the columns of Tables(0). The row reaches the database only
    ''' through Row_Add.
    ''' </summary>
    Public Function Row_New() As DataRow
        Return DS.Tables(0).NewRow
    End Function

    Public Sub Row_Add(ByRef r As DataRow)
        Try
            If CNN.State <> ConnectionState.Open Then CNN.Open() 'left open, so that Identity reads @@IDENTITY in the insert's session
            ' Adding the row and calling DA.Update sends every pending change in Tables(0) to the
            ' database, not only r. Only SqlException is caught; any other exception reaches the
            ' caller.
            DS.Tables(0).Rows.Add(r)
            DA.Update(DS, DS.Tables(0).TableName)
        Catch EX As SqlException
            MsgBox(Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the rows in DS with the results of pSql. In batch mode, network errors are retried
    ''' while x &lt;= 3: x goes 0, 1, 2, 3, 4, which allows four retries with 3 s pauses, and the
    ''' fifth failure is logged. In interactive mode the dialog allows unlimited retries. Errors are
    ''' never passed to the caller.
    ''' </summary>
    Public Sub Fill(pSql As String)
        Dim x As Integer
        Dim hSQL As SqlCommand
        hSQL = New SqlCommand(pSql, CNN)
        While True
            Try
                If hSQL.Connection.State <> ConnectionState.Open Then hSQL.Connection.Open()
                hSQL.CommandTimeout = gCommandTimeout
                ' Clear removes rows but keeps the table's columns. DA.Fill(DS), given no table
                ' name, fills the table named "Table", which is the name New gave Tables(0) when
                ' it filled it.
                DS.Clear()
                DA.SelectCommand = hSQL
                DA.Fill(DS)
            Catch ex As Exception
                If InStr(UCase(Err.Description), "GENERAL NETWORK ERROR") > 0 Or InStr(UCase(Err.Description), "ERROR CONNECTING TO SQL") > 0 Then
                    If Not gBatchMode Then
                        NetworkError()
                        Continue While
                    Else
                        If x <= 3 Then
                            x = x + 1
                            Threading.Thread.Sleep(3000)
                            Continue While
                        Else
                            EventLog_Write("Fill", Err.Description & " SQL= " & pSql, EventLogEntryType.Error)
                        End If
                    End If
                Else
                    If Not gBatchMode Then
                        cFrmBTErr.ErrorEvent("", 6, "", "", "", 0, "")
                    Else
                        EventLog_Write("Fill", Err.Description & " SQL= " & pSql, EventLogEntryType.Error)
                    End If
                End If
            Finally
                ' Finally also runs before Continue While, so every attempt starts from a closed
                ' connection and opens it again.
                If hSQL.Connection IsNot Nothing Then hSQL.Connection.Close()
            End Try
            Exit While
        End While
    End Sub

    ''' <summary>
    ''' Uses the same retry rules as Fill but fills a fresh DataSet, so DS is left untouched. If
    ''' every attempt fails, the returned DataSet has no tables.
    ''' </summary>
    Public Function DS_Get(pSql As String) As DataSet
        Dim x As Integer
        Dim hSQL As SqlCommand
        Dim hDS As New DataSet

        hSQL = New SqlCommand(pSql, CNN)
        While True
            Try
                If hSQL.Connection.State <> ConnectionState.Open Then hSQL.Connection.Open()
                DA.SelectCommand = hSQL
                DA.Fill(hDS)
            Catch ex As Exception
                If InStr(UCase(Err.Description), "GENERAL NETWORK ERROR") > 0 Or InStr(UCase(Err.Description), "ERROR CONNECTING TO SQL") > 0 Then
                    If Not gBatchMode Then
                        NetworkError()
                        Continue While
                    Else
                        If x <= 3 Then
                            x = x + 1
                            Threading.Thread.Sleep(3000)
                            Continue While
                        Else
                            EventLog_Write("DS_Get", Err.Description & " SQL= " & pSql, EventLogEntryType.Error)
                        End If
                    End If
                Else
                    If Not gBatchMode Then
                        cFrmBTErr.ErrorEvent("", 6, "", "", "", 0, "")
                    Else
                        EventLog_Write("DS_Get", Err.Description & " SQL= " & pSql, EventLogEntryType.Error)
                    End If
                End If
            Finally
                If hSQL.Connection IsNot Nothing Then hSQL.Connection.Close()
            End Try
            Exit While
        End While
        Return hDS
    End Function

    ''' <summary>
    ''' Rows.Count includes rows marked deleted that have not yet been saved or accepted.
    ''' </summary>
    Public Function Row_Count() As Long
        Return DS.Tables(0).Rows.Count
    End Function

    ''' <summary>
    ''' Returns the first row, or Nothing when the query returns no rows or fails. A query that
    ''' starts with "SELECT *" or "SELECT TOP 0 *" reloads DS itself, so the returned row belongs to
    ''' DS.Tables(0) and Update can save changes made to it. Any other query is read into a separate
    ''' DataSet.
    ''' </summary>
    Public Function Row_Get(pSql As String) As DataRow
        Dim x As Integer
        Dim hSQL As SqlCommand
        Dim hDS As DataSet

        hSQL = New SqlCommand(pSql, CNN)
        On Error GoTo L1
Start:
        If hSQL.Connection.State <> ConnectionState.Open Then hSQL.Connection.Open()
        ' The prefix test ignores case but needs exact spacing. "select * from T" loads into DS,
        ' while "SELECT TOP 1 * from T" and "SELECT  *" with two spaces go to a new DataSet.
        If UCase(Mid(pSql, 1, 8)) = "SELECT *" Or UCase(Mid(pSql, 1, 14)) = "SELECT TOP 0 *" Then
            DS.Clear()
            ' Dropping the tables lets Fill rebuild Tables(0) from the query's own columns.
            DS.Tables.Clear()
            hDS = DS
        Else
            hDS = New DataSet
        End If
        DA.SelectCommand = hSQL
        DA.Fill(hDS)
        If hSQL.Connection IsNot Nothing Then hSQL.Connection.Close()
        If hDS.Tables(0).Rows.Count > 0 Then Row_Get = hDS.Tables(0).Rows(0)
        Exit Function

' Resume Start repeats the step from the connection open onward. Network retries and deadlock
' retries share the counter x. A deadlock, detected by the case-sensitive text "deadlock victim",
' is retried while x <= 1, which means at most two retries with 500 ms pauses, and fewer if
' network retries have already raised x.
L1:     If InStr(UCase(Err.Description), "GENERAL NETWORK ERROR") > 0 Or InStr(UCase(Err.Description), "ERROR CONNECTING TO SQL") > 0 Then
            If Not gBatchMode Then
                NetworkError()
                Resume Start
            Else
                If x <= 3 Then
                    x = x + 1
                    Threading.Thread.Sleep(3000)
                    Resume Start
                Else
                    EventLog_Write("Row_Get", Err.Description & " SQL= " & pSql, EventLogEntryType.Error)
                End If
            End If
        ElseIf Err.Description.IndexOf("deadlock victim") > -1 And x <= 1 Then
            x = x + 1
            Threading.Thread.Sleep(500)
            Resume Start
        Else
            ' On the error form, "RETRY" reopens the connection, and Resume repeats the exact
            ' statement that failed rather than jumping to Start. Any other answer calls
            ' ExitThread, which ends the message loop of the current thread, and the function
            ' returns Nothing.
            If Not gBatchMode Then
                cFrmBTErr.pProc = "clsDataSet:Row_Get"
                cFrmBTErr.ErrorEvent("", 6, "", "", "", 0, "Invalid SQL statement. SQL=" & pSql)
                Select Case cFrmBTErr.pRtn
                    Case "RETRY"
                        ReOpen()
                        Resume
                    Case Else
                        System.Windows.Forms.Application.ExitThread()
                End Select
            Else
                EventLog_Write("Row_Get", Err.Description & " SQL= " & pSql, EventLogEntryType.Error)
            End If
        End If
    End Function

    ''' <summary>
    ''' Opens CNN only when it is Closed, and hides any error. If the reopen fails, the resumed
    ''' statement simply fails again and comes back to the handler.
    ''' </summary>
    Private Sub ReOpen()
        On Error Resume Next
        If CNN.State = ConnectionState.Closed Then CNN.Open()
    End Sub

    ''' <summary>
    ''' Works like Row_Get, but only the "SELECT *" prefix reloads DS. When no row comes back, it
    ''' returns a new detached row built from the result's columns and sets pFlgAdd to True. Pass
    ''' that same flag to Row_AddOrUpdate.
    ''' </summary>
    Public Function Row_GetOrCreate(pSql As String, ByRef pFlgAdd As Boolean) As DataRow
        Dim x As Integer
        Dim hSQL As SqlCommand
        Dim hDS As DataSet
        Dim hRow As DataRow

        hSQL = New SqlCommand(pSql, CNN)
        On Error GoTo L1
Start:
        If hSQL.Connection.State <> ConnectionState.Open Then hSQL.Connection.Open()
        If UCase(Mid(pSql, 1, 8)) = "SELECT *" Then
            DS.Clear()
            DS.Tables.Clear()
            hDS = DS
        Else
            hDS = New DataSet
        End If
        DA.SelectCommand = hSQL
        DA.Fill(hDS)
        If hDS.Tables(0).Rows.Count > 0 Then
            hRow = hDS.Tables(0).Rows(0)
            pFlgAdd = False
        Else
            ' Only when hDS is DS does this row follow the schema of DS.Tables(0), the table that
            ' Row_Add and Update work on.
            hRow = hDS.Tables(0).NewRow
            pFlgAdd = True
        End If
        If hSQL.Connection IsNot Nothing Then hSQL.Connection.Close()
        ' Return leaves the function before L1, so the handler runs only when On Error jumps to
        ' it.
        Return hRow
L1:     If InStr(UCase(Err.Description), "GENERAL NETWORK ERROR") > 0 Or InStr(UCase(Err.Description), "ERROR CONNECTING TO SQL") > 0 Then
            If Not gBatchMode Then
                NetworkError()
                Resume Start
            Else
                If x <= 3 Then
                    x = x + 1
                    Threading.Thread.Sleep(3000)
                    Resume Start
                Else
                    EventLog_Write("Row_GetOrCreate", Err.Description & " SQL= " & pSql, EventLogEntryType.Error)
                End If
            End If
        ElseIf Err.Description.IndexOf("deadlock victim") > -1 And x <= 1 Then
            x = x + 1
            Threading.Thread.Sleep(500)
            Resume Start
        Else
            If Not gBatchMode Then
                cFrmBTErr.pProc = "clsDataSet:Row_GetOrCreate"
                cFrmBTErr.ErrorEvent("", 6, "", "", "", 0, "")
                Select Case cFrmBTErr.pRtn
                    Case "RETRY"
                        ReOpen()
                        Resume
                    Case Else
                        System.Windows.Forms.Application.ExitThread()
                End Select
            Else
                EventLog_Write("Row_GetOrCreate", Err.Description & " SQL= " & pSql, EventLogEntryType.Error)
            End If
        End If
    End Function


    ''' <summary>
    ''' pFlgAdd True inserts r through Row_Add. False calls Update, which saves every pending change
    ''' in DS.Tables(0), including edits to a row that Row_GetOrCreate loaded into DS.
    ''' </summary>
    Public Sub Row_AddOrUpdate(r As DataRow, pFlgAdd As Boolean)
        If pFlgAdd Then
            Row_Add(r)
        Else
            Me.Update()
        End If
    End Sub

    ''' <summary>
    ''' Builds an IF NOT EXISTS / INSERT / ELSE UPDATE script and returns it as text without running
    ''' it. Values are read by position in DS.Tables(0), so r must have the same column order as
    ''' that table. Every value is written as a quoted string with any single quotes doubled.
    ''' </summary>
    Public Function Row_AddOrUpdate_IfExists_SQL(r As DataRow, pKeyColumns As String, Optional pIdentityColumn As String = "") As String

        Dim s As String
        Dim SqlCols() As String
        Dim Where As String, Cols As String, Values As String, Set_ As String
        Dim x As Integer, y As Integer
        Dim IdentityExists As Integer = -1

        Dim dcFields As New Collection
        ' Key names are matched exactly against column names, with case counting and no trimming,
        ' so in "ID, CODE" the entry " CODE" matches nothing. If no key matches, Where stays
        ' empty.
        SqlCols = Split(pKeyColumns, ",")
        For Each j As String In SqlCols
            For x = 0 To DS.Tables(0).Columns.Count - 1
                If Me.DS.Tables(0).Columns(x).ColumnName = j Then
                    If Where <> "" Then
                        Where = Where & vbTab & "AND "
                    End If
                    ' With keys "ID,CODE" holding 5 and O'Neil, Where becomes "ID = '5'" and a new
                    ' line, then a tab and "AND CODE = 'O''Neil'".
                    Where = Where & j & " = '" & Replace(r.ItemArray(x), "'", "''") & "'" & vbCrLf
                End If
            Next
        Next

        ' Records the position of each null value, using the position as the key. For example,
        ' nulls at positions 1 and 3 are stored under the keys "1" and "3".
        For Each Value As Object In r.ItemArray
            If IsDBNull(Value) Then
                dcFields.Add(CStr(y), CStr(y))
            End If
            y += 1
        Next
        y = 0
        For Each dc As DataColumn In DS.Tables(0).Columns
            Dim res As Object
            Dim found As Boolean
            Try
                ' Collection.Item throws when the key is missing, so the Catch is how a non-null
                ' column is detected.
                res = dcFields.Item(CStr(y))
                found = True
            Catch ex As Exception
                found = False
            End Try
            ' Records where the identity column is and keeps it out of the INSERT columns.
            ' IdentityExists stays -1 when pIdentityColumn matches no column.
            If dc.ColumnName = pIdentityColumn Then
                IdentityExists = y
            ElseIf Not found Then
                If Cols <> "" Then
                    Cols = Cols & ", "
                End If
                Cols = Cols & dc.ColumnName
            End If
            y += 1
        Next

        y = 0
        ' Values follows the same skip rule as Cols, so each value lines up with its column. For
        ' columns ID (identity), NAME and NOTE holding 7, "A" and DBNull, Cols is "NAME" and
        ' Values is "'A'".
        For Each Value As Object In r.ItemArray
            If y <> IdentityExists And Not IsDBNull(Value) Then
                If Values <> "" Then
                    Values = Values & ", "
                End If
                Values = Values & "'" & Replace(Value, "'", "''") & "'"
            End If
            y += 1
        Next

        ' The SET list also leaves out the identity column and null values, so NULLs in r do not
        ' overwrite stored values. Key columns are included and get assigned their own values
        ' again.
        For x = 0 To DS.Tables(0).Columns.Count - 1
            If x <> IdentityExists And Not IsDBNull(r.ItemArray(x)) Then
                If Set_ <> "" Then
                    Set_ = Set_ & ", " & vbCrLf
                End If
                Set_ = Set_ & vbTab & Me.DS.Tables(0).Columns(x).ColumnName & " = '" & Replace(r.ItemArray(x), "'", "''") & "'"
            End If
        Next

        s = "IF NOT EXISTS (" + vbCrLf
        s = s + vbTab + "SELECT *" + vbCrLf
        s = s + vbTab + "FROM " & Me.TableName + vbCrLf
        s = s + vbTab + "WHERE " & Where & vbCrLf
        s = s + ")" + vbCrLf
        s = s + "BEGIN" + vbCrLf
        s = s + vbTab + "INSERT INTO " & Me.TableName & "(" & Cols & ")" & vbCrLf
        s = s + vbTab + "VALUES (" & Values & ")" & vbCrLf
        s = s + "END" + vbCrLf
        s = s + "ELSE" + vbCrLf
        s = s + "BEGIN" + vbCrLf
        s = s + vbTab + "UPDATE " & Me.TableName + vbCrLf
        s = s + vbTab + "SET " & Set_ & vbCrLf
        s = s + vbTab + "WHERE " & Where & vbCrLf
        s = s + "END" + vbCrLf

        Return s
    End Function

    ''' <summary>
    ''' Saves all pending changes in DS.Tables(0) through the builder's commands. It opens whichever
    ''' connection the current SelectCommand uses. The retry rules match Row_Get, including the two
    ''' deadlock retries.
    ''' </summary>
    Public Sub Update()
        Dim x As Integer
        On Error GoTo L1
Start:
        If DA.SelectCommand.Connection.State <> ConnectionState.Open Then DA.SelectCommand.Connection.Open()
        DA.Update(DS, DS.Tables(0).TableName)
        If DA.SelectCommand.Connection IsNot Nothing Then DA.SelectCommand.Connection.Close()

        Exit Sub
L1:     If InStr(UCase(Err.Description), "GENERAL NETWORK ERROR") > 0 Or InStr(UCase(Err.Description), "ERROR CONNECTING TO SQL") > 0 Then
            If Not gBatchMode Then
                NetworkError()
                Resume Start
            Else
                If x <= 3 Then
                    x = x + 1
                    Threading.Thread.Sleep(3000)
                    Resume Start
                Else
                    EventLog_Write("Update", Err.Description, EventLogEntryType.Error)
                End If
            End If
        ElseIf Err.Description.IndexOf("deadlock victim") > -1 And x <= 1 Then
            x = x + 1
            Threading.Thread.Sleep(500)
            Resume Start
        Else
            If Not gBatchMode Then
                cFrmBTErr.pProc = "clsDataSet:Update"
                cFrmBTErr.ErrorEvent("", 6, "", "", "", 0, "")
                Select Case cFrmBTErr.pRtn
                    Case "RETRY"
                        ReOpen()
                        Resume
                    Case Else
                        System.Windows.Forms.Application.ExitThread()
                End Select
            Else
                EventLog_Write("Update", Err.Description, EventLogEntryType.Error)
            End If
        End If
    End Sub

    Public Function Identity() As Long
        Dim x As Integer
        Dim r As String
        On Error GoTo L1
Start:
        If CMD.Connection.State <> ConnectionState.Open Then CMD.Connection.Open()
        CMD.CommandText = "select @@IDENTITY as 'Identity'"
        Dim dr As SqlDataReader
        dr = CMD.ExecuteReader
        If dr.Read Then
            If dr(0) Is DBNull.Value Then
                dr.Close()
                CMD.CommandText = "SELECT id FROM sysobjects WHERE name = @TableName"
                CMD.Parameters.Clear()
                CMD.Parameters.AddWithValue("@TableName", Me.TableName)
                r = CMD.ExecuteScalar()
                CMD.Parameters.Clear()
                ' r holds the object id returned by the previous query and is joined into the SQL
                ' as text.
                CMD.CommandText = "select name from syscolumns where id = " & r & " AND colstat = 1"
                r = CMD.ExecuteScalar
                ' TOP 1 with ORDER BY … DESC returns the largest value in the column.
                CMD.CommandText = "SELECT TOP 1 " & r & " FROM " & Me.TableName & " ORDER BY " & r & " DESC"
                r = CMD.ExecuteScalar()
                If IsNumeric(r) Then
                    Identity = r
                Else
                    Identity = -1
                End If
            Else
                Identity = dr(0)
            End If
        End If
        If CMD.Connection IsNot Nothing Then CMD.Connection.Close()
        dr.Close()
        Exit Function
' The reader is closed first, because a connection with an open reader cannot run another command
' when the step is retried.
L1:     If dr IsNot Nothing Then dr.Close()
        If InStr(UCase(Err.Description), "GENERAL NETWORK ERROR") > 0 Or InStr(UCase(Err.Description), "ERROR CONNECTING TO SQL") > 0 Then
            If Not gBatchMode Then
                NetworkError()
                Resume Start
            Else
                If x <= 3 Then
                    x = x + 1
                    Threading.Thread.Sleep(3000)
                    Resume Start
                Else
                    EventLog_Write("Identity", Err.Description, EventLogEntryType.Error)
                End If
            End If
        ElseIf Err.Description.IndexOf("ExecuteReader") > -1 And x <= 1 Then
            ReOpen()
            x = x + 1
            Threading.Thread.Sleep(500)
            Resume Start
        Else
            If Not gBatchMode Then
                cFrmBTErr.ErrorEvent("", 6, "", "", "", 0, "")
                Select Case cFrmBTErr.pRtn
                    Case "RETRY"
                        ReOpen()
                        Resume
                    Case Else
                        System.Windows.Forms.Application.ExitThread()
                End Select
            Else
                EventLog_Write("Identity", Err.Description, EventLogEntryType.Error)
            End If
        End If
    End Function


    ''' <summary>
    ''' Returns an open reader opened with CloseConnection, so closing the reader also closes CNN.
    ''' The caller must close it. The command is built after Start, so each retry creates a new one.
    ''' If the error is not recovered, the function returns Nothing.
    ''' </summary>
    Public Function ExecuteReader(pSQL As String) As SqlDataReader
        Dim x As Integer
        On Error GoTo L1
Start:
        Dim hCMD As New SqlCommand(pSQL, CNN)
        If hCMD.Connection.State <> ConnectionState.Open Then hCMD.Connection.Open()
        ExecuteReader = hCMD.ExecuteReader(CommandBehavior.CloseConnection)
        Exit Function
L1:     If InStr(UCase(Err.Description), "GENERAL NETWORK ERROR") > 0 Or InStr(UCase(Err.Description), "ERROR CONNECTING TO SQL") > 0 Then
            If Not gBatchMode Then
                NetworkError()
                Resume Start
            Else
                If x <= 3 Then
                    x = x + 1
                    Threading.Thread.Sleep(3000)
                    Resume Start
                Else
                    EventLog_Write("ExecuteReader", Err.Description & " SQL=" & pSQL, EventLogEntryType.Error)
                End If
            End If
        Else
            If Not gBatchMode Then
                cFrmBTErr.ErrorEvent("", 6, "", "", "", 0, "")
                Select Case cFrmBTErr.pRtn
                    Case "RETRY"
                        ReOpen()
                        Resume
                    Case Else
                        System.Windows.Forms.Application.ExitThread()
                End Select
            Else
                EventLog_Write("ExecuteReader", Err.Description & " SQL=" & pSQL, EventLogEntryType.Error)
            End If
        End If
    End Function

    ''' <summary>
    ''' Runs pSQL through the shared CMD without sending back any result. Its retry rules match
    ''' Fill. CMD.Parameters is left as it is.
    ''' </summary>
    Public Function ExecuteNonQuery(pSQL As String)
        Dim x As Integer
        While True
            Try
                If CMD.Connection.State <> ConnectionState.Open Then CMD.Connection.Open()
                CMD.CommandText = pSQL
                CMD.ExecuteNonQuery()
            Catch ex As Exception
                If InStr(UCase(Err.Description), "GENERAL NETWORK ERROR") > 0 Or InStr(UCase(Err.Description), "ERROR CONNECTING TO SQL") > 0 Then
                    If Not gBatchMode Then
                        NetworkError()
                        Continue While
                    Else
                        If x <= 3 Then
                            x = x + 1
                            Threading.Thread.Sleep(3000)
                            Continue While
                        Else
                            EventLog_Write("ExecuteNonQuery", Err.Description & "SQL=" & pSQL, EventLogEntryType.Error)
                        End If
                    End If
                ElseIf Not gBatchMode Then
                    cFrmBTErr.ErrorEvent("", 6, "", "", "", 0, "SQL=" & pSQL)
                Else
                    EventLog_Write("ExecuteNonQuery", Err.Description & "SQL=" & pSQL, EventLogEntryType.Error)
                End If
            Finally
                If CMD.Connection IsNot Nothing Then CMD.Connection.Close()
            End Try
            Exit While
        End While
    End Function

    ''' <summary>
    ''' Makes a single attempt with no dialog, retry or logging. It returns "OK", or "ERROR: "
    ''' followed by the full exception text, so the caller can handle the failure.
    ''' </summary>
    Public Function ExecuteNonQueryCEH(pSQL As String) As String
        Dim e As System.Exception
        Try
            If CMD.Connection.State <> ConnectionState.Open Then CMD.Connection.Open()
            CMD.CommandText = pSQL
            CMD.ExecuteNonQuery()
            ExecuteNonQueryCEH = "OK"
        Catch e
            ExecuteNonQueryCEH = "ERROR: " + e.ToString
        Finally
            If CMD.Connection IsNot Nothing Then CMD.Connection.Close()
        End Try
    End Function

    ''' <summary>
    ''' Returns True when the query yields at least one row. It also replaces DA.SelectCommand. On
    ''' Error is set after Start, so each Resume Start sets the handler again. If the error is not
    ''' recovered, the untyped result is Nothing.
    ''' </summary>
    Public Function Row_Exists(psql As String)
        Dim x As Integer
        Dim fds As New DataSet
        Dim fCMD As New SqlCommand(psql, CNN)
Start:
        On Error GoTo L1
        If fCMD.Connection.State <> ConnectionState.Open Then fCMD.Connection.Open()
        DA.SelectCommand = fCMD
        DA.Fill(fds)
        If fCMD.Connection IsNot Nothing Then fCMD.Connection.Close()
        If fds.Tables(0).Rows.Count > 0 Then
            Row_Exists = True
        Else
            Row_Exists = False
        End If
        Exit Function
L1:     If InStr(UCase(Err.Description), "GENERAL NETWORK ERROR") > 0 Or InStr(UCase(Err.Description), "ERROR CONNECTING TO SQL") > 0 Then
            If Not gBatchMode Then
                NetworkError()
                Resume Start
            Else
                If x <= 3 Then
                    x = x + 1
                    Threading.Thread.Sleep(3000)
                    Resume Start
                Else
                    EventLog_Write("Row_Exists", Err.Description & "SQL=" & psql, EventLogEntryType.Error)
                End If
            End If
        Else
            If Not gBatchMode Then
                cFrmBTErr.pProc = "clsDataSet:Row_Exists"
                cFrmBTErr.ErrorEvent("", 6, "", "", "", 0, "")
                Select Case cFrmBTErr.pRtn
                    Case "RETRY"
                        ReOpen()
                        Resume
                    Case Else
                        System.Windows.Forms.Application.ExitThread()
                End Select
            Else
                EventLog_Write("Row_Exists", Err.Description & "SQL=" & psql, EventLogEntryType.Error)
            End If
        End If
    End Function

    ''' <summary>
    ''' Writes "pSub: pEntry" to the Application log under the source "clsCN", adding " Stage=…"
    ''' when pStage is given. The source is created the first time it is needed. Any failure, such
    ''' as lacking the right to create the source, is swallowed, so logging never raises an error
    ''' inside the callers' handlers.
    ''' </summary>
    Private Sub EventLog_Write(pSub As String, pEntry As String, pType As EventLogEntryType, Optional pStage As String = "")
        Dim tmpEntry As String
        Dim e As System.Exception

        Try
            If Not EventLog.SourceExists("clsCN") Then
                EventLog.CreateEventSource("clsCN", "Application")
            End If
            If tmpLog Is Nothing Then
                tmpLog = New EventLog
            End If
            tmpLog.Source = "clsCN"
            tmpEntry = pSub & ": " & pEntry
            If pStage <> "" Then
                tmpEntry = tmpEntry & " Stage=" & pStage
            End If
            tmpLog.WriteEntry(tmpEntry, pType)
        Catch e
        End Try
    End Sub
End Class
