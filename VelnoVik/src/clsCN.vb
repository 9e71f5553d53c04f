' Turns a SQL Server connection string into one that suits this machine's network and reads the
' database it names, without keeping a connection open. The constructor swaps the server addresses
' in the string between their public and private-subnet forms, depending on whether a local
' address is on that subnet, and it records the constructing thread. NetworkError suspends that
' thread while NetworkError_Show runs a dialog on a second thread and then resumes or aborts it.
' Failures go to the shared error form, which can retry or stop the thread.
Imports System.Data.SqlClient
Imports System.Net
Imports System.Threading
Imports System.Diagnostics

Public Class clsCN
    ''' <summary>
    ''' Thread that built this object; NetworkError suspends this one, whichever thread calls
    ''' NetworkError.
    ''' </summary>
    Private currentThread As Thread
    Private threadNetworkError As Thread
    Private pausedThreads As Collection
    Public gCNNStr As String
    Public Database As String
    Public gCommandTimeout As Long = 30
    Public gBatchMode As Boolean
    Private tmpLog As EventLog

    Sub New(ByVal pConnectionString As String, Optional ByVal pBatchMode As Boolean = False)
        If cFrmBTErr Is Nothing Then cFrmBTErr = New frmBTErr
        If Not pBatchMode Then On Error GoTo L1
        gBatchMode = pBatchMode

        currentThread = Thread.CurrentThread
        If fNetworkError Is Nothing Then fNetworkError = New frmNetworkError(pConnectionString)

        ' Overrides the handler above in both modes: a failure during address detection skips to
        ' L0, and the string is kept as rewritten so far.
        On Error GoTo L0

        Dim objIP As IPHostEntry
        Dim strIPAddress As IPAddress
        Dim cCNN As SqlConnection
        Dim j As Integer
        Dim knownIP As Boolean
        ' If a local address is on the private subnet, the two public server addresses become
        ' their private forms, and knownIP skips the reverse check.
        If InStr(pConnectionString, "203.0.113.1", CompareMethod.Binary) > 0 Then
            objIP = Dns.Resolve(Dns.GetHostName())
            For j = 0 To UBound(objIP.AddressList)
                strIPAddress = objIP.AddressList(j)
                If Mid$(strIPAddress.ToString(), 1, 10) = "192.168.70" Then
                    pConnectionString = Replace(pConnectionString, "203.0.113.105", "192.168.70.5")
                    pConnectionString = Replace(pConnectionString, "203.0.113.106", "192.168.70.6")
                    knownIP = True
                End If
            Next
        End If
        ' Reverse case: if the string uses private addresses but no local address is on that
        ' subnet, they switch back to the public forms.
        If Not knownIP And InStr(pConnectionString, "192.168.70", CompareMethod.Binary) > 0 Then
            objIP = Dns.Resolve(Dns.GetHostName())
            For j = 0 To UBound(objIP.AddressList)
                strIPAddress = objIP.AddressList(j)
                If Mid$(strIPAddress.ToString(), 1, 10) = "192.168.70" Then
                    knownIP = True
                    Exit For
                End If
            Next
            If Not knownIP Then
                pConnectionString = Replace(pConnectionString, "192.168.70.5", "203.0.113.105")
                pConnectionString = Replace(pConnectionString, "192.168.70.6", "203.0.113.106")
            End If
        End If
L0:
        On Error GoTo L1
        gCNNStr = pConnectionString
        ' The connection is never opened here; Database comes from the catalog named in the
        ' string, and a malformed string fails here and reaches L1.
        cCNN = New System.Data.SqlClient.SqlConnection(pConnectionString)
        Database = cCNN.Database
        cCNN.Dispose()
        Exit Sub

L1:
        cFrmBTErr.pProc = "clsCN:New"
        cFrmBTErr.ErrorEvent("", 6, "Error connecting to SQL database pConnectionString (" & pConnectionString & ")", "", _
            "Check connection to the SQL sever using ping.  Verify the SQL server is up and running.", 0, "")
        ' RETRY repeats the failing statement; any other answer ends this thread's message loop.
        Select Case cFrmBTErr.pRtn
            Case "RETRY" : Resume
        End Select
        Application.ExitThread()
    End Sub

    Private Sub NetworkError()
        threadNetworkError = New Thread(AddressOf NetworkError_Show)
        threadNetworkError.Start()
        currentThread.Suspend()
    End Sub
    Private Sub NetworkError_Show()
        fNetworkError.ShowDialog()
        Select Case fNetworkError.Action
            Case frmNetworkError.Actions.Retry
                currentThread.Resume()
                threadNetworkError = Nothing
            ' Resume comes before Abort so the abort is raised in a running thread, not a
            ' suspended one.
            Case frmNetworkError.Actions.Quit
                currentThread.Resume()
                currentThread.Abort()
        End Select
    End Sub

    ''' <summary>
    ''' Doubles apostrophes inside string literals of the trimmed SQL. A later quote closes the
    ''' literal when the nearest non-space text before it ends with a cRE token, or the text after
    ''' its spaces starts with one (case-insensitive), or a carriage return follows; any other quote
    ''' is doubled. Example: name = 'O'Brien' AND x=1 doubles the quote after O and closes at the
    ''' one before AND.
    ''' </summary>
    Private Function FixQuote(ByVal pSQL As String) As String
        Dim bFixIt As Boolean
        Dim bInQuotedString As Boolean
        Dim cRE As String()
        Dim i As Integer
        Dim j As Integer
        Dim strToken As String
        Dim strLen As String
        Dim intPos As Integer
        Dim intStart As Integer
        Dim strSQL As String

        strSQL = Trim(pSQL)
        intPos = InStr(strSQL, "'")
        cRE = Split("(|)|AS|AND|OR|GROUP|WHERE|HAVING|=|<|>|,|'", "|")
        Do While intPos > 0
            If bInQuotedString Then
                bFixIt = True
                i = intPos - 1
                Do While Mid(strSQL, i, 1) = " "
                    i = i - 1
                Loop
                j = intPos + 1
                Do While Mid(strSQL, j, 1) = " "
                    j = j + 1
                Loop
                For Each strToken In cRE
                    strLen = Len(strToken)
                    intStart = i - (strLen - 1)
                    If intStart > 1 Then
                        If UCase(Mid(strSQL, intStart, strLen)) = strToken Then bFixIt = False
                    End If
                Next strToken
                For Each strToken In cRE
                    strLen = Len(strToken)
                    If UCase(Mid(strSQL, j, strLen)) = strToken Then bFixIt = False
                Next strToken
                If Mid(strSQL, j, 1) = vbCr Then bFixIt = False
                If bFixIt = True Then
                    strSQL = Left(strSQL, intPos) & "'" & Mid(strSQL, intPos + 1)
                    ' Lands on the character after the new pair, and the next search begins one
                    ' further on.
                    intPos = intPos + 2
                Else
                    bInQuotedString = False
                End If
            Else
                bInQuotedString = True
            End If
            intPos = InStr(intPos + 1, strSQL, "'")
            ' A quote in the last position ends the scan unexamined, so it stays single.
            If intPos = Len(strSQL) Then Exit Do
        Loop
        FixQuote = strSQL
    End Function
    ''' <summary>
    ''' Opens only a Closed connection; any exception gives False, and any other state gives True.
    ''' </summary>
    Private Function ReOpen(ByRef pCNN As SqlConnection) As Boolean
        Try
            If pCNN.State = ConnectionState.Closed Then pCNN.Open()
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Writes "pSub: pEntry", with Stage= appended when given, to the Application log under the
    ''' clsCN source, creating the source if it is absent; every failure is swallowed.
    ''' </summary>
    Private Sub EventLog_Write(ByVal pSub As String, ByVal pEntry As String, ByVal pType As EventLogEntryType, Optional ByVal pStage As String = "")
        Dim tmpEntry As String

        Try
            If EventLog.SourceExists("clsCN") = False Then EventLog.CreateEventSource("clsCN", "Application")

            If tmpLog Is Nothing Then tmpLog = New EventLog
            tmpLog.Source = "clsCN"

            tmpEntry = pSub & ": " & pEntry
            If pStage <> "" Then tmpEntry &= " Stage=" & pStage

            tmpLog.WriteEntry(tmpEntry, pType)
        Catch ex As Exception

        End Try
    End Sub
End Class
