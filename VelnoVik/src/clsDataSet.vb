' Wraps one database table in a SqlDataAdapter, a SqlCommandBuilder, a DataSet and a shared
' SqlCommand, so callers can fetch a row, edit it and write it back. The constructor builds the
' adapter from a "select top 0 *" on the table name, then either reuses or registers the adapter,
' DataSet and command in cLORLEVONav.aDataset under the upper-cased name. The fetch methods
' replace DA.SelectCommand before each fill, and Update and Row_Add push the pending changes in
' DS.Tables(0). Row_Get, Row_GetOrCreate and Update retry twice on deadlock messages. Failures
' then go to cFrmBTErr, which reopens the connection when it returns "RETRY" and otherwise ends
' the application thread.
Imports System.Data.SqlClient
Imports System.Windows.Forms

Partial Public Class clsDataSet

    Private CNN As SqlConnection
    Public DA As SqlDataAdapter
    ''' <summary>
    ''' CB is only created when the constructor builds a new adapter. An instance served from the
    ''' cache leaves it Nothing, so Dispose skips it.
    ''' </summary>
    Private CB As SqlCommandBuilder
    Public DS As New DataSet
    Public CMD As New SqlCommand
    Private gFlgAdd As Boolean
    ''' <summary>
    ''' This is in seconds, and only Fill applies it; the other queries keep the command's default
    ''' timeout.
    ''' </summary>
    Public gCommandTimeout As Integer = 30
    Public TableName As String

    ''' <summary>
    ''' pFile may carry options after "|". For example, "Claims|NOCACHE" splits into
    ''' ("Claims","NOCACHE"), which turns the cache off, and pFile becomes "Claims". Because pFile
    ''' is ByRef, the caller also sees the shortened name.
    ''' </summary>
    Public Sub New(ByRef pFile As String, ByVal pCNN As SqlConnection, Optional ByVal pTable As DataTable = Nothing)

        Dim i As Integer
        Dim vFound As Boolean
        Dim vUseCache As Boolean = True

        Dim vParm As String()

        vParm = Split(pFile, "|")

        If UBound(vParm) > 0 Then
            For i = LBound(vParm) To UBound(vParm)
                If UCase(Trim(vParm(i))) = "NOCACHE" Then
                    vUseCache = False
                    Exit For
                End If
            Next
            pFile = Mid(pFile, 1, InStr(pFile, "|") - 1)
        End If

        CNN = pCNN

        'First Check to see if the DataSet has already been opened
        If vUseCache Then
            ' A cache hit shares the same DA, DS and CMD objects with every other instance opened
            ' on that name, so changes made through one are visible to the others.
            If cLORLEVONav IsNot Nothing Then
                If cLORLEVONav.aDataset IsNot Nothing Then

                    For i = 0 To UBound(cLORLEVONav.aDataset)
                        If cLORLEVONav.aDataset(i).Name = UCase(pFile) Then
                            DA = cLORLEVONav.aDataset(i).DA
                            DS = cLORLEVONav.aDataset(i).DS
                            CMD = cLORLEVONav.aDataset(i).CMD
                            vFound = True
                            Exit For
                        End If
                    Next i

                End If
            End If
        End If

        If vFound = False Then

            ' "top 0" returns only the column layout, with no rows. The command builder then
            ' derives the insert, update and delete commands from this select.
            DA = New SqlDataAdapter("select top 0 * from " & pFile, pCNN)
            CB = New SqlCommandBuilder(DA)

            If pTable Is Nothing Then
                DA.Fill(DS)
            Else
                ' With pTable given, only its structure is cloned into DS; no rows are copied and
                ' no query is run.
                DS.Tables.Add(pTable.Clone)
            End If

            CMD.Connection = CNN


            If vUseCache Then
                If cLORLEVONav IsNot Nothing Then
                    ' The first registration creates a one-element array, and later ones grow it
                    ' by one.
                    If cLORLEVONav.aDataset Is Nothing Then
                        i = 0
                        cLORLEVONav.aDataset = New Object(0) {}
                    Else
                        i = UBound(cLORLEVONav.aDataset) + 1
                        ReDim Preserve cLORLEVONav.aDataset(i)
                    End If
                    cLORLEVONav.aDataset(i).Name = UCase(pFile)
                    cLORLEVONav.aDataset(i).DA = DA
                    cLORLEVONav.aDataset(i).DS = DS
                    cLORLEVONav.aDataset(i).CMD = CMD
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' DA, DS and CMD may be the objects held in cLORLEVONav.aDataset, and this call disposes them
    ''' without removing that cache entry.
    ''' </summary>
    Public Sub Dispose()
        If DA IsNot Nothing Then
            DA.Dispose()
        End If
        If CB IsNot Nothing Then
            CB.Dispose()
        End If
        If DS IsNot Nothing Then
            DS.Dispose()
        End If
        If CMD IsNot Nothing Then
            CMD.Dispose()
        End If

        GC.Collect()

    End Sub

    ''' <summary>
    ''' Create a new records based on the layout of the table 
    ''' </summary>
    Public Function Row_New() As DataRow
        Return DS.Tables(0).NewRow()
    End Function

    ''' <summary>
    ''' The values of r are copied into a fresh row of table 0, so r is replaced for the caller. The
    ''' log lines read Acct, Claim and ProcSeq, so the table must have those columns.
    ''' </summary>
    Public Function Row_AddWithLog(ByRef r As DataRow)
        Try

            'This code deadlocked on the update of the .net voice money
            'Not sure why: move to client to avoid asp.net lockup.
            Dim rCopy(UBound(r.ItemArray)) As Object
            Dim rv As Object
            Dim i As Integer

            For Each rv In r.ItemArray
                rCopy(i) = r(i)
                i = i + 1
            Next

            ' Clearing the table drops any other pending rows, so the update sends only this
            ' insert. A new row is used because r may already belong to a table.
            DS.Tables(0).Rows.Clear()

            r = DS.Tables(0).NewRow

            i = 0
            For Each rv In rCopy
                r(i) = rCopy(i)
                i = i + 1
            Next

            cLORLEVONav.cJob.Log_MsgAdd("clsDataSet\Row_AddWithLog BEG Procedure-" & r.Item("Acct") & "-" & r.Item("Claim") & "-" & r.Item("ProcSeq") & " RowCount-" & DS.Tables(0).Rows.Count)
            Me.DS.Tables(0).Rows.Add(r)

            DA.Update(DS, DS.Tables(0).TableName)

            cLORLEVONav.cJob.Log_MsgAdd("clsDataSet\Row_AddWithLog END Procedure-" & r.Item("Acct") & "-" & r.Item("Claim") & "-" & r.Item("ProcSeq"))

        Catch ex As SqlException
            ' Only a SqlException is handled here; any other exception reaches the caller.
            cFrmBTErr.ErrorEvent("", 6)
        End Try
    End Function

    Public Sub Row_Add(ByRef r As DataRow)
        Try
            ' r must be detached and shaped like table 0, for example from Row_New. The update
            ' sends every pending change in table 0, not only r.
            DS.Tables(0).Rows.Add(r)
            DA.Update(DS, DS.Tables(0).TableName)
        Catch EX As SqlException
            MsgBox(Err.Description)
        End Try
    End Sub

    Public Sub Fill(ByVal pSql As String)

        Dim sQL As New SqlCommand(pSql, CNN)

        sQL.CommandTimeout = gCommandTimeout

        ' Clear removes the rows but keeps the tables, so the new result is filled into the
        ' existing table 0.
        DS.Clear()

        DA.SelectCommand = sQL

        DA.Fill(DS)

    End Sub

    ''' <summary>
    ''' The result goes into a new DataSet and DS is left untouched. DA.SelectCommand still points
    ''' at pSql afterwards.
    ''' </summary>
    Public Function DS_Get(ByVal pSql As String) As DataSet

        Dim aDataset As New DataSet
        Dim sQL As New SqlCommand(pSql, CNN)

        DA.SelectCommand = sQL

        DA.Fill(aDataset)

        DS_Get = aDataset

    End Function

    ''' <summary>
    ''' Checks to see if the DS dataset contains any records
    ''' </summary>
    ''' <returns>The rowcount</returns>
    Public Function Row_Count() As Long
        ' The count includes rows marked deleted that have not yet been sent by Update.
        Return DS.Tables(0).Rows.Count
    End Function

    Public Function Row_Get(ByVal pSql As String) As DataRow

        Dim r As DataRow
        Dim ds2 As DataSet
        Dim sQL As New SqlCommand(pSql, CNN)
        Dim vRetryCount As Integer

        On Error GoTo L1

L0:
        ' The test is case-insensitive but has no trim. "select * from X" loads into a cleared DS,
        ' so the returned row can be saved with Update. " select a from X" or a column list goes
        ' into a throwaway DataSet.
        If UCase(Mid(pSql, 1, 8)) = "SELECT *" Or
            UCase(Mid(pSql, 1, 14)) = "SELECT TOP 0 *" Then
            DS.Clear()
            DS.Tables.Clear()
            ds2 = DS
        Else
            ds2 = New DataSet
        End If

        DA.SelectCommand = sQL

        DA.Fill(ds2)

        ' When the query returns no rows, r stays Nothing and the function returns Nothing.
        If ds2.Tables(0).Rows.Count > 0 Then
            r = ds2.Tables(0).Rows(0)
        End If

        Row_Get = r

        Exit Function

L1:
        ' The first deadlock has vRetryCount 0 and retries, the second has 1 and retries, and the
        ' third has 2 and falls through. Each retry waits 500 ms.
        If Err.Description.IndexOf("deadlock victim") > -1 And vRetryCount <= 1 Then
            vRetryCount = vRetryCount + 1
            Threading.Thread.Sleep(500)
            Resume L0
        End If

        cFrmBTErr.pProc = "clsDataSet:Row_Get"
        cFrmBTErr.ErrorEvent("", 6, , , , , "Invalid SQL statement. SQL=" & pSql)

        Select Case cFrmBTErr.pRtn
            Case "RETRY"
                ReOpen()
                ' Resume reruns the statement that failed after the connection is reopened. Any
                ' other answer from cFrmBTErr ends the thread.
                Resume
        End Select

        Application.ExitThread()

    End Function

    Private Sub ReOpen()
        ' Errors from Open are ignored, and only a Closed state triggers a reopen.
        On Error Resume Next
        'This code will only handle the closed event, the connection context is not reallocated
        If CNN.State = ConnectionState.Closed Then CNN.Open()

    End Sub

    ''' <summary>
    ''' Gets a row, if the row doesn't exist, it creates it, Flag is used to do an insert
    ''' </summary>
    Public Function Row_GetOrCreate(ByVal pSql As String, ByRef pFlgAdd As Boolean) As DataRow

        Dim r As DataRow
        Dim sQL As New SqlCommand(pSql, CNN)
        Dim vRetryCount As Integer

        Dim ds2 As DataSet

        On Error GoTo L1

L0:
        ' Unlike Row_Get, only "SELECT *" targets DS. An existing row is returned attached to DS,
        ' ready for Update.
        If UCase(Mid(pSql, 1, 8)) = "SELECT *" Then
            DS.Clear()
            DS.Tables.Clear()
            ds2 = DS
        Else
            ds2 = New DataSet
        End If

        DA.SelectCommand = sQL

        DA.Fill(ds2)

        If ds2.Tables(0).Rows.Count > 0 Then
            r = ds2.Tables(0).Rows(0)
            pFlgAdd = False
        Else
            ' The new row is detached from its table, and pFlgAdd tells the caller that it still
            ' has to be inserted, for example through Row_AddOrUpdate.
            r = ds2.Tables(0).NewRow
            pFlgAdd = True
        End If

        Row_GetOrCreate = r

        Exit Function

L1:
        If Err.Description.IndexOf("deadlock victim") > -1 And vRetryCount <= 1 Then
            vRetryCount = vRetryCount + 1
            Threading.Thread.Sleep(500)
            Resume L0
        End If

        cFrmBTErr.pProc = "clsDataSet:Row_GetOrCreate"
        cFrmBTErr.ErrorEvent("", 6)

        Select Case cFrmBTErr.pRtn
            Case "RETRY"
                ReOpen()
                Resume
        End Select

        Application.ExitThread()

    End Function

    ''' <summary>
    ''' For the update path, r must already sit in DS table 0, as Row_GetOrCreate leaves it after a
    ''' "SELECT *" query; otherwise Update has nothing to send for it.
    ''' </summary>
    Public Sub Row_AddOrUpdate(ByVal r As DataRow, ByVal pFlgAdd As Boolean)
        If pFlgAdd Then
            Me.Row_Add(r)
        Else
            Call Me.Update()
        End If
    End Sub

    Public Sub Update()
        Dim vRetryCount As Integer

        On Error GoTo L1

L0:
        ' This sends every added, modified and deleted row in table 0 through the adapter's
        ' commands.
        DA.Update(DS, DS.Tables(0).TableName)

        Exit Sub

L1:
        If Err.Description.IndexOf("deadlock victim") > -1 And vRetryCount <= 1 Then
            vRetryCount = vRetryCount + 1
            Threading.Thread.Sleep(500)
            Resume L0
        End If

        cFrmBTErr.pProc = "clsDataSet:Update"
        cFrmBTErr.ErrorEvent("", 6)

        Select Case cFrmBTErr.pRtn
            Case "RETRY"
                ReOpen()
                Resume
        End Select

        Application.ExitThread()

    End Sub

    ''' <summary>
    ''' Return the last Identity Value
    ''' </summary>
    Public Function Identity() As Long
        Dim dr As SqlDataReader
        Dim vRetryCount As Integer

        On Error GoTo L1

L0:
        ' @@IDENTITY is read on CMD's connection, so it reflects the last insert made on that
        ' session. The result is -1 when it is NULL and 0 when no row is read.
        CMD.CommandText = "select @@IDENTITY as 'Identity'"
        dr = CMD.ExecuteReader()
        If dr.Read() Then
            If dr(0) Is DBNull.Value Then
                Identity = -1
            Else
                Identity = dr(0)
            End If
        End If
        dr.Close()

        Exit Function

L1:
        ' Errors whose message mentions ExecuteReader, such as a closed connection, get a reopen
        ' and up to two retries.
        If Err.Description.IndexOf("ExecuteReader") > -1 And vRetryCount <= 1 Then
            ReOpen()
            vRetryCount = vRetryCount + 1
            Threading.Thread.Sleep(500)
            Resume L0
        End If

        cFrmBTErr.ErrorEvent("", 6)

        Select Case cFrmBTErr.pRtn
            Case "RETRY"
                ReOpen()
                Resume
        End Select

        Application.ExitThread()

    End Function

    Public Function ExecuteReader(ByVal pSQL As String) As SqlDataReader

        On Error GoTo L0

        Dim vCmd As New SqlCommand(pSQL, CNN)

        ' The reader is returned open, and the caller must close it before running other commands
        ' on the same connection.
        ExecuteReader = vCmd.ExecuteReader

        Exit Function

L0:
        cFrmBTErr.ErrorEvent("", 6)

        Select Case cFrmBTErr.pRtn
            Case "RETRY"
                ReOpen()
                Resume
        End Select

        Application.ExitThread()

    End Function

    ''' <summary>
    ''' Executes the SQL statement on the shared command.
    ''' </summary>
    Public Function ExecuteNonQuery(ByVal pSQL As String)
        ' There is no error handling here, so exceptions reach the caller. CMD is the same command
        ' that Identity later reuses.
        CMD.CommandText = pSQL
        CMD.ExecuteNonQuery()
    End Function

    Public Function ExecuteNonQueryCEH(ByVal pSQL As String) As String
        Try
            CMD.CommandText = pSQL
            CMD.ExecuteNonQuery()
            ExecuteNonQueryCEH = "OK"
        Catch ex As Exception
            ' Failures come back as "ERROR: " plus the exception text instead of being raised.
            ExecuteNonQueryCEH = "ERROR: " & ex.ToString
        End Try
    End Function

    Public Function Row_Exists(ByVal psql As String)

        Dim vDS As New DataSet
        Dim sQL As New SqlCommand(psql, CNN)

        On Error GoTo L0

        DA.SelectCommand = sQL

        ' A separate DataSet is used so DS is not touched, but DA.SelectCommand is left pointing
        ' at psql. Any returned row gives True.
        DA.Fill(vDS)

        If vDS.Tables(0).Rows.Count > 0 Then
            Row_Exists = True
            Exit Function
        End If

        Row_Exists = False

        Exit Function

L0:
        cFrmBTErr.pProc = "clsDataSet:Row_Exists"
        cFrmBTErr.ErrorEvent("", 6)

        Select Case cFrmBTErr.pRtn
            Case "RETRY"
                ReOpen()
                Resume
        End Select

        Application.ExitThread()

    End Function

End Class
