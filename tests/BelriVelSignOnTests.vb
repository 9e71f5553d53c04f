Imports Xunit
Imports BelriVel

''' <summary>
''' The Navigator sign-on as BelriVel.exe runs it: frmMain2 from its INI to the Navigator. The runner's one
''' argument (Mellafen.Tests.dll) is taken as a connection name, whose section holds the stand-in's CNN.
''' </summary>
Public Class BelriVelSignOnTests
    ''' <summary>
    ''' Shared LOCALBIN folder. The trailing slash is there because callers append file names
    ''' directly, as in BinPath &amp; "SMXNAV.DLL".
    ''' </summary>
    Friend Shared BinPath As String = IO.Path.Combine(IO.Path.GetTempPath(), "mellafen-tests-bin") & "/"

    'Writes Mellafen.INI beside the program and opens frmMain2 until its sign-on page shows.
    Friend Shared Function OpenSignOn(Optional pExtra As String = "", Optional pCNN As String = Nothing) As frmMain2
        UI.Reset()
        ' The Programs row gets the running exe's own write time. In the update test below, a
        ' newer row time makes the program replace itself, so an equal time keeps these tests on
        ' the running build.
        Db.Exec("UPDATE Programs SET DateTime = @p0 WHERE ProgramName = 'BelriVel.exe'", IO.File.GetLastWriteTime(Application.ExecutablePath))
        ' The MELLAFEN section's CNN points nowhere and pExtra lines go into it. The working
        ' connection string sits in the section named after the runner's argument, and pCNN, when
        ' given, replaces Db.CNN there.
        IO.File.WriteAllText(IO.Path.Combine(Application.StartupPath, "Mellafen.INI"),
            "[MELLAFEN]" & vbCrLf & "CNN=server=nowhere;database=none;" & vbCrLf & "LOCALBIN=" & BinPath & vbCrLf & pExtra & vbCrLf &
            "[Mellafen.Tests.dll]" & vbCrLf & "CNN=" & If(pCNN, Db.CNN) & vbCrLf & "GETLATEST=YES")
        Dim tmpForm As New frmMain2
        tmpForm.Show()
        ' Waits until the sign-on tab is selected, stopping early if the form disposes itself. The
        ' assert then fails in that case, with every message box text seen so far as its message.
        Assert.True(UI.PumpUntil(Function() tmpForm.IsDisposed OrElse tmpForm.TabControl1.SelectedIndex = tmpForm.TabControl1.TabPages.IndexOf(tmpForm.tabSignOn)) AndAlso Not tmpForm.IsDisposed, String.Join(" | ", UI.Messages))
        Return tmpForm
    End Function

    ''' <summary>
    ''' The click handler is called directly and the status label is returned; an empty string is
    ''' what a successful sign-in leaves, as the first sign-in test asserts.
    ''' </summary>
    Friend Shared Function SignIn(pForm As frmMain2, pUser As String, pPassword As String) As String
        pForm.txtUserID.Text = pUser
        pForm.txtPassword.Text = pPassword
        pForm.cmdSignIn_Click(Nothing, Nothing)
        Return pForm.lblStatus.Text
    End Function

    'The text of the Navigator window that a sign-in opened; the window is then closed without ending the tests.
    Friend Shared Function NavigatorShown() As String
        ' SingleOrDefault throws when two SMXNAV windows are open, so each test must take the
        ' Navigator it opened before the next sign-in.
        Dim tmpNav = Application.OpenForms.Cast(Of Form).SingleOrDefault(Function(f) f.Name = "SMXNAV")
        If tmpNav Is Nothing Then Return Nothing
        Dim tmpText = tmpNav.Controls(0).Text
        tmpNav.Dispose()
        Return tmpText
    End Function

    <Fact>
    Public Sub SignInFetchesAndStartsTheNavigator()
        Db.AddUser("NAVUSER", "Good1!pass")
        ' An apostrophe in the user ID checks quoting; the SQL below doubles it inside the
        ' literal.
        Db.AddUser("O'NEIL", "Good1!pass")
        Db.Exec("UPDATE SecUser SET Location = 'NORTH' WHERE UserID = 'O''NEIL'")
        ' The DLL is removed so that the sign-in must fetch it again; its existence is asserted
        ' after the Navigator opens.
        IO.File.Delete(BinPath & "SMXNAV.DLL")
        Using tmpForm = OpenSignOn("LASTUSER=O'NEIL")
            Assert.Equal("NORTH", tmpForm.cmbLocation.Text) 'the last user's location
            ' Typed in lower case: the Navigator text shows NAVUSER, while the INI's LASTUSER and
            ' the audit rows keep "navuser" as typed.
            tmpForm.txtUserID.Text = "navuser"
            GetType(frmMain2).GetMethod("txtUserID_Leave", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(tmpForm, {Nothing, Nothing}) 'the user's location is picked on leaving the field
            Assert.True(SignIn(tmpForm, "navuser", "Good1!pass") = "", String.Join(" | ", UI.Messages))
            Assert.Equal("Navigator signed on: NAVUSER at MAIN", NavigatorShown())
            Assert.True(IO.File.Exists(BinPath & "SMXNAV.DLL"))
            Assert.Equal("TRUE", cINI.Find("MELLAFEN", "LASTSTARTUPSUCESSFUL", "", False))
            Assert.Equal("navuser", cINI.Find("MELLAFEN", "LASTUSER", "", False))
            ' The LOGIN audit row's ID links it to its AuditLogKey rows, one of which must hold
            ' the user ID.
            Dim tmpLogID = Db.Exec("SELECT ID FROM AuditLog WHERE Action = 'LOGIN' AND UserID = 'navuser'")
            Assert.Equal("navuser", Db.Exec("SELECT KeyValue FROM AuditLogKey WHERE LogID = @p0 AND KeyName = 'UserID'", tmpLogID))
        End Using
    End Sub

    <Fact>
    Public Sub RefusedSignInsSayWhyAndAreAudited()
        Db.AddUser("LOCKEDUSER", "Good1!pass", pLocked:="Y")
        ' With a day-first culture, the check on the stored date below shows that the audit
        ' DateTime is written as a date, not as text parsed in the wrong order.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-GB") 'day-first dates
        ' The key is written as "Server=" and the last ";" is dropped, so the program must accept
        ' the connection string in that form.
        Using tmpForm = OpenSignOn(pCNN:=Db.CNN.Replace("server=", "Server=").TrimEnd(";"c)) 'the key's case and the last ";" as a user may write them
            Assert.Equal("Invalid UserName", SignIn(tmpForm, "NOBODY", "x"))
            Assert.Equal("User LOCKEDUSER is locked.", SignIn(tmpForm, "LOCKEDUSER", "Good1!pass"))
            ' After refused sign-ins the sign-on window stays visible.
            Assert.True(tmpForm.Visible)
        End Using
        ' Exactly one failed-login row for NOBODY, with the reason in its After text.
        Assert.Equal(1L, CLng(Db.Exec("SELECT COUNT(*) FROM AuditLog WHERE Action = 'LOGIN_FAILED' AND UserID = 'NOBODY' AND After LIKE '%Invalid UserName%'")))
        Assert.Equal(Today, CDate(Db.Exec("SELECT DateTime FROM AuditLog WHERE UserID = 'NOBODY'")).Date)
    End Sub

    <Fact>
    Public Sub WrongPasswordsLockTheUserAfterTheConfiguredTries()
        Db.AddUser("TRIER", "Good1!pass")
        Db.AddUser("MISTYPER", "Good1!pass")
        Using tmpForm = OpenSignOn()
            ' TRIER and MISTYPER alternate, so the counter must be kept per user, not as one count
            ' for the form.
            Assert.Equal("Invalid password for UserID.", SignIn(tmpForm, "TRIER", "bad")) 'each user's tries count for that user, also when names alternate
            Assert.Equal("Invalid password for UserID.", SignIn(tmpForm, "MISTYPER", "bad"))
            Assert.Equal("Invalid password for UserID.", SignIn(tmpForm, "MISTYPER", "bad"))
            Assert.Equal("Invalid password for UserID.", SignIn(tmpForm, "TRIER", "bad"))
            ' TRIER's third wrong password locks it, and MISTYPER's third likewise on the next
            ' line, so with this database's settings the third failure locks.
            Assert.Equal("User TRIER has been locked.", SignIn(tmpForm, "TRIER", "bad"))
            Assert.Equal("User MISTYPER has been locked.", SignIn(tmpForm, "MISTYPER", "bad"))
        End Using
        Assert.Equal("Y", Db.Exec("SELECT Locked FROM SecUser WHERE UserID = 'TRIER'"))
    End Sub

    <Fact>
    Public Sub ExpiredPasswordMustBeChanged()
        ' PWLastChanged is set 200 days back, so the password counts as expired at sign-in.
        Db.AddUser("OLDUSER", "Good1!pass", 200)
        Dim tmpShown As Form = Nothing
        Using tmpForm = OpenSignOn()
            UI.OnDialog = Sub(f)
                              tmpShown = f
                              f.Close()
                          End Sub
            SignIn(tmpForm, "OLDUSER", "Good1!pass")
            Assert.IsType(Of frmPasswordChange)(tmpShown)
            Assert.Equal("Password has expired and must be changed.", CType(tmpShown, frmPasswordChange).lblMsg.Text)
            ' The sign-on stays open after the change dialog is cancelled.
            Assert.True(tmpForm.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub GetLatestBringsANewerProgramAndLeavesTheSameOne()
        Dim tmpDir = IO.Path.Combine(IO.Path.GetTempPath(), "mellafen-getlatest") & "/"
        IO.Directory.CreateDirectory(tmpDir)
        ' The target is deleted so that the first MMGetLatest call has to download it.
        IO.File.Delete(tmpDir & "BelriVel.exe")
        Dim tmpTime = New Date(2026, 3, 9, 10, 4, 0)
        ' Only the TEST row exists for this environment, holding three known bytes and a known
        ' time.
        Db.Exec("DELETE FROM Programs WHERE Environment = 'TEST'")
        Db.Exec("INSERT INTO Programs (Environment, ProgramName, DateTime, Status, Program) VALUES ('TEST', 'BelriVel.exe', @p0, 'ACTIVE', @p1)", tmpTime, New Byte() {1, 2, 3})
        UI.Reset()
        ' The module globals that MMGetLatest uses are set directly, without a form.
        cCN = New clsCN(Db.CNN)
        gEnvironment = "TEST"
        MMStatus = New Label
        ' The first call writes the row's bytes, gives the file the row's time and points
        ' gBelriVelPath at the new file.
        Assert.True(MMGetLatest(tmpDir, "BelriVel.exe", "EXE"), String.Join(" | ", UI.Messages))
        Assert.Equal(New Byte() {1, 2, 3}, IO.File.ReadAllBytes(tmpDir & "BelriVel.exe"))
        Assert.Equal(tmpTime, IO.File.GetLastWriteTime(tmpDir & "BelriVel.exe"))
        Assert.Equal(tmpDir & "BelriVel.exe", gBelriVelPath)
        ' Different content with the same write time: the second call must leave the file alone,
        ' so the comparison goes by time, not content.
        IO.File.WriteAllBytes(tmpDir & "BelriVel.exe", {9})
        IO.File.SetLastWriteTime(tmpDir & "BelriVel.exe", tmpTime)
        Assert.True(MMGetLatest(tmpDir, "BelriVel.exe", "EXE"))
        Assert.Equal(New Byte() {9}, IO.File.ReadAllBytes(tmpDir & "BelriVel.exe"))
        ' There is no SMXNAV DLL row in TEST, so the call returns False and shows one message
        ' naming the missing file.
        Assert.False(MMGetLatest(tmpDir, "SMXNAV", "DLL"))
        Assert.Equal("BelriVel.modMain : Unable to find SMXNAV.DLL", UI.Messages.Single())
        ' gEnvironment is restored for the other tests, which run against PRODUCTION.
        gEnvironment = "PRODUCTION"
    End Sub

    <Fact>
    Public Sub StartWaitsAfterAFailedStartAndNeedsItsIni()
        ' A failed last start makes the sign-on wait before connecting, and the label reports how
        ' long.
        Using tmpForm = OpenSignOn("LASTSTARTUPSUCESSFUL=FALSE")
            Assert.Equal("Waiting 1 secs since last attempt was not successful", tmpForm.lblWait.Text)
        End Using
        ' The file system is case-sensitive, so every spelling of the INI's name is deleted.
        For Each tmpIni In IO.Directory.GetFiles(Application.StartupPath).Where(Function(f) IO.Path.GetFileName(f).ToLower() = "mellafen.ini")
            IO.File.Delete(tmpIni)
        Next
        UI.Reset()
        Using tmpForm = New frmMain2
            tmpForm.Show()
            ' Without an INI the program reports it and calls Application.Exit; up to 30 seconds
            ' are allowed for the message.
            Assert.True(UI.PumpUntil(Function() UI.Messages.Count > 0, 30))
            Assert.Equal("Unable to load Mellafen.ini", UI.Messages(0))
            UI.Pump(0.5) 'the program's Application.Exit ends here, not in the next test
            tmpForm.timConnect.Enabled = False 'what timIni_Tick starts after Application.Exit would tick in the next tests
            tmpForm.timWait.Enabled = False
        End Using
        Dim tmpNew = IO.Path.Combine(IO.Path.GetTempPath(), "mellafen-new.INI") 'told to create it, an INI object with nothing loaded makes it
        IO.File.Delete(tmpNew)
        ' Run on a task with a 10-second wait, so a LoadFile that blocks fails the test instead of
        ' hanging it.
        Dim tmpLoad = Threading.Tasks.Task.Run(Function() New clsIni().LoadFile(tmpNew, True))
        Assert.True(tmpLoad.Wait(10000) AndAlso tmpLoad.Result)
    End Sub

    <Fact>
    Public Sub WrongDatabasePasswordShowsTheConnectionError()
        UI.Reset()
        ' With gMode empty, clsCN reports a connection error in a message box instead of throwing,
        ' which is what the assertions below read.
        cErrCtl.gMode = "" 'as INI_Build sets it
        Dim tmpCN As New clsCN(Db.CNN.Replace("Password=Mellafen#1", "Password=wrong"))
        Assert.Contains("clsCN\New\Error CNN-", UI.Messages(0))
        Assert.Contains("Login failed for user 'sa'.", UI.Messages(0))
        ' The password in the reported connection string is masked.
        Assert.Contains(";Password=***** Err-", UI.Messages(0))
        Assert.Equal(ConnectionState.Closed, tmpCN.gCNN.State)
    End Sub

    <Fact>
    Public Sub NewerBelriVelInProgramsReplacesTheProgramWhichRestartsAndSignsIn()
        Db.AddUser("UPDATER", "Good1!pass")
        Dim tmpDir = IO.Path.Combine(IO.Path.GetTempPath(), "mellafen-update")
        ' The folder is recreated empty, so no .old file or INI from an earlier run remains.
        If IO.Directory.Exists(tmpDir) Then IO.Directory.Delete(tmpDir, True)
        IO.Directory.CreateDirectory(tmpDir)
        Dim tmpExe = IO.Path.Combine(tmpDir, "BelriVel.exe")
        IO.File.Copy(Db.Root & "/build/BelriVel/BelriVel.exe", tmpExe)
        ' An old write time makes the Programs row time set next count as newer.
        IO.File.SetLastWriteTime(tmpExe, New Date(2020, 1, 1))
        Dim tmpRowTime = New Date(2026, 6, 1, 8, 30, 0)
        Db.Exec("UPDATE Programs SET DateTime = @p0 WHERE ProgramName = 'BelriVel.exe'", tmpRowTime)
        ' This INI has only the MELLAFEN section, whose CNN is the working one.
        IO.File.WriteAllText(IO.Path.Combine(tmpDir, "Mellafen.INI"), "[MELLAFEN]" & vbCrLf & "CNN=" & Db.CNN & vbCrLf & "LOCALBIN=" & BinPath)
        ' The user and password are given on the command line, so the restarted program signs in
        ' without any window being driven.
        Process.Start(New ProcessStartInfo("mono", """" & tmpExe & """ -u=UPDATER -p=Good1!pass") With {.UseShellExecute = False})
        Try
            Dim tmpEnd = Now.AddSeconds(60) 'the programs run in their own processes
            ' The programs run outside this process, so the database is polled every half second
            ' for up to 60 seconds for the LOGIN audit row.
            Do Until CLng(Db.Exec("SELECT COUNT(*) FROM AuditLog WHERE Action = 'LOGIN' AND UserID = 'UPDATER'")) > 0 OrElse Now > tmpEnd
                Threading.Thread.Sleep(500)
            Loop
            Assert.True(Now <= tmpEnd, "no sign-in after the update")
            ' The exe now carries the row's time, so it was replaced; the earlier file is kept
            ' with .old appended.
            Assert.Equal(tmpRowTime, IO.File.GetLastWriteTime(tmpExe))
            Assert.True(IO.File.Exists(tmpExe & ".old"))
        Finally
            ' Whatever is still running from the update folder is ended, even when an assert
            ' failed.
            Process.Start("pkill", "-f mellafen-update.BelriVel.exe").WaitForExit()
        End Try
    End Sub
End Class
