Imports BelriVel.XNetSimple
Imports System.Net

Public Class frmMain
    ''' <summary>
    ''' UserID comes from the -u= argument or the last saved user; Password is set only by the -p=
    ''' argument, and its presence triggers automatic sign-in.
    ''' </summary>
    Dim UserID, Password As String
    ''' <summary>
    ''' Number of sign-in tries after which a wrong password locks the account, from Config
    ''' SECURITYPASSLOCKOUT; 0 turns locking off.
    ''' </summary>
    Dim PasswordLockout As Integer
    ''' <summary>
    ''' A non-empty value sends sign-in to the XNet service for users with a non-zero XNetUserId.
    ''' </summary>
    Dim XNetClient As String = ""
    Dim XNetClientSecret As String = ""
    ''' <summary>
    ''' Sent to XNet as the location id.
    ''' </summary>
    Dim NavNetID As String = ""
    Dim XNetLogin As XNetSimpleLoginManager
    Dim cAuditLog As clsAuditLog
    ''' <summary>
    ''' When True, sign-in skips the password expiry check.
    ''' </summary>
    Public FlgIgnorePasswordChange As Boolean = False

    Private Sub frmMain_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        cFrmMain = Me
        lblStatus.Text = ""
        cmdConfig.BringToFront()
        ' Startup runs as a chain of one-shot timers, each disabling itself and enabling the next:
        ' timIni, optionally timWait, then timConnect, timGetLatest and timFocus. DoEvents lets
        ' the progress images paint between steps.
        timIni.Enabled = True
    End Sub

    Private Sub timIni_Tick(sender As System.Object, e As System.EventArgs) Handles timIni.Tick
        timIni.Enabled = False
        pbIni.Visible = True
        Application.DoEvents()
        INI_Build()

        ' FALSE means the previous run started but never reached StartSystem, which writes TRUE,
        ' so the user waits before connecting again. Otherwise the flag is set to FALSE and saved
        ' first, so a crash before sign-in is noticed on the next start.
        If cINI.Find("MELLAFEN", "LASTSTARTUPSUCESSFUL", "", False) = "FALSE" Then
            lblWait.Visible = True
            timWait.Enabled = True
            cmdConnect.Visible = False
        Else
            cINI.Change("MELLAFEN", "LASTSTARTUPSUCESSFUL", "FALSE")
            cINI.Save("")

            timConnect.Enabled = True
        End If
    End Sub

    Private Sub INI_Build()
        Dim Ctr As Integer
        Dim LoadIniRslt As Boolean
        Dim Ret As String
        Dim IgnoreConfig As Boolean = False
        Dim CmdArgs() As String
        Dim I As Integer
        Dim I1 As Integer
        Dim FlgLogin As Boolean = False

        cErrCtl.gMode = ""
        gNavPath = Application.StartupPath & "\"
        CmdArgs = Environment.GetCommandLineArgs
        'load the INI file
        Do Until LoadIniRslt
            ' Up to 11 load attempts, one second apart, before giving up.
            If Ctr > 10 Then Exit Do
            LoadIniRslt = cINI.LoadFile(gNavPath & "Mellafen.INI", False)
            If LoadIniRslt = True Then Exit Do
            Ctr = Ctr + 1
            Threading.Thread.Sleep(1000)
        Loop

        If LoadIniRslt = False Then
            MsgBox("Unable to load Mellafen.ini", MsgBoxStyle.Critical, "Mellafen Clinical Navigator")
            Application.Exit()
            Exit Sub
        End If

        Ret = cINI.Find("MELLAFEN", "LOCALBIN", "", False)
        If Ret <> "NOT FOUND" Then
            gBinPath = Ret
            If Not IO.Directory.Exists(gBinPath) Then
                ' gBinPath is where StartSystem looks for SMXNAV, so the folder is created when
                ' missing.
                IO.Directory.CreateDirectory(gBinPath)
            End If
        End If

        If cINI.Find("MELLAFEN", "MULTISESSION", "", False) = "YES" Then
            IgnoreConfig = True
        End If

        If UBound(CmdArgs) > 0 Then
            ' Exactly two arguments, "-u=name -p=secret", request a direct sign-in. The user id is
            ' the text between the first and second "=", while the password is everything after
            ' the first "=" and may itself contain "=": "-p=a=b" gives "a=b".
            If CmdArgs.Length = 3 Then
                If InStr(CmdArgs(1), "-u=") > 0 Then
                    'need to login to view logs
                    UserID = Split(CmdArgs(1), "=")(1)
                    FlgLogin = True
                End If
                If InStr(CmdArgs(2), "-p=") > 0 Then
                    Password = Mid(CmdArgs(2), InStr(CmdArgs(2), "=") + 1)
                End If
            End If
            ' Any other argument list treats the first argument as an INI section whose CNN, WAN
            ' and GETLATEST values replace those in [MELLAFEN]. Values missing from that section
            ' come back as "NOT FOUND", which Change ignores.
            If FlgLogin = False Then
                IgnoreConfig = True
                cCN = New clsCN(cINI.Find(CmdArgs(1), "CNN", "", False))
                cINI.Change("MELLAFEN", "CNN", cINI.Find(CmdArgs(1), "CNN", "", False))
                cINI.Change("MELLAFEN", "WAN", cINI.Find(CmdArgs(1), "WAN", "", False))
                cINI.Change("MELLAFEN", "GETLATEST", cINI.Find(CmdArgs(1), "GETLATEST", "", False))
            End If
        End If

        ' Without a -u= argument, the user saved by the last StartSystem is pre-filled.
        If UserID = "" Then
            Ret = cINI.Find("MELLAFEN", "LASTUSER", "", False)
            If Ret <> "NOT FOUND" Then
                UserID = Ret
            End If
        End If

        ' Find returns the connection string with its password already decrypted.
        gCNNStr = cINI.Find("MELLAFEN", "CNN", "", False)
        I = InStr(1, gCNNStr, "server=", CompareMethod.Text)
        ' Appending ";" lets the last key end at the end of the string, and matching ignores case.
        ' Example: "Server=abc;Database=xyz" gives gServer "abc" (start 8, length 11 - 1 - 7) and
        ' gDatabase "xyz".
        I1 = InStr(I + 1, gCNNStr & ";", ";")

        If I > 0 Then gServer = Mid$(gCNNStr, I + 7, I1 - I - 7)
        I = InStr(1, gCNNStr, "database=", CompareMethod.Text)
        I1 = InStr(I + 1, gCNNStr & ";", ";")
        If I > 0 Then gDatabase = Mid$(gCNNStr, I + 9, I1 - I - 9)
    End Sub

    Private Sub timWait_Tick(sender As System.Object, e As System.EventArgs) Handles timWait.Tick
        ' Static countdown: the first tick shows "Waiting 1 secs", and the second hands over to
        ' timConnect.
        Static t As Integer = 2
        t = t - 1
        If t > 0 Then
            lblWait.Text = "Waiting " & t & " secs since last attempt was not successful"
        Else
            timWait.Enabled = False
            lblWait.Visible = False
            timConnect.Enabled = True
        End If
    End Sub

    Private Sub timConnect_Tick(sender As System.Object, e As System.EventArgs) Handles timConnect.Tick
        timConnect.Enabled = False
        pbIni.Image = pbOK.Image

        pbConnect.Visible = True
        Application.DoEvents()

        ' The connection, config values and audit log must exist before timGetLatest queries users
        ' and locations.
        CN_Connect()

        GetConfigs()
        cAuditLog = New clsAuditLog(cCN.gCNNStr)

        If XNetClient <> "" Then
            'dont show change password if migration to XNet is in effect.
            lblChangePassword.Visible = False
        End If

        timGetLatest.Enabled = True
    End Sub


    Private Sub GetConfigs()
        Dim Ds As DataSet
        Dim Dr As DataRow

        ' When a type appears in more than one row, the last row read wins.
        Ds = cCN.Open("SELECT * FROM Config WHERE Type IN ('SECURITYPASSLOCKOUT', 'XNETCLIENT', 'XNETCLIENTSECRET', 'NAVNETID')", 60)

        If Ds.Tables(0).Rows.Count > 0 Then
            For Each Dr In Ds.Tables(0).Rows
                If UCase(Dr("Type")) = "SECURITYPASSLOCKOUT" Then
                    ' A non-numeric lockout value leaves PasswordLockout at 0, which turns locking
                    ' off.
                    If IsNumeric(Dr("Value")) Then
                        PasswordLockout = Dr("Value")
                    End If
                ElseIf UCase(Dr("Type")) = "NAVNETID" Then
                    NavNetID = Dr("Value")
                ElseIf UCase(Dr("Type")) = "XNETCLIENT" Then
                    XNetClient = Dr("Value")
                ElseIf UCase(Dr("Type")) = "XNETCLIENTSECRET" Then
                    XNetClientSecret = Dr("Value")
                End If
            Next
        End If
    End Sub

    Private Sub timGetLatest_Tick(sender As System.Object, e As System.EventArgs) Handles timGetLatest.Tick
        timGetLatest.Enabled = False
        pbConnect.Image = pbOK.Image
        pbGetLatest.Visible = True
        txtUserID.Text = UserID

        ' Sets gEnvironment for the pre-filled user before the update check.
        Environment_Set(UserID)
        cmbLocation_Build()

        ' Unless GETLATEST is NO, the executable is updated first; a failed update closes the form
        ' through timClose.
        If cINI.Find("MELLAFEN", "GETLATEST", "", False) <> "NO" Then
            MMStatus = New Label
            If Not MMGetLatest(Application.StartupPath & "\", "BelriVel.exe", "EXE") Then
                timClose.Enabled = True
                Exit Sub
            End If
        End If

        txtPassword.Text = Password
        ' Automatic sign-in runs only when both values were supplied. An empty lblStatus
        ' afterwards means no failure message was set, so the sign-on panel stays hidden.
        If UserID <> "" And Password <> "" Then
            cmdSignIn_Click(Nothing, Nothing)
            If lblStatus.Text = "" Then Exit Sub
        End If
        pnlConnect.Visible = False
        pnlSignOn.Visible = True

        timFocus.Enabled = True
    End Sub


    Private Sub CN_Connect()
        Dim I As Integer
        Dim I1 As Integer
        Dim S As String

        I = InStr(gCNNStr, "server=")
        If I > 0 Then
            ' Unlike INI_Build, this match is case-sensitive and needs a ";" after the server name
            ' before lblSystem is set.
            I1 = InStr(I, gCNNStr, ";")
            If I1 > 0 Then
                S = Mid$(gCNNStr, I + 7, I1 - I - 7)
                lblSystem.Text = S
            End If
        End If
        cCN = New clsCN(gCNNStr)
    End Sub

    Private Sub Environment_Set(pUser As String)
        Dim Ds As DataSet

        ' Single quotes in the user id are doubled before it is placed in the SQL text.
        Ds = cCN.Open("SELECT * FROM SecUser WHERE UserID = '" & Replace(pUser, "'", "''") & "'", 60)
        If Ds.Tables(0).Rows.Count = 0 Then
            gEnvironment = "PRODUCTION"
        Else
            gEnvironment = Ds.Tables(0).Rows(0).Item("BinPath")
            ' No SecUser row, an empty BinPath and "*DEFAULT" all select PRODUCTION.
            If gEnvironment = "*DEFAULT" Or gEnvironment = "" Then
                gEnvironment = "PRODUCTION"
            End If
        End If
    End Sub

    Private Sub timFocus_Tick(sender As System.Object, e As System.EventArgs) Handles timFocus.Tick
        timFocus.Enabled = False
        If txtUserID.Text = "" Then
            txtUserID.Focus()
        Else
            txtPassword.Focus()
        End If
    End Sub

    Private Sub cmbLocation_Build()
        Dim Ds As DataSet
        Dim Dr As DataRow
        Dim DefaultLocation As String
        On Error GoTo ErrorRtn
        Ds = cCN.Open("Select * FROM LocationMst", 60)
        cmbLocation.Items.Clear()
        cmbLocation.Items.Add("*ANY")
        For Each Dr In Ds.Tables(0).Rows
            ' DefaultLocation starts as Nothing, which equals "", so the first row is taken and
            ' any later row flagged Y replaces it; the last Y row wins. "*ANY" is always the first
            ' item, and with no rows nothing is selected.
            If Dr("DefaultLocation") = "Y" Or DefaultLocation = "" Then
                DefaultLocation = Dr("Name")
            End If
            cmbLocation.Items.Add(Dr("Name"))
        Next
        cmbLocation.Text = DefaultLocation

        Exit Sub

ErrorRtn:
        cErrCtl.ErrorEvent("")
        Select Case cErrCtl.gRTN
            Case "RETRY"
                Resume
            Case "IGNORE"
                ' IGNORE resumes at the statement after the one that failed instead of leaving the
                ' method.
                Resume Next
            Case Else
                Application.ExitThread()
        End Select
    End Sub

    Public Sub cmdSignIn_Click(sender As System.Object, e As System.EventArgs) Handles cmdSignIn.Click
        Static SignInCounts As New Dictionary(Of String, Integer) 'the tries count for each user, whatever names come between
        Dim SignInAttempts As Integer
        Dim Ds As DataSet
        Dim Dr As DataRow
        Dim S As String = ""
        Dim result As XNetSimple.XNetSimpleLoginManager.HttpResponseModel = Nothing
        Dim token As XNetSimple.XNetSimpleLoginManager.TokenModel = Nothing
        Dim RunLocalAuth As Boolean = True


        On Error GoTo ErrorRtn

        Me.Cursor = Cursors.WaitCursor
        ' Keys are upper-cased, so case variants of an id share one counter. The count rises
        ' before any check: with a lockout of 3, the third try for that id in this run locks the
        ' account if its password is wrong.
        SignInCounts.TryGetValue(UCase(txtUserID.Text), SignInAttempts)
        SignInAttempts = SignInAttempts + 1
        SignInCounts(UCase(txtUserID.Text)) = SignInAttempts
        ' Only ACTIVE users are found; inactive and unknown ids both get "Invalid UserName".
        Ds = cCN.Open("SELECT * FROM SecUser WHERE UserID = '" & Replace(txtUserID.Text, "'", "''") & "' AND Status = 'ACTIVE'", 60)
        If Ds.Tables(0).Rows.Count > 0 Then
            Dr = Ds.Tables(0).Rows(0)
            If Dr("Locked") = "Y" Then
                lblStatus.Text = "User " & txtUserID.Text & " is locked."
                GoTo CleanUp
            End If

            'check password
            'use xnet if configured.  
            'when true = migration to xnet login mgr, then if XNetClient blank, skip
            'if user's xnetuser is 0, skip checking login mgrs (for now)
            If XNetClient <> "" AndAlso Dr("XNetUserId") <> 0 Then
                ' XNet decides unless a later branch hands the decision back to the local password
                ' check.
                RunLocalAuth = False

                XNetLogin = New XNetSimpleLoginManager("https://login.example/signin")
                ' NavNetID is sent as the location id, and the service address is fixed here.
                result = XNetLogin.AuthenticateUser(XNetClient, XNetClientSecret, txtUserID.Text, txtPassword.Text, NavNetID)

                'handle xnet service unavailable
                'then drop thru and login vs lorlevo db
                If result IsNot Nothing Then
                    ' Unreachable service: the local password check decides instead.
                    If result.StatusCode = Net.HttpStatusCode.ServiceUnavailable Then

                        RunLocalAuth = True
                    Else
                        'handle non 200s thru 299s

                        If result.StatusCode <> Net.HttpStatusCode.OK Then

                            If result.ResponseModel.Message = "User does not exist" Then
                                'first time logins
                                'User does not exist - try login against LORLEVO Server directly.
                                RunLocalAuth = True
                            Else

                                If result.ResponseModel.Message = "Location not valid for user" Then
                                    'these messages are coming from the login mgr
                                    RunLocalAuth = True
                                Else
                                    'xnet has valid user and parameters and password is wrong,
                                    'warn user
                                    lblStatus.Text = result.ResponseModel.Message & " - XNet"
                                    GoTo CleanUp
                                End If
                            End If
                        Else
                            ' The OK answer's model is kept as the token for the password-change
                            ' form.
                            token = result.ResponseModel
                            ' Copies the password XNet just accepted into the local encrypted
                            ' password, so a later fallback to local checking accepts the same
                            ' password.
                            UpdateLocalPassword()
                            RunLocalAuth = False

                        End If
                    End If
                Else
                    RunLocalAuth = True 'no answer from XNet: the local password decides
                End If

            End If

            If RunLocalAuth Then
                ' Both sides are upper-cased, so local passwords are not case-sensitive.
                If Not IsDBNull(Dr("PasswordEncrypted")) Then
                    If UCase(txtPassword.Text) <> UCase(cEncryption.Decrypt(Dr("PasswordEncrypted"), "")) Then
                        ' Reaching the lockout count with a wrong password sets Locked = Y;
                        ' earlier failures only show a message.
                        If PasswordLockout > 0 And SignInAttempts >= PasswordLockout Then
                            cCN.Execute("UPDATE SecUser SET Locked = 'Y' WHERE UserID = '" & Replace(txtUserID.Text, "'", "''") & "'")
                            lblStatus.Text = "User " & txtUserID.Text & " has been locked."
                            GoTo CleanUp
                        Else
                            lblStatus.Text = "Invalid password for UserID."
                            GoTo CleanUp
                        End If
                    End If
                Else
                    ' A user with no stored password signs in only with an empty password box.
                    If txtPassword.Text <> "" Then
                        If PasswordLockout > 0 And SignInAttempts >= PasswordLockout Then
                            cCN.Execute("UPDATE SecUser SET Locked = 'Y' WHERE UserID = '" & Replace(txtUserID.Text, "'", "''") & "'")
                            lblStatus.Text = "User " & txtUserID.Text & " has been locked."
                            GoTo CleanUp
                        Else
                            lblStatus.Text = "Invalid password for UserID."
                            GoTo CleanUp
                        End If
                    End If
                End If
            End If


            Ds = cCN.Open("SELECT * FROM Config WHERE Type = 'SECURITYPASSEXPIRE'", 60)
            If Ds.Tables(0).Rows.Count > 0 Then
                S = Ds.Tables(0).Rows(0).Item("Value")
            End If
            ' Expiry age in days; a missing or non-numeric config value falls back to 30.
            If Not IsNumeric(S) Then S = "30"
            If Not FlgIgnorePasswordChange Then
                ' An expired password opens frmPasswordChange with the XNet manager and token,
                ' where the token is Nothing unless XNet answered OK. The method then returns
                ' without starting the system or writing an audit entry.
                If Now.Subtract(Dr("PWLastChanged")).TotalDays > S Then
                    MsgBox("Password has expired and must be changed.")
                    Dim cPwd As New frmPasswordChange("")
                    cPwd.gUserID = txtUserID.Text
                    cPwd.gXNetUserId = Dr("XNetUserId")
                    cPwd.XNetLogin = XNetLogin
                    cPwd.XNetToken = token
                    cPwd.Show()
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If
            End If


        Else
            lblStatus.Text = "Invalid UserName"
            txtUserID.Focus()
            GoTo CleanUp
        End If

        ' Re-reads the environment for the id actually typed, which may differ from the pre-filled
        ' one.
        Environment_Set(txtUserID.Text)

        StartSystem(txtUserID.Text, txtPassword.Text, cmbLocation.Text)
        Me.Hide()
        Me.Cursor = Cursors.Default

        cAuditLog.AuditLog_Add("LOGIN", "UserID=" & txtUserID.Text, "", "", txtUserID.Text, "LOGIN", "")
        Exit Sub
CleanUp:
        ' Failed sign-ins are logged with the status message wrapped in a DataSet-style XML
        ' fragment.
        cAuditLog.AuditLog_Add("LOGIN", "UserID=" & Trim(Replace(txtUserID.Text, "'", "''")), "", "<NewDataSet><Table><Error>" & lblStatus.Text & "</Error></Table></NewDataSet>", Trim(Replace(txtUserID.Text, "'", "''")), "LOGIN_FAILED", "")
        Me.Cursor = Cursors.Default
        Exit Sub

ErrorRtn:
        cErrCtl.ErrorEvent("BelriVel\cmdSignIn_Click\Error " & Err.Number & "-" & Err.Description)
        Select Case cErrCtl.gRTN
            Case "RETRY"
                Resume
            Case "IGNORE"
                ' IGNORE continues with the statement after the one that failed.
                Resume Next
            Case Else
                Application.ExitThread()
        End Select
    End Sub

    ''' <summary>
    ''' Parameterised update of the local password. Any database error is swallowed and the old
    ''' local password stays, and the connection is closed and disposed either way.
    ''' </summary>
    Private Sub UpdateLocalPassword()
        Dim sqlConnection1 As New SqlClient.SqlConnection(cCN.gCNNStr)
        Dim stm As String = "UPDATE SecUser SET PasswordEncrypted = @password WHERE UserID = @userid"
        Dim cmd As New SqlClient.SqlCommand(stm, sqlConnection1)
        cmd.Parameters.AddWithValue("@password", cEncryption.Encrypt(txtPassword.Text, ""))
        cmd.Parameters.AddWithValue("@userid", txtUserID.Text)


        Try

            sqlConnection1.Open()
            cmd.ExecuteNonQuery()

        Catch ex As Exception

        Finally
            sqlConnection1.Close()
            sqlConnection1.Dispose()
        End Try

    End Sub

    Private Sub StartSystem(pUserID As String, pPassword As String, pLocation As String)
        Dim NavApp As Object
        Dim DLL As System.Reflection.Assembly
        Dim NavType As Type
        Dim Method As System.Reflection.MethodInfo
        Dim args(1) As Object
        Dim fsargs(3) As Object
        On Error GoTo ErrorRtn
        MMStatus = lblStatus
        ' With GETLATEST set to NO, the DLL is taken from gBinPath as it is.
        If cINI.Find("MELLAFEN", "GETLATEST", "", False) <> "NO" Then
            MMGetLatest(gBinPath, "SMXNAV", "DLL")
        Else
            gLocalFilePath = gBinPath & "SMXNAV.dLL"
        End If

        ' Startup is marked successful and the user remembered before the DLL is loaded, so a
        ' failure inside SMXNAV does not trigger the wait on the next start.
        cINI.Change("MELLAFEN", "LASTSTARTUPSUCESSFUL", "TRUE")
        cINI.Change("MELLAFEN", "LASTUSER", pUserID)
        cINI.Save("")

        ' Loads SMXNAV by reflection and constructs SMXNAV.SMXNAV with this form and True. It then
        ' calls BELRIVEL_SIGNON with the upper-cased user id, the password and the location text.
        DLL = System.Reflection.Assembly.LoadFrom(gLocalFilePath)
        NavType = DLL.GetType("SMXNAV.SMXNAV")
        Method = NavType.GetMethod("BELRIVEL_SIGNON")

        args(0) = Me
        args(1) = True
        NavApp = Activator.CreateInstance(NavType, args)

        fsargs(0) = UCase(pUserID)
        fsargs(1) = pPassword
        fsargs(2) = pLocation
        Method.Invoke(NavApp, fsargs)

        Exit Sub

ErrorRtn:
        cErrCtl.ErrorEvent("BelriVel\frmMain\StartSystem\Error " & Err.Number & "-" & Err.Description)
        Select Case cErrCtl.gRTN
            Case "RETRY"
                Resume
            Case "IGNORE"
                Resume Next
            Case Else
                Application.ExitThread()
        End Select
    End Sub

    ''' <summary>
    ''' Opened without an XNet manager or token; timConnect hides this link when XNet sign-in is
    ''' configured.
    ''' </summary>
    Private Sub lblChangePassword_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblChangePassword.LinkClicked
        Dim cPwd As New frmPasswordChange("")
        cPwd.gUserID = txtUserID.Text
        cPwd.Show()
    End Sub

    Private Sub cmdConfig_Click(sender As System.Object, e As System.EventArgs) Handles cmdConfig.Click
        ' Stopping timWait here means the connection chain does not resume on its own while
        ' diagnostics are open.
        timWait.Enabled = False
        lblWait.Visible = False
        pbIni.Visible = False
        cmdConnect.Visible = True
        Dim diag As New frmDiagnostic()
        diag.Show()
    End Sub

    Private Sub txtUserID_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtUserID.TextChanged

    End Sub

    Private Sub txtUserID_KeyUp(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles txtUserID.KeyUp
        ' Enter in either box signs in.
        If e.KeyCode = Keys.Enter Then
            Call cmdSignIn_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Enabled when the executable update fails.
    ''' </summary>
    Private Sub timClose_Tick(sender As System.Object, e As System.EventArgs) Handles timClose.Tick
        Me.Close()
    End Sub

    Private Sub txtPassword_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtPassword.TextChanged

    End Sub

    Private Sub txtPassword_KeyUp(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles txtPassword.KeyUp
        If e.KeyCode = Keys.Enter Then
            Call cmdSignIn_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub cmdConnect_Click(sender As System.Object, e As System.EventArgs) Handles cmdConnect.Click
    End Sub
End Class
