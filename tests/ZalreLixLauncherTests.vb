Imports Xunit
Imports ZalreLix

''' <summary>The launcher as ZalreLix.exe runs it: sign in at the XNet stand-in, install and start the Navigator.</summary>
Public Class ZalreLixLauncherTests
    ''' <summary>
    ''' The install root under the common application data folder. The first test deletes it so
    ''' installing starts from nothing.
    ''' </summary>
    Private Folder As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "/Mellafen"

    ''' <summary>
    ''' On success the form closes itself, so callers check IsDisposed on the returned form. On
    ''' refusal, lblError holds the reason.
    ''' </summary>
    Private Function SignIn(pUser As String, pPassword As String) As frmMain2
        UI.Reset()
        Dim tmpForm As New frmMain2
        tmpForm.Show()
        tmpForm.txtUserID.Text = pUser
        tmpForm.txtPassword.Text = pPassword
        tmpForm.cmdSignIn.PerformClick()
        Return tmpForm
    End Function

    'Ends the BelriVel.exe that the launcher started; True when there was one.
    Private Function StopNavigator() As Boolean
        Return UI.EndProcess("Mellafen.Navigator.BelriVel.exe")
    End Function

    'The installed Mellafen.INI's value of pItem in [MELLAFEN], as the programs read it.
    Private Function Installed(pItem As String) As String
        Dim tmpIni As New BelriVel.clsIni
        tmpIni.LoadFile(Folder & "/Navigator/Mellafen.INI")
        Return tmpIni.Find("MELLAFEN", pItem)
    End Function

    'The launcher installs and starts the sign-on; the launcher run again, and the connections manager, change the
    'one INI that the next sign-on connects with.
    <Fact>
    Public Sub SignInInstallsAndStartsTheNavigator()
        Db.StartXNet()
        Db.AddUser("LAUNCHUSER", "Launch1!x")
        If IO.Directory.Exists(Folder) Then IO.Directory.Delete(Folder, True)
        Dim tmpInsideCNN = "server=127.0.0.1,14339;database=SMXBASE;User ID=sa;Password=Mellafen#1;"
        Dim tmpInside = Db.StartSql(14339, "/tmp/mellafen-inside.db") 'the Inside server answers, so its string is kept
        Try
            Dim tmpForm = SignIn("LAUNCHUSER", "Launch1!x")
            ' Disposed means the sign-in went through. Otherwise, lblError's text is shown as the
            ' reason for the failure.
            Assert.True(tmpForm.IsDisposed, tmpForm.lblError.Text)
            Assert.True(IO.Directory.Exists(Folder & "/Bin/CACHE"))
            ' Both programs are byte-for-byte copies of the built ones.
            Assert.Equal(IO.File.ReadAllBytes(Db.Root & "/build/BelriVel/BelriVel.exe"), IO.File.ReadAllBytes(Folder & "/Navigator/BelriVel.exe"))
            Assert.Equal(IO.File.ReadAllBytes(Db.Root & "/build/VelnoVik/VelnoVik.exe"), IO.File.ReadAllBytes(Folder & "/Navigator/VelnoVik.exe"))
            ' Stored encrypted in the file, yet Find below returns the plain Inside string,
            ' trailing semicolon included.
            Assert.Contains("Password=$$", IO.File.ReadAllText(Folder & "/Navigator/Mellafen.INI"))
            Dim tmpIni As New BelriVel.clsIni
            tmpIni.LoadFile(Folder & "/Navigator/Mellafen.INI")
            Assert.Equal(tmpInsideCNN, tmpIni.Find("MELLAFEN", "CNN"))
            ' The launcher also writes its string under [LAUNCHER] and lists LAUNCHER as the
            ' SERVER under [CNNS].
            Assert.Equal(tmpIni.Find("MELLAFEN", "CNN"), tmpIni.Find("LAUNCHER", "CNN"))
            Assert.Equal("LAUNCHER", tmpIni.Find("CNNS", "SERVER"))
            Assert.Equal("YES", tmpIni.Find("MELLAFEN", "MULTISESSION"))
            ' LOCALBIN is written with backslashes, although Folder is built with /.
            Assert.Equal(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Mellafen\Bin\", tmpIni.Find("MELLAFEN", "LOCALBIN"))
            ' LASTSTARTUPSUCESSFUL appears only once the started sign-on has saved the INI. Find
            ' gives NOT FOUND until then, and it is polled for up to 30.
            Assert.True(UI.PumpUntil(Function() Installed("LASTSTARTUPSUCESSFUL") <> "NOT FOUND", 30), "the sign-on did not save the INI")
            Assert.True(StopNavigator(), "BelriVel.exe was not started")
            ' Killing Inside and waiting for it to exit means the next sign-in cannot reach it.
            tmpInside.Kill()
            tmpInside.WaitForExit()

            'Only the Outside server is up: the launcher writes its string and the sign-on connects with it
            tmpForm = SignIn("LAUNCHUSER", "Launch1!x")
            Assert.True(tmpForm.IsDisposed, tmpForm.lblError.Text)
            ' A LOGIN row for the user on the Outside server, within 60, proves the sign-on
            ' connected with the string the launcher wrote.
            Assert.True(UI.PumpUntil(Function() CLng(Db.Exec("SELECT COUNT(*) FROM AuditLog WHERE Action = 'LOGIN' AND UserID = 'LAUNCHUSER'")) > 0, 60), "no sign-in on the Outside server")
            StopNavigator()

            'The connections manager, with no INI beside it, makes the Inside connection current in the installed one
            tmpInside = Db.StartSql(14339, "/tmp/mellafen-inside.db")
            For Each tmpFile In IO.Directory.GetFiles(Application.StartupPath).Where(Function(f) IO.Path.GetFileName(f).ToLower() = "mellafen.ini")
                IO.File.Delete(tmpFile)
            Next
            ' A fresh cINI, so the manager loads the file found now and not one from an earlier
            ' test.
            VelnoVik.cINI = New VelnoVik.clsIni
            Using tmpConnections As New VelnoVik.frmConnections
                tmpConnections.Show()
                UI.Pump(0.3)
                Dim tmpEdit As New VelnoVik.frmConnectionEdit
                tmpEdit.Show()
                tmpEdit.txtName.Text = "Inside" : tmpEdit.txtServer.Text = "127.0.0.1,14339" : tmpEdit.txtUserID.Text = "sa" : tmpEdit.txtPassword.Text = "Mellafen#1"
                tmpEdit.cmdOK.PerformClick()
                tmpConnections.lvwCNN.SelectedItems.Clear()
                tmpConnections.lvwCNN.FindItemWithText("Inside").Selected = True
                ' chkStart is cleared so that OK only makes Inside current. The test starts
                ' BelriVel.exe itself below.
                tmpConnections.chkStart.Checked = False
                tmpConnections.cmdOK.PerformClick()
            End Using
            Process.Start(Folder & "/Navigator/BelriVel.exe", "-u=ADMIN -p=Mellafen1!")
            ' Polled on the Inside server itself for up to 60, this shows the sign-on followed the
            ' installed INI's new current connection.
            Assert.True(UI.PumpUntil(Function() CLng(Db.ExecOn(tmpInsideCNN, "SELECT COUNT(*) FROM AuditLog WHERE Action = 'LOGIN' AND UserID = 'ADMIN'")) > 0, 60), "no sign-in on the Inside server")
        Finally
            ' Runs even when an assertion fails, so no BelriVel.exe or Inside server outlives the
            ' test.
            StopNavigator()
            If Not tmpInside.HasExited Then tmpInside.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub RefusedSignInsSayWhy()
        Db.StartXNet()
        Using tmpForm = SignIn("", "x")
            ' An empty user is caught before the password is checked.
            Assert.Equal("Invalid User ID", tmpForm.lblError.Text)
            tmpForm.txtUserID.Text = "LAUNCHUSER"
            tmpForm.txtPassword.Text = ""
            tmpForm.cmdSignIn.PerformClick()
            Assert.Equal("Invalid Password", tmpForm.lblError.Text)
            tmpForm.txtPassword.Text = "wrong"
            tmpForm.cmdSignIn.PerformClick()
            Assert.Equal("The user name or password is incorrect", tmpForm.lblError.Text)
        End Using
        ' With xnet-nodb.json, the same credentials are accepted, but the form reports that no
        ' database connection followed.
        Db.StartXNet("xnet-nodb.json")
        Using tmpForm = SignIn("LAUNCHUSER", "Launch1!x")
            Assert.Equal("Login successful. Database connection failed.", tmpForm.lblError.Text)
        End Using
    End Sub

    <Fact>
    Public Sub SeveralLocationsAreChosenFrom()
        Db.StartXNet("xnet-nodb.json")
        Dim tmpOffered As String() = Nothing
        UI.Reset()
        UI.OnDialog = Sub(f)
                          Dim tmpSelect = CType(f, frmSelectLocation)
                          ' Records the offered locations, then picks the second one, NORTH.
                          tmpOffered = tmpSelect.lstLocations.Items.Cast(Of Object).Select(Function(i) i.ToString()).ToArray()
                          tmpSelect.lstLocations.SelectedIndex = 1
                          tmpSelect.cmdOK.PerformClick()
                      End Sub
        Using tmpForm As New frmMain2
            tmpForm.Show()
            tmpForm.txtUserID.Text = "TRAVELER"
            tmpForm.txtPassword.Text = "Travel1!x"
            tmpForm.cmdSignIn.PerformClick()
            ' Two locations, MAIN and NORTH, are offered for this user, so the choice dialog
            ' appears.
            Assert.Equal({"MAIN", "NORTH"}, tmpOffered)
            Assert.Equal("Login successful. Database connection failed.", tmpForm.lblError.Text)
        End Using
    End Sub

    <Fact>
    Public Sub EnterInThePasswordSignsInAndShowUnmasks()
        Db.StartXNet()
        UI.Reset()
        Using tmpForm As New frmMain2
            tmpForm.Show()
            tmpForm.chkShowPW.Checked = True
            ' Checking chkShowPW removes the mask character, and clearing it restores the bullet.
            Assert.Equal("", tmpForm.txtPassword.PasswordChar)
            tmpForm.chkShowPW.Checked = False
            Assert.Equal("•", tmpForm.txtPassword.PasswordChar)
            tmpForm.txtPassword.Text = "x"
            ' txtPassword_KeyUp is not public, so it is called by reflection with an Enter key.
            ' The empty user then gives Invalid User ID, the same check the button runs.
            Dim tmpKeyUp = GetType(frmMain2).GetMethod("txtPassword_KeyUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            tmpKeyUp.Invoke(tmpForm, {tmpForm.txtPassword, New KeyEventArgs(Keys.Enter)})
            Assert.Equal("Invalid User ID", tmpForm.lblError.Text)
        End Using
    End Sub
End Class
