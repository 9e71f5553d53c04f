''' <summary>
''' Wraps a SqlDataAdapter over one table named at construction and keeps its rows in table 0 of DS
''' so they can be read, edited and written back. The constructor loads only the schema, and the
''' SqlCommandBuilder derives the commands that DA.Update sends from Row_Add and Update.
''' Row_GetOrCreate and Row_AddOrUpdate work as a pair: the flag from the first tells the second
''' whether to insert the row or save edits. Fill, Row_Get and Row_GetOrCreate clear DS before
''' loading, so only the latest query's rows are kept.
''' </summary>
Public Class clsDS
    Dim CNN As clsCN
    Public DA As SqlClient.SqlDataAdapter
    Dim CB As SqlClient.SqlCommandBuilder
    Public DS As New DataSet
    Public CMD As New SqlClient.SqlCommand
    Dim gFlgAdd As Boolean
    Public Sub New( _
                    ByRef pFile As String, _
                    pCNN As clsCN)


        On Error GoTo Err_New

        CNN = pCNN

        ' top 0 returns no rows but still gives DS a table with the table's columns. The command
        ' builder builds its commands from this select.
        DA = New SqlClient.SqlDataAdapter("select top 0 * from " & pFile, CNN.gCNN)
        CB = New SqlClient.SqlCommandBuilder(DA)

        DA.Fill(DS)
        CMD.Connection = CNN.gCNN

        Exit Sub
Err_New:

        ' A closed connection waits behind the retry banner, and then Resume repeats the failing
        ' line. Other errors go to cErrCtl, as in clsCN.
        If CNN.gCNN.State = ConnectionState.Closed Then
            CNN.cRetry.Show()
            Do Until CNN.cRetry.flgOK = True
                System.Threading.Thread.Sleep(1000)
                Application.DoEvents()
            Loop
            Resume
        End If
        cErrCtl.ErrorEvent("clsDS\New\Error " & Err.Number & vbCrLf & Err.Description)
        Select Case cErrCtl.gRTN
            Case "RETRY"
                Resume
            Case "IGNORE"
                Resume Next
            Case Else
                Application.ExitThread()
        End Select

    End Sub

    Public Function Row_New() As DataRow
        Return DS.Tables(0).NewRow()
    End Function

    ''' <summary>
    ''' Adds the row to table 0 and writes it at once. On a SqlException the message is shown and
    ''' the row stays in the table as added.
    ''' </summary>
    Public Sub Row_Add(ByRef r As DataRow)
        Try
            DS.Tables(0).Rows.Add(r)
            DA.Update(DS, DS.Tables(0).TableName)
        Catch EX As SqlClient.SqlException
            MsgBox(Err.Description)
        End Try
    End Sub

    Public Sub Fill(pSql As String)
        Dim nCMD As New SqlClient.SqlCommand(pSql, CNN.gCNN)
        DS.Clear()
        DA.SelectCommand = nCMD

        DA.Fill(DS)
    End Sub

    ''' <summary>
    ''' Loads into a new DataSet so DS keeps its rows, though the adapter's select command is still
    ''' replaced.
    ''' </summary>
    Public Function DS_Get(pSql As String) As DataSet
        Dim nDS As New DataSet

        Dim nCMD As New SqlClient.SqlCommand(pSql, CNN.gCNN)
        DA.SelectCommand = nCMD
        DA.Fill(nDS)
        Return nDS

    End Function


    Public Function Row_Count() As Long
        Return DS.Tables(0).Rows.Count
    End Function

    ''' <summary>
    ''' Returns the first row of the result, or Nothing when none match. On error, OK retries the
    ''' failed line and Cancel ends the message loop.
    ''' </summary>
    Public Function Row_Get(pSql As String) As DataRow
        Dim nRow As DataRow = Nothing
        Dim nCMD As New SqlClient.SqlCommand(pSql, CNN.gCNN)

        On Error GoTo Err_New

        DS.Clear()
        DA.SelectCommand = nCMD

        DA.Fill(DS)

        If DS.Tables(0).Rows.Count > 0 Then
            nRow = DS.Tables(0).Rows(0)
        End If
        Return nRow

Err_New:
        If MsgBox("clsCN\Row_Get\Error " & Err.Number & vbCrLf & Err.Description, MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
            Resume
        End If
        Application.ExitThread()
    End Function

    ''' <summary>
    ''' With no match, the new row is not yet in the table and pFlgAdd is True, so Row_AddOrUpdate
    ''' adds it. With a match, edits to it are saved through Update.
    ''' </summary>
    Public Function Row_GetOrCreate(pSql As String, ByRef pFlgAdd As Boolean) As DataRow
        Dim nCMD As New SqlClient.SqlCommand(pSql, CNN.gCNN)
        On Error GoTo Err_New

        DS.Clear()
        DA.SelectCommand = nCMD

        DA.Fill(DS)
        Dim nRow As DataRow
        If DS.Tables(0).Rows.Count > 0 Then
            nRow = DS.Tables(0).Rows(0)
            pFlgAdd = False
        Else
            nRow = DS.Tables(0).NewRow()
            pFlgAdd = True
        End If
        Return nRow

Err_New:
        If MsgBox("clsCN\GetOrCreate\Error " & Err.Number & vbCrLf & Err.Description, MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
            Resume
        End If
        Application.ExitThread()
    End Function


    Sub Row_AddOrUpdate(r As DataRow, pFlgAdd As Boolean)

        If pFlgAdd Then
            Row_Add(r)
        Else
            Update()
        End If
    End Sub
    Public Sub Update()

        On Error GoTo Err_New
        DA.Update(DS, DS.Tables(0).TableName)

        Exit Sub
Err_New:
        If MsgBox("clsDataSet\UPdate\Error " & Err.Number & vbCrLf & Err.Description, MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
            Resume
        End If
        Application.ExitThread()

    End Sub

    Public Function Identity() As Long
        Dim vReader As SqlClient.SqlDataReader

        CMD.CommandText = "Select @@IDENTITY As 'Identity'"
        vReader = CMD.ExecuteReader

        If vReader.Read Then
            If vReader.Item(0) IsNot DBNull.Value Then
                Identity = CType(vReader.Item(0), Long)
            End If
        End If
        vReader.Close()

    End Function

    ''' <summary>
    ''' The caller must close the returned reader; until then it occupies the connection.
    ''' </summary>
    Public Function ExecuteReader(pSQL As String) As SqlClient.SqlDataReader
        Dim nCmd As New SqlClient.SqlCommand(pSQL, CNN.gCNN)
        Return nCmd.ExecuteReader()
    End Function

    Public Sub ExecuteNonQuery(ByVal pSQL As String)
        CMD.CommandText = pSQL
        CMD.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Fills a throwaway DataSet, so DS is unchanged. Returns True when the query gives at least
    ''' one row.
    ''' </summary>
    Public Function Row_Exists(psql As String) As Boolean

        Dim nDS As New DataSet
        Dim nCMD As New SqlClient.SqlCommand(psql, CNN.gCNN)

        On Error GoTo Err_New

        DA.SelectCommand = nCMD
        DA.Fill(nDS)

        If nDS.Tables(0).Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If

Err_New:
        If MsgBox("clsCN\clsDataSet\Row_Exits " & Err.Number & vbCrLf & Err.Description, MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
            Resume
        End If
        Application.ExitThread()

    End Function


End Class
