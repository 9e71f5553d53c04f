Imports System.Data.SqlClient

''' <summary>
''' Starts the SQL Server stand-in (stubs/sqlserver/start) once on port 14330 with a fresh database,
''' and runs set-up SQL against it.
''' </summary>
Public Module Db
    Public Const Port As Integer = 14330
    ''' <summary>
    ''' Two folders above the startup folder, where the build output and the start scripts are
    ''' found.
    ''' </summary>
    Public ReadOnly Root As String = IO.Path.GetFullPath(IO.Path.Combine(Application.StartupPath, "..", ".."))
    Public ReadOnly Property CNN As String
        Get
            ' Every read starts the server on first use, so each Exec goes through this.
            EnsureStarted()
            Return "server=127.0.0.1," & Port & ";database=SMXBASE;User ID=sa;Password=Mellafen#1;"
        End Get
    End Property
    Private started As Boolean
    Private SqlPid As Integer

    Private Sub EnsureStarted()
        If started Then Return
        ' The database file path is fixed; RestartSql reuses it so the data survives a restart.
        SqlPid = StartSql(Port, "/tmp/mellafen-tests.db").Id
        ' The server process is killed when the test process exits.
        AddHandler AppDomain.CurrentDomain.ProcessExit, Sub() Process.GetProcessById(SqlPid).Kill()
        started = True
    End Sub

    ''' <summary>Starts a SQL Server stand-in on pPort with a fresh database; returns its process.</summary>
    Public Function StartSql(pPort As Integer, pDb As String) As Process
        Dim p = Process.Start(New ProcessStartInfo("bash", """" & Root & "/stubs/sqlserver/start"" " & pPort & " " & pDb) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' The start script prints the server's process ID as its first line. It is read before
        ' WaitForExit, and the script's exit code decides whether the start counts.
        Dim pid = p.StandardOutput.ReadLine()
        p.WaitForExit()
        If p.ExitCode <> 0 Then Throw New Exception("SQL Server stand-in did not start")
        Return Process.GetProcessById(CInt(pid))
    End Function

    ''' <summary>(Re)starts the XNet stand-in (stubs/xnet/start) with a data file of the tests' folder.</summary>
    Public Sub StartXNet(Optional pData As String = "xnet-test.json")
        EnsureStarted()
        Dim p = Process.Start(New ProcessStartInfo("bash", """" & Root & "/stubs/xnet/start"" """ & Root & "/tests/" & pData & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim pid = p.StandardOutput.ReadLine()
        p.WaitForExit()
        If p.ExitCode <> 0 Then Throw New Exception("XNet stand-in did not start")
        ' Each call adds another exit handler, all ending XNetStub.exe by pkill.
        AddHandler AppDomain.CurrentDomain.ProcessExit, Sub() Process.Start("pkill", "-f XNetStub.exe").WaitForExit()
    End Sub

    ''' <summary>Stops the SQL stand-in now and starts it again on the same database pSeconds later.</summary>
    Public Sub RestartSql(pSeconds As Integer)
        Process.GetProcessById(SqlPid).Kill()
        ' Pools are cleared so later opens don't reuse connections to the killed process.
        SqlConnection.ClearAllPools()
        ' A background thread sleeps pSeconds, then starts the server exe directly on the same
        ' file and port; SqlPid is replaced so later kills and the exit handler reach the new
        ' process.
        Dim t As New Threading.Thread(Sub()
                                          Threading.Thread.Sleep(pSeconds * 1000)
                                          SqlPid = Process.Start("mono", """" & Root & "/build/SqlServerStub/SqlServerStub.exe"" --port " & Port & " --db /tmp/mellafen-tests.db --login sa --password Mellafen#1").Id
                                          SqlConnection.ClearAllPools()
                                      End Sub)
        t.Start()
    End Sub

    Public Function Decrypted(pUser As String) As String
        Return New BelriVel.clsEncryption().Decrypt(Exec("SELECT PasswordEncrypted FROM SecUser WHERE UserID = @p0", pUser), "")
    End Function

    Public Function Exec(pSql As String, ParamArray pValues As Object()) As Object
        Return ExecOn(CNN, pSql, pValues)
    End Function

    Public Function ExecOn(pCNN As String, pSql As String, ParamArray pValues As Object()) As Object
        Using cn As New SqlConnection(pCNN), cmd As New SqlCommand(pSql, cn)
            ' Values are bound as @p0, @p1 and so on in argument order, so the SQL must use those
            ' names.
            For k = 0 To pValues.Length - 1
                cmd.Parameters.AddWithValue("@p" & k, pValues(k))
            Next
            cn.Open()
            ' ExecuteScalar returns the first column of the first row, and Nothing for statements
            ' that return no rows.
            Return cmd.ExecuteScalar()
        End Using
    End Function

    Public Function Encrypted(pPassword As String) As Byte()
        Return New BelriVel.clsEncryption().Encrypt(pPassword, "")
    End Function

    ''' <summary>A new active user with that password, last changed pDaysAgo days ago.</summary>
    Public Sub AddUser(pUser As String, pPassword As String, Optional pDaysAgo As Integer = 0, Optional pLocked As String = "N")
        ' The delete first lets tests re-create the same user with a new password or state on
        ' every run.
        Exec("DELETE FROM SecUser WHERE UserID = @p0", pUser)
        ' PWLastChanged is now minus pDaysAgo days, so 0 gives a fresh password. Location is MAIN
        ' and XNetUserId is 0.
        Exec("INSERT INTO SecUser (UserID, Status, Locked, XNetUserId, PasswordEncrypted, PWLastChanged, BinPath, Location) VALUES (@p0, 'ACTIVE', @p1, 0, @p2, @p3, '*DEFAULT', 'MAIN')",
             pUser, pLocked, Encrypted(pPassword), Now.AddDays(-pDaysAgo))
    End Sub
End Module
