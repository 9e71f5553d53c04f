''' <summary>
''' Holds the one SqlConnection used for queries (Open returns a filled DataSet), commands (Execute)
''' and single values (ExecuteScalar), reopening it before each call if it is not open. A failure
''' caused by a lost connection goes to Connection_Check, which blocks behind the clsRetry banner
''' until the connection is back and then reruns the statement. Other errors are reported to
''' cErrCtl, and its gRTN answer decides whether to retry, skip or end the message loop.
''' </summary>
Public Class clsCN
    Public WithEvents gCNN As SqlClient.SqlConnection
    Public cRetry As clsRetry
    Public gDBErr As Boolean
    Public gCNNStr As String


    ''' <summary>
    ''' When any state change leaves the connection Closed, the banner is shown at once, unless
    ''' cErrCtl.gMode is IGNORE. This handler does not wait for reconnection.
    ''' </summary>
    Private Sub Connection_Check(ByVal sender As Object, ByVal e As System.Data.StateChangeEventArgs) Handles gCNN.StateChange
        If cErrCtl.gMode <> "IGNORE" Then
            If gCNN.State = ConnectionState.Closed Then
                cRetry.Show()
            End If
        End If

    End Sub
    Public Sub New(ByVal pConnectionString As String)
        Dim nPos As Integer
        Dim nMaskedCNN As String

        gCNN = New SqlClient.SqlConnection()
        On Error GoTo Err_New

        ' For the error log, keeps the text through Password= and masks the rest. For example,
        ' "Server=x;Password=abc" gives nPos 10, Mid keeps 18 characters, and the log shows
        ' "Server=x;Password=*****".
        nPos = InStr(pConnectionString, "Password=")
        If nPos > 0 Then
            nMaskedCNN = Mid(pConnectionString, 1, nPos + 8) & "*****"
        Else
            nMaskedCNN = pConnectionString

        End If
        gCNN.ConnectionString = pConnectionString
        gCNNStr = pConnectionString

        cRetry = New clsRetry(gCNN, cFrmMain2)

        gCNN.Open()

        Exit Sub
Err_New:
        cErrCtl.ErrorEvent("clsCN\New\Error CNN-" & nMaskedCNN & " Err-" & Err.Number & vbCrLf & Err.Description)
        ' RETRY reruns the failing statement, IGNORE continues after it, and anything else ends
        ' the thread's message loop.
        Select Case cErrCtl.gRTN
            Case "RETRY"
                Resume
            Case "IGNORE"
                Resume Next
            Case Else
                Application.ExitThread()
        End Select
    End Sub

    Public Function Open(ByVal pSQL As String, Optional ByVal pTimeOut As Integer = 60) As DataSet
        Dim nDA As New SqlClient.SqlDataAdapter(pSQL, gCNN)
        Dim nDS As New DataSet

        On Error GoTo Err_New

        If gCNN.State <> ConnectionState.Open Then
            gCNN.Open()
        End If

        nDA.SelectCommand.CommandTimeout = pTimeOut
        nDA.Fill(nDS)
        Return nDS

Err_New:
        ' After a reconnection, Resume reruns the failed statement without logging anything.
        If Connection_Check() Then Resume
        cErrCtl.ErrorEvent("clsCN\Open\Error " & Err.Number & vbCrLf & Err.Description & vbCrLf & pSQL)
        Select Case cErrCtl.gRTN
            Case "RETRY"
                Resume
            Case "IGNORE"
                Resume Next
            Case Else
                Application.ExitThread()
        End Select
        Return Nothing

    End Function

    ''' <summary>
    ''' Returns True only when the connection was Closed, or the error text said it was broken, and
    ''' clsRetry has since set flgOK. Otherwise it returns False, so the caller logs the error. Each
    ''' pass sleeps a second and pumps messages so the banner's timer and button keep running.
    ''' </summary>
    Private Function Connection_Check() As Boolean
        Dim nBroken As Boolean

        If InStr(Err.Description, "The connection is broken") > 0 Then nBroken = True
        If gCNN.State = ConnectionState.Closed Or nBroken = True Then
            cRetry.Show()

            Do Until cRetry.flgOK = True
                System.Threading.Thread.Sleep(1000)
                Application.DoEvents()
            Loop
            Return True
        End If

    End Function

    Public Sub Execute(ByVal pSQL As String)
        Dim nCmd As New SqlClient.SqlCommand(pSQL, gCNN)

        On Error GoTo Err_New

        If gCNN.State <> ConnectionState.Open Then
            gCNN.Open()
        End If

        nCmd.ExecuteNonQuery()

        Exit Sub
Err_New:
        If Connection_Check() Then Resume
        cErrCtl.ErrorEvent("clsCN\Execute\Error " & Err.Number & vbCrLf & Err.Description & vbCrLf & "SQL-" & pSQL)
        Select Case cErrCtl.gRTN
            Case "RETRY"
                Resume
            Case "IGNORE"
                Resume Next
            Case Else
                Application.ExitThread()
        End Select

    End Sub

    Public Function ExecuteScalar(ByVal pSQL As String) As Object
        Dim nCmd As New SqlClient.SqlCommand(pSQL, gCNN)
        On Error GoTo Err_New

        Dim vStr As Object

        If gCNN.State <> ConnectionState.Open Then
            gCNN.Open()
        End If

        vStr = nCmd.ExecuteScalar()

        If nCmd Is Nothing = False Then
            nCmd.Dispose()
        End If

        Return vStr

Err_New:
        If Connection_Check() Then Resume
        cErrCtl.ErrorEvent("clsCN\Execute\Error " & Err.Number & vbCrLf & Err.Description & vbCrLf & "SQL-" & pSQL)
        Select Case cErrCtl.gRTN
            Case "RETRY"
                Resume
            Case "IGNORE"
                Resume Next
            Case Else
                Application.ExitThread()
        End Select
        Return Nothing
    End Function

End Class
