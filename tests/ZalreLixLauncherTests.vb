Imports Xunit
Imports ZalreLix

''' <summary>The launcher as ZalreLix.exe runs it: sign in at the XNet stand-in, install and start the Navigator.</summary>
Public Class ZalreLixLauncherTests
    Private Folder As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "/Mellafen"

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
        Dim p = Process.Start("pkill", "-f Mellafen.Navigator.BelriVel.exe")
        p.WaitForExit()
        Return p.ExitCode = 0
    End Function

    <Fact>
    Public Sub SignInInstallsAndStartsTheNavigator()
        Db.StartXNet()
        If IO.Directory.Exists(Folder) Then IO.Directory.Delete(Folder, True)
        Dim tmpForm = SignIn("LAUNCHUSER", "Launch1!x")
        Assert.True(tmpForm.IsDisposed, tmpForm.lblError.Text)
        Assert.True(IO.Directory.Exists(Folder & "/Bin/CACHE"))
        Assert.Equal(IO.File.ReadAllBytes(Db.Root & "/build/BelriVel/BelriVel.exe"), IO.File.ReadAllBytes(Folder & "/Navigator/BelriVel.exe"))
        Assert.Equal(IO.File.ReadAllBytes(Db.Root & "/build/VelnoVik/VelnoVik.exe"), IO.File.ReadAllBytes(Folder & "/Navigator/VelnoVik.exe"))
        Assert.Contains("Password=$$", IO.File.ReadAllText(Folder & "/Navigator/Mellafen.INI"))
        Dim tmpIni As New BelriVel.clsIni
        tmpIni.LoadFile(Folder & "/Navigator/Mellafen.INI")
        Assert.Equal("server=127.0.0.1,14330;database=SMXBASE;User ID=sa;Password=Mellafen#1;", tmpIni.Find("MELLAFEN", "CNN"))
        Assert.Equal(tmpIni.Find("MELLAFEN", "CNN"), tmpIni.Find("LAUNCHER", "CNN"))
        Assert.Equal("LAUNCHER", tmpIni.Find("CNNS", "SERVER"))
        Assert.Equal("YES", tmpIni.Find("MELLAFEN", "MULTISESSION"))
        Assert.Equal(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Mellafen\Bin\", tmpIni.Find("MELLAFEN", "LOCALBIN"))
        Assert.True(UI.PumpUntil(Function() StopNavigator(), 10), "BelriVel.exe was not started")
    End Sub

    <Fact>
    Public Sub RefusedSignInsSayWhy()
        Db.StartXNet()
        Using tmpForm = SignIn("", "x")
            Assert.Equal("Invalid User ID", tmpForm.lblError.Text)
            tmpForm.txtUserID.Text = "LAUNCHUSER"
            tmpForm.txtPassword.Text = ""
            tmpForm.cmdSignIn.PerformClick()
            Assert.Equal("Invalid Password", tmpForm.lblError.Text)
            tmpForm.txtPassword.Text = "wrong"
            tmpForm.cmdSignIn.PerformClick()
            Assert.Equal("Unable to sign in. Please try again.", tmpForm.lblError.Text)
        End Using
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
                          tmpOffered = tmpSelect.lstLocations.Items.Cast(Of Object).Select(Function(i) i.ToString()).ToArray()
                          tmpSelect.lstLocations.SelectedIndex = 1
                          tmpSelect.cmdOK.PerformClick()
                      End Sub
        Using tmpForm As New frmMain2
            tmpForm.Show()
            tmpForm.txtUserID.Text = "TRAVELER"
            tmpForm.txtPassword.Text = "Travel1!x"
            tmpForm.cmdSignIn.PerformClick()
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
            Assert.Equal("", tmpForm.txtPassword.PasswordChar)
            tmpForm.chkShowPW.Checked = False
            Assert.Equal("•", tmpForm.txtPassword.PasswordChar)
            tmpForm.txtPassword.Text = "x"
            Dim tmpKeyUp = GetType(frmMain2).GetMethod("txtPassword_KeyUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            tmpKeyUp.Invoke(tmpForm, {tmpForm.txtPassword, New KeyEventArgs(Keys.Enter)})
            Assert.Equal("Invalid User ID", tmpForm.lblError.Text)
        End Using
    End Sub
End Class
