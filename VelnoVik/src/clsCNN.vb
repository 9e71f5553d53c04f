' Keeps one SQL Server connection, opened in the constructor after the same public/private address
' swap, and runs every query through it. Open, OpenRetry, Open_CEH and OpenSchema fill a DataSet
' from a SqlDataAdapter on that connection, first doubling stray apostrophes unless pFixQuote is
' False; Execute runs statements that return no rows. Open and Execute retry a few known transient
' errors by themselves and otherwise hand over to the shared error form. A RETRY answer from that
' form repeats the failing statement, and the query methods first reopen a Closed connection.
' Open_CEH, and Execute in batch mode, let exceptions reach the caller instead.
Imports System.Data.SqlClient
Imports System.Net
Imports System.Threading

Public Class clsCNN
    ''' <summary>
    ''' Shared by every query method; it stays open after the constructor and is reopened only
    ''' through ReOpen when found Closed.
    ''' </summary>
    Public gCNN As SqlConnection = New SqlConnection
    Public gCNNStr As String
    Public gCommandTimeout As Long = 30
    Public gBatchMode As Boolean
    Private currentThread As Thread
    Private threadNetworkError As Thread

    Sub New(ByVal pConnectionString As String, Optional ByVal pBatchMode As Boolean = False)
        If cFrmBTErr Is Nothing Then cFrmBTErr = New frmBTErr
        If Not pBatchMode Then On Error GoTo L1
        gBatchMode = pBatchMode

        On Error GoTo L0

        Dim objIP As IPHostEntry
        Dim strIPAddress As IPAddress
        Dim j As Integer
        Dim knownIP As Boolean
        ' This tests a wider public prefix than clsCN does, but only the same two server addresses
        ' are rewritten to private forms when a local address is on the private subnet.
        If InStr(pConnectionString, "203.0.113", CompareMethod.Binary) > 0 Then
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
        ' From here on, connection failures go to the error dialog instead of being passed over;
        ' in batch mode they reach the caller. GoTo -1 ends an address-detection error first.
        On Error GoTo -1
        If pBatchMode Then On Error GoTo 0 Else On Error GoTo L1
        gCNNStr = pConnectionString
        gCNN.ConnectionString = pConnectionString
        ' The connection is opened here and left open for all later calls.
        gCNN.Open()
        Exit Sub
L1:
        cFrmBTErr.pProc = "clsCNN:New"
        cFrmBTErr.ErrorEvent("", 6, "Error connecting to SQL database pConnectionString = (" & _
            pConnectionString & ")", "", "Check connection to the SQL sever using ping." & _
            "  Verify the SQL server is up and running.", 0, "")
        Select Case cFrmBTErr.pRtn
            Case "RETRY" : Resume
        End Select
        Application.ExitThread()
    End Sub
    Private Sub NetworkError()

    End Sub
    Function OpenRetry(ByVal pSQL As String, Optional ByVal pTimeOut As Integer = 60, Optional ByVal pFixQuote As Boolean = True, _
        Optional ByVal pAutoRetry As Long = 0) As DataSet
        ' The adapter gets the raw SQL, which is replaced by the quote-fixed text below before
        ' Fill runs.
        Dim cDA As New SqlDataAdapter(pSQL, gCNN)
        Dim cDS As New DataSet

        On Error GoTo L0
        If pFixQuote Then pSQL = FixQuote(pSQL)
        cDA.SelectCommand.CommandText = pSQL
        cDA.SelectCommand.CommandTimeout = pTimeOut

        cDA.Fill(cDS)
        OpenRetry = cDS
        Exit Function
L0:
        ' pAutoRetry is handed to the error form unchanged. On RETRY the connection is reopened if
        ' Closed, and Resume repeats the statement that raised the error.
        cFrmBTErr.ErrorEvent("", 6, "", "", "", pAutoRetry, "SQL=" & pSQL)
        Select Case cFrmBTErr.pRtn
            Case "RETRY" : ReOpen() : Resume
        End Select
        Application.ExitThread()
    End Function

    Function Open(ByVal pSQL As String, Optional ByVal pTimeOut As Integer = 60, Optional ByVal pFixQuote As Boolean = True) As DataSet
        Dim cDS As New DataSet
        Dim intTry As Integer

        On Error GoTo L1
        Dim cDA As New SqlDataAdapter(pSQL, gCNN)
        If pFixQuote Then pSQL = FixQuote(pSQL)
' The label sits after FixQuote so automatic retries reuse the fixed SQL; running FixQuote on its
' own output would double the already doubled quotes again.
L0:
        cDA.SelectCommand.CommandText = pSQL
        cDA.SelectCommand.CommandTimeout = pTimeOut

        cDA.Fill(cDS)
        Open = cDS
        Exit Function
L1:
        ' The three transient messages share one counter: intTry values of 0 and 1 allow a retry
        ' after 500 ms, so at most three attempts run before the error form is shown. A RETRY from
        ' the form does not reset the counter.
        If Err.Description.IndexOf("deadlock victim") > -1 And intTry <= 1 Then
            intTry += 1
            Thread.Sleep(500)
            Resume L0
        ElseIf Err.Description.IndexOf("open DataReader") > -1 And intTry <= 1 Then
            intTry += 1
            Thread.Sleep(500)
            Resume L0
        ElseIf Err.Description.IndexOf("ExecuteReader") > -1 And intTry <= 1 Then
            intTry += 1
            Thread.Sleep(500)
            Resume L0
        End If

        cFrmBTErr.ErrorEvent("", 6, "", "", "", 0, "SQL=" & pSQL)
        Select Case cFrmBTErr.pRtn
            Case "RETRY" : ReOpen() : Resume
        End Select
        Application.ExitThread()
    End Function

    ''' <summary>
    ''' Same query path without any error handler, so any exception from FixQuote or Fill reaches
    ''' the caller.
    ''' </summary>
    Function Open_CEH(ByVal pSQL As String, Optional ByVal pTimeOut As Integer = 60, Optional ByVal pFixQuote As Boolean = True) As DataSet
        Dim cDA As New SqlDataAdapter(pSQL, gCNN)
        Dim cDS As New DataSet

        If pFixQuote Then pSQL = FixQuote(pSQL)
        cDA.SelectCommand.CommandText = pSQL
        cDA.SelectCommand.CommandTimeout = pTimeOut

        cDA.Fill(cDS)
        Open_CEH = cDS
    End Function

    Function OpenSchema(ByVal pSQL As String, Optional ByVal pTimeOut As Integer = 60, Optional ByVal pFixQuote As Boolean = True) As DataSet
        Dim cDA As New SqlDataAdapter(pSQL, gCNN)
        Dim cDS As New DataSet

        On Error GoTo L0
        If pFixQuote Then pSQL = FixQuote(pSQL)
        cDA.SelectCommand.CommandText = pSQL
        cDA.SelectCommand.CommandTimeout = pTimeOut

        ' FillSchema adds table structure such as columns and keys, but no rows.
        cDA.FillSchema(cDS, SchemaType.Mapped)
        OpenSchema = cDS
        Exit Function
L0:
        cFrmBTErr.ErrorEvent("", 6, "", "", "", 0, "SQL=" & pSQL)
        Select Case cFrmBTErr.pRtn
            Case "RETRY" : ReOpen() : Resume
        End Select
        Application.ExitThread()
    End Function

    ''' <summary>
    ''' Doubles apostrophes inside string literals. A quote closes a literal only when followed by
    ''' ")", ",", " )", " and", " or", " order" or " group" (all lower or all upper case). Any other
    ''' quote is doubled. Example: name='O'Brien' and x=1 becomes name='O''Brien' and x=1.
    ''' </summary>
    Private Function FixQuote(ByVal pSQL As String) As String
        Dim intPos As Integer
        Dim bFixIt As Boolean
        Dim bInQuotedString As Boolean
        Dim strSQL As String

        strSQL = pSQL
        intPos = InStr(strSQL, "'")
        Do While intPos > 0
            If bInQuotedString Then
                bFixIt = True
                If Mid(strSQL, intPos + 1, 1) = ")" Then bFixIt = False
                If Mid(strSQL, intPos + 1, 1) = "," Then bFixIt = False
                If Mid(strSQL, intPos + 1, 2) = " )" Then bFixIt = False
                If Mid(strSQL, intPos + 1, 4) = " and" Then bFixIt = False
                If Mid(strSQL, intPos + 1, 4) = " AND" Then bFixIt = False
                If Mid(strSQL, intPos + 1, 3) = " or" Then bFixIt = False
                If Mid(strSQL, intPos + 1, 3) = " OR" Then bFixIt = False
                If Mid(strSQL, intPos + 1, 6) = " order" Then bFixIt = False
                If Mid(strSQL, intPos + 1, 6) = " ORDER" Then bFixIt = False
                If Mid(strSQL, intPos + 1, 6) = " group" Then bFixIt = False
                If Mid(strSQL, intPos + 1, 6) = " GROUP" Then bFixIt = False
                If bFixIt = True Then
                    strSQL = Left(strSQL, intPos) & "'" & Mid(strSQL, intPos + 1)
                    ' This steps onto the added quote, so the search goes on right after the new pair
                    ' and the added quote is not read as closing the literal.
                    intPos = intPos + 1
                Else
                    bInQuotedString = False
                End If
            Else
                bInQuotedString = True
            End If
            intPos = InStr(intPos + 1, strSQL, "'")
            ' A quote in the last position ends the scan unexamined, so a literal closed at the
            ' very end keeps its single quote.
            If intPos = Len(strSQL) Then Exit Do
        Loop
        FixQuote = strSQL
    End Function
    ''' <summary>
    ''' Opens gCNN only when it is Closed; any exception gives False, and any other state gives True
    ''' unchanged.
    ''' </summary>
    Private Function ReOpen() As Boolean
        Try
            If gCNN.State = ConnectionState.Closed Then gCNN.Open()
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Runs pSQL as a non-query on gCNN with a timeout of gCommandTimeout seconds. strStage records
    ''' the step reached so the error report shows where it failed; in batch mode no handler is set
    ''' and errors reach the caller.
    ''' </summary>
    Sub Execute(ByVal pSQL As String)
        Dim cCmd As SqlCommand
        Dim strStage As String
        Dim intTry As Integer

        If Not gBatchMode Then On Error GoTo L1
L0:
        strStage = "Declare"
        ' Each retry through L0 builds a fresh command.
        cCmd = New SqlCommand(pSQL, gCNN)
        strStage = "Timeout"
        cCmd.CommandTimeout = gCommandTimeout
        strStage = "Run command"
        cCmd.ExecuteNonQuery()
        strStage = "Dispose"
        cCmd.Dispose()

        Exit Sub

L1:
        ' intTry is shared by all three retry cases. A deadlock allows a retry while intTry is 0
        ' or 1, so there are up to three attempts, 500 ms apart. The open-DataReader and
        ' closed-connection cases allow retries up to 2, so one earlier deadlock still leaves them
        ' two more tries. The closed-connection case reopens gCNN before trying again.
        If Err.Description.IndexOf("deadlock victim") > -1 And intTry <= 1 Then
            intTry += 1
            Thread.Sleep(500)
            Resume L0
        ElseIf Err.Description.IndexOf("There is already an open DataReader associated with this Connection") > -1 And intTry <= 2 Then
            intTry += 1
            Thread.Sleep(3000)
            Resume L0
        ElseIf Err.Description.IndexOf("ExecuteNonQuery requires an open and available Connection") > -1 And intTry <= 2 Then
            intTry += 1
            Thread.Sleep(3000)
            ReOpen()
            Resume L0
        ElseIf Err.Description.IndexOf("Cannot insert duplicate key in object 'dbo.JobLog'") > -1 Then
            'do nothing
        Else
            ' A failure while building the command with gCNN Nothing gets that fact added to the
            ' stage text.
            If strStage = "Declare" Then
                If gCNN Is Nothing Then
                    strStage = strStage & " gCNN is Nothing"
                End If
            End If

            cFrmBTErr.ErrorEvent("", 6, "", "", "", 0, "SQL=" & pSQL & "; Stage=" & strStage)
            Select Case cFrmBTErr.pRtn
                ' RETRY repeats only the statement that failed, not the whole command setup.
                Case "RETRY" : Resume
            End Select
            Application.ExitThread()
        End If
    End Sub
End Class
