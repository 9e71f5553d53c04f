Imports System.Net
Imports System.Threading
Imports System.Data.SqlClient

''' <summary>
''' Runs sign-on as a chain of one-shot timers: Load starts timIni, which loads the INI and goes to
''' timConnect (or through the timWait delay first), then timGetLatest, which either relaunches a
''' newer executable through timClose or shows the sign-on tab through timFocus. cmdSignIn_Click
''' checks the SecUser row, tries XNetSimpleLoginManager when configured, and falls back to the
''' encrypted local password with lockout and expiry rules. On success StartSystem loads the SMXNAV
''' assembly by reflection. State is shared through globals such as cINI, cCN, gCNNStr, gEnvironment
''' and gBinPath, and through the INI flag LASTSTARTUPSUCESSFUL.
''' </summary>
Public Class frmMain2
    ''' <summary>
    ''' Set from a "-u=" command-line argument, or else from the INI key LASTUSER. timClose reuses
    ''' it when it relaunches the program.
    ''' </summary>
    Private UserID As String
    ''' <summary>
    ''' Set only from a "-p=" command-line argument; otherwise it stays Nothing, and timGetLatest
    ''' will not try an automatic sign-in.
    ''' </summary>
    Private Password As String
    ''' <summary>
    ''' Filled from Config SECURITYPASSLOCKOUT. It stays 0 when the row is missing or not numeric,
    ''' and 0 turns locking off because every lock test needs a value above 0.
    ''' </summary>
    Private PasswordLockout As Integer
    ''' <summary>
    ''' Left empty when Config has no XNETCLIENT row, and then remote authentication is never tried.
    ''' </summary>
    Private XNetClient As String = ""
    Private XNetClientSecret As String = ""
    Private NavNetID As String = ""
    ''' <summary>
    ''' Created fresh on each remote sign-in attempt and on each change-password request, then
    ''' handed to frmPasswordChange.
    ''' </summary>
    Private XNetLogin As Global.BelriVel.XNetSimple.XNetSimpleLoginManager

    Private cAuditLog As clsAuditLog
    ''' <summary>
    ''' When True, sign-in skips the password-expiry check.
    ''' </summary>
    Public FlgIgnorePasswordChange As Boolean = False

    ''' <summary>
    ''' Last write time of the running executable. It appears in the title bar and is compared to
    ''' the Programs table to decide whether a newer build must be fetched.
    ''' </summary>
    Private gExeDateTime As DateTime
    Private Sub frmMain2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Stores this instance in cFrmMain2.
        cFrmMain2 = Me
        lblStatus.Text = ""

        cmdConfig.BringToFront()

        gExeDateTime = System.IO.File.GetLastWriteTime(Application.ExecutablePath)
        ' The "hh" pattern is the 12-hour field and has no AM/PM marker.
        Me.Text = Me.Text & " " & Format(gExeDateTime, "MM/dd/yy hh:mm")

        Me.Top = (Screen.PrimaryScreen.WorkingArea.Height - Me.Height) / 2
        Me.Left = (Screen.PrimaryScreen.WorkingArea.Width - Me.Width) / 2
        Me.TabControl1.Dock = DockStyle.None
        Me.TabControl1.Size = New System.Drawing.Size(658, 378)
        Me.TabControl1.Left = -4
        Me.TabControl1.Top = -24

        With Me.txtUserID
            .BackColor = Color.White
            .BorderSize = 1
            .Icon = Me.ImageList1.Images(3)
            .GhostText = "Username"
            .GhostTextColor = Color.FromArgb(180, 180, 180)
        End With
        With Me.txtPassword
            .BackColor = Color.White
            .BorderSize = 1
            .Icon = Me.ImageList1.Images(4)
            .PasswordChar = "•"
            .GhostText = "Password"
            .GhostTextColor = Color.FromArgb(180, 180, 180)
        End With

        With Me.cmbLocation
            .BackColor = Color.White
            .BorderSize = 1
            .Icon = Me.ImageList1.Images(2)
            .ComboBox1.DropDownStyle = ComboBoxStyle.DropDownList
        End With

        ' The startup work runs from a timer so the form can paint first; the INI load may block
        ' for several seconds.
        Me.timIni.Enabled = True

    End Sub

    Private Sub timIni_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles timIni.Tick
        ' Each timer disables itself first, so its tick runs once and the next stage starts only
        ' when enabled.
        timIni.Enabled = False
        Me.pbIni.Visible = True
        ' DoEvents lets the progress image repaint before INI_Build blocks.
        System.Windows.Forms.Application.DoEvents()
        INI_Build()


        ' The flag is written FALSE before connecting and set TRUE only in StartSystem. A FALSE
        ' here means the last run never reached StartSystem, so the connect is delayed. A missing
        ' key returns "NOT FOUND" and takes the normal path.
        If cINI.Find("MELLAFEN", "LASTSTARTUPSUCESSFUL", "", False) = "FALSE" Then
            lblWait.Visible = True
            timWait.Enabled = True
        Else
            ' Saved at once so that a crash during the connect leaves FALSE on disk for the next
            ' start.
            cINI.Change("MELLAFEN", "LASTSTARTUPSUCESSFUL", "FALSE")
            cINI.Save("")
            timConnect.Enabled = True
        End If

    End Sub
    ''' <summary>
    ''' Loads the INI with retries, applies the bin path, reads credentials or a section name from
    ''' the command line, and pulls server and database names out of the connection string.
    ''' </summary>
    Private Sub INI_Build()
        Dim bln As Boolean
        Dim intCnt As Integer
        Dim pBinPath, pLocal, strMultiSession As String
        Dim flgMultiSession As Boolean = False

        Dim arrArgs() As String
        Dim intStart As Integer
        Dim intEnd As Integer
        Dim flgUserPass As Boolean = False

        cErrCtl.gMode = ""

        gNavPath = Application.StartupPath & "\"

        arrArgs = System.Environment.GetCommandLineArgs()

        ' intCnt runs from 0 to 10, giving up to 11 load attempts with a one-second sleep after
        ' each failure, about 11 s before giving up.
        Do While bln = False
            If intCnt > 10 Then Exit Do
            bln = cINI.LoadFile(gNavPath & "Mellafen.INI", False)
            If bln Then Exit Do
            intCnt += 1
            Thread.Sleep(1000)
        Loop

        If bln = False Then
            MsgBox("Unable to load Mellafen.ini", MsgBoxStyle.Critical, "Mellafen Clinical Navigator")
            Application.Exit()
            Exit Sub
        End If

        pBinPath = cINI.Find("MELLAFEN", "LOCALBIN", "", False)
        ' cINI.Find returns "NOT FOUND" for a missing key; gBinPath then keeps its earlier value.
        If pBinPath <> "NOT FOUND" Then
            gBinPath = pBinPath

            If IO.Directory.Exists(gBinPath) = False Then IO.Directory.CreateDirectory(gBinPath)
        End If

        strMultiSession = cINI.Find("MELLAFEN", "MULTISESSION", "", False)
        If strMultiSession = "YES" Then
            flgMultiSession = True

        End If

        ' Element 0 is the executable path. Exactly two extra arguments may be "-u=NAME -p=PASS".
        ' The user takes only the text between the first and second "=", while the password takes
        ' everything after the first "=": "-p=a=b" gives "a=b", but "-u=x=y" gives "x".
        If UBound(arrArgs) > 0 Then
            If arrArgs.Length = 3 Then
                If InStr(arrArgs(1), "-u=") > 0 Then
                    UserID = Split(arrArgs(1), "=")(1)
                    flgUserPass = True
                End If
                If InStr(arrArgs(2), "-p=") > 0 Then
                    Password = Mid(arrArgs(2), InStr(arrArgs(2), "=") + 1)
                End If

            End If

            ' Without "-u=", argument 1 is read as an INI section name. Its CNN, WAN and GETLATEST
            ' values are copied into the main section and reach disk at the next cINI.Save.
            If Not flgUserPass Then
                flgMultiSession = True
                ' CN_Connect later builds a new cCN from gCNNStr, which is read below after this
                ' copy, so both use the same string.
                cCN = New clsCN(cINI.Find(arrArgs(1), "CNN", "", False))
                cINI.Change("MELLAFEN", "CNN", cINI.Find(arrArgs(1), "CNN", "", False))
                cINI.Change("MELLAFEN", "WAN", cINI.Find(arrArgs(1), "WAN", "", False))
                cINI.Change("MELLAFEN", "GETLATEST", cINI.Find(arrArgs(1), "GETLATEST", "", False))
            End If
        End If

        ' UserID is Nothing when no "-u=" was given, and Nothing compares equal to "".
        If UserID = "" Then
            pLocal = cINI.Find("MELLAFEN", "LASTUSER", "", False)
            If pLocal <> "NOT FOUND" Then
                UserID = pLocal
            End If
        End If

        gCNNStr = cINI.Find("MELLAFEN", "CNN", "", False)

        ' The match ignores case, and the ";" appended to the string closes a value at the end.
        ' Example "Server=DB1;Database=Nav": intStart=1 and intEnd=11, so Mid(s, 8, 3) gives
        ' "DB1". For the database, intStart=12 and the appended ";" lands at 24, so Mid(s, 21, 3)
        ' gives "Nav".
        intStart = InStr(1, gCNNStr, "server=", CompareMethod.Text)
        intEnd = InStr(intStart + 1, gCNNStr & ";", ";")

        If intStart > 0 Then gServer = Mid(gCNNStr, intStart + 7, intEnd - intStart - 7)
        intStart = InStr(1, gCNNStr, "database=", CompareMethod.Text)
        intEnd = InStr(intStart + 1, gCNNStr & ";", ";")
        If intStart > 0 Then gDatabase = Mid(gCNNStr, intStart + 9, intEnd - intStart - 9)


    End Sub
    Private Sub timWait_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles timWait.Tick
        ' Static, so the count survives between ticks. The first tick shows 1, and the second
        ' reaches 0 and starts timConnect.
        Static intCnt As Integer = 2
        intCnt = intCnt - 1
        If intCnt > 0 Then
            lblWait.Text = "Waiting " & intCnt & " secs since last attempt was not successful"
        Else
            timWait.Enabled = False
            lblWait.Visible = False
            timConnect.Enabled = True
        End If

    End Sub

    Private Sub timConnect_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles timConnect.Tick
        timConnect.Enabled = False
        Me.pbIni.Image = Me.pbOK.Image
        Me.pbConnect.Visible = True
        System.Windows.Forms.Application.DoEvents()


        ' The order matters: GetConfigs and the audit log both need the cCN built by CN_Connect.
        CN_Connect()
        GetConfigs()
        cAuditLog = New clsAuditLog(cCN.gCNNStr)

        timGetLatest.Enabled = True
    End Sub
    Private Sub GetConfigs()
        Dim ds As DataSet
        Dim dr As DataRow
        ' One query fetches all four settings. Rows that are missing leave the field defaults, and
        ' Type is upper-cased so any letter case matches.
        ds = cCN.Open("SELECT * FROM Config WHERE Type IN ('SECURITYPASSLOCKOUT', 'XNETCLIENT', 'XNETCLIENTSECRET', 'NAVNETID')", 60)

        If ds.Tables(0).Rows.Count > 0 Then
            For Each dr In ds.Tables(0).Rows
                Select Case UCase(dr!Type)
                    Case "SECURITYPASSLOCKOUT"
                        If IsNumeric(dr!Value) Then PasswordLockout = dr!Value

                    Case "NAVNETID"
                        NavNetID = dr!Value

                    Case "XNETCLIENT"
                        XNetClient = dr!Value

                    Case "XNETCLIENTSECRET"
                        XNetClientSecret = dr!Value

                End Select
            Next
        End If
    End Sub
    Private Sub timGetLatest_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles timGetLatest.Tick
        timGetLatest.Enabled = False
        Me.pbConnect.Image = Me.pbOK.Image
        Me.pbGetLatest.Visible = True
        ' Must run before cmbLocation_Build, which reads the user from txtUserID.Text.
        Me.txtUserID.Text = UserID

        ' gEnvironment has to be set before the Programs query below, which filters on it.
        Environment_Set(UserID)
        cmbLocation_Build()

        ' Only "NO" skips the version check; a missing key ("NOT FOUND") still runs it.
        If cINI.Find("MELLAFEN", "GETLATEST", "", False) <> "NO" Then


            ' MMStatus gets a Label that is not placed on this form; StartSystem later points it
            ' at lblStatus.
            MMStatus = New Label
            Dim rstBelriVel As DataSet
            Dim rrBelriVel As DataRow
            Dim pDateTime As DateTime
            rstBelriVel = cCN.Open("SELECT Datetime FROM Programs WHERE  Environment = '" & Replace(gEnvironment, "'", "''") & "' AND ProgramName = 'BelriVel.exe' and STATUS = 'ACTIVE'", 60)
            If rstBelriVel.Tables(0).Rows.Count = 0 Then
                MsgBox("BelriVel.modMain : Unable to find BelriVel.exe")
                Return
            End If
            rrBelriVel = rstBelriVel.Tables(0).Rows(0)
            pDateTime = rrBelriVel!DateTime

            ' Both times are compared to the minute. If they differ, the newer executable is
            ' fetched and timClose relaunches the program, and this instance never shows the
            ' sign-on tab.
            If Format(pDateTime, "MM/dd/yy hh:mm") <> Format(gExeDateTime, "MM/dd/yy hh:mm") Then
                MMGetLatest(Application.StartupPath & "\", "BelriVel.exe", "EXE")
                timClose.Enabled = True

                Return
            End If
        End If

        Me.txtPassword.Text = Password

        ' This is an automatic sign-in from command-line credentials. An empty lblStatus
        ' afterwards means no failure message was set, so the sign-on tab is not shown.
        If Me.UserID <> "" And Me.Password <> "" Then
            cmdSignIn_Click(Nothing, Nothing)
            If lblStatus.Text = "" Then
                Return
            End If
        End If

        Me.TabControl1.SelectedTab = Me.tabSignOn
        timFocus.Enabled = True
    End Sub
    ''' <summary>
    ''' Shows the server name from the connection string. A ";" must follow the value, or the label
    ''' stays hidden.
    ''' </summary>
    Private Sub CN_Connect()
        Dim intStart, intEnd As Integer
        Dim strSystem As String

        intStart = InStr(gCNNStr, "server=")
        If intStart > 0 Then
            intEnd = InStr(intStart, gCNNStr, ";")
            If intEnd > 0 Then
                strSystem = Mid(gCNNStr, intStart + 7, intEnd - intStart - 7)
                lblSystem.Text = strSystem
                lblSystem.Visible = True
            End If
        End If

        cCN = New clsCN(gCNNStr)

    End Sub

    ''' <summary>
    ''' Uses SecUser.BinPath as the environment name. An unknown user, "*DEFAULT" or an empty value
    ''' all give "PRODUCTION". It runs at startup for the saved user and again after a successful
    ''' sign-in for the typed user.
    ''' </summary>
    Private Sub Environment_Set(ByVal pUser As String)
        Dim rs As DataSet
        Dim rr As DataRow


        rs = cCN.Open("SELECT * FROM SecUser WHERE UserID = '" & Replace(pUser, "'", "''") & "'", 60)
        If rs.Tables(0).Rows.Count = 0 Then
            gEnvironment = "PRODUCTION"
        Else
            rr = rs.Tables(0).Rows(0)
            gEnvironment = rr!BinPath
            If gEnvironment = "*DEFAULT" Or gEnvironment = "" Then
                gEnvironment = "PRODUCTION"
            End If

        End If

    End Sub

    ''' <summary>
    ''' Runs after the tab switch, so focus lands on the visible box: the user box if empty,
    ''' otherwise the password box.
    ''' </summary>
    Private Sub timFocus_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles timFocus.Tick
        timFocus.Enabled = False
        If txtUserID.Text = "" Then
            txtUserID.Focus()
            txtUserID.CustomPaint()
        Else
            txtPassword.Focus()
            txtPassword.CustomPaint()
        End If
    End Sub

    ''' <summary>
    ''' Fills the location list with "*ANY" plus every LocationMst name. It preselects the user's
    ''' SecUser location, or else a default location.
    ''' </summary>
    Private Sub cmbLocation_Build()
        Dim rr As DataRow
        Dim strName As String
        Dim defLocation As String
        Dim location As String

        ' cErrCtl.ErrorEvent sets gRTN. "RETRY" re-runs the failing statement, "IGNORE" continues
        ' with the next statement, and any other value ends the UI thread. StartSystem and
        ' cmdSignIn_Click use the same scheme.
        On Error GoTo ErrorHandler


        location = cCN.ExecuteScalar("SELECT Location FROM SecUser WHERE UserID = '" & Replace(txtUserID.Text, "'", "''") & "'")


        Dim rs As DataSet = cCN.Open("Select * FROM LocationMst", 60)

        cmbLocation.ComboBox1.Items.Clear()
        cmbLocation.ComboBox1.Items.Add("*ANY")

        For Each rr In rs.Tables(0).Rows
            ' defLocation starts as Nothing, which equals "", so the first row is taken and each
            ' later "Y" row replaces it. For rows A(N), B(Y), C(N), D(Y) the default is D; with no
            ' "Y" rows it is A.
            If rr!DefaultLocation = "Y" Or defLocation = "" Then
                defLocation = rr!Name
            End If
            cmbLocation.ComboBox1.Items.Add(rr!Name)

        Next

        If location <> "" Then
            cmbLocation.Text = location
        Else
            cmbLocation.Text = defLocation
        End If
        Exit Sub

ErrorHandler:
        cErrCtl.ErrorEvent("")
        Select Case cErrCtl.gRTN
            Case "RETRY"
                Resume
            Case "IGNORE"
                Resume Next
            Case Else
                System.Windows.Forms.Application.ExitThread()
        End Select
    End Sub

    ''' <summary>
    ''' Called by the button, by Enter in either text box, and by the automatic sign-in. Every
    ''' failure sets lblStatus and jumps to LoginFailed, which writes a LOGIN_FAILED audit entry and
    ''' enables the button again.
    ''' </summary>
    Public Sub cmdSignIn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSignIn.Click
        Static lngLoginAttempts As New Dictionary(Of String, Integer) 'the tries count for each user, whatever names come between
        Dim lngLoginAttempt As Integer
        Dim rs As DataSet
        Dim rr As DataRow


        Dim strDays As String = ""
        Dim response As Global.BelriVel.XNetSimple.XNetSimpleLoginManager.HttpResponseModel = Nothing
        Dim loginToken As Global.BelriVel.XNetSimple.XNetSimpleLoginManager.TokenModel = Nothing

        Dim flgRunLocalAuth As Boolean = True
     
        On Error GoTo ErrorHandler
        ' Disabled so the button cannot start a second attempt while this one runs; both exit
        ' paths enable it again.
        cmdSignIn.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        ' Keys are upper-cased, so "bob" and "BOB" share one count. Every attempt counts,
        ' successful ones included, and nothing here resets the count. With a lockout of 3, a
        ' wrong password on the third attempt locks the user.
        lngLoginAttempts.TryGetValue(UCase(txtUserID.Text), lngLoginAttempt)
        lngLoginAttempt = lngLoginAttempt + 1
        lngLoginAttempts(UCase(txtUserID.Text)) = lngLoginAttempt


        ' Only ACTIVE rows match, so an inactive user gets the same "Invalid UserName" as an
        ' unknown one.
        rs = cCN.Open("SELECT * FROM SecUser WHERE UserID = '" & Replace(txtUserID.Text, "'", "''") & "' AND Status = 'ACTIVE'", 60)

        If rs.Tables(0).Rows.Count > 0 Then
            rr = rs.Tables(0).Rows(0)


            ' Checked before any password test, so a locked user cannot sign in even with the
            ' right password.
            If rr!Locked = "Y" Then
                lblStatus.Text = "User " & txtUserID.Text & " is locked."
                GoTo LoginFailed
            End If

            ' Remote authentication needs both an XNETCLIENT setting and a nonzero XNetUserId. On
            ' 200 the token is kept and no local check is made. On 503, a "User does not exist"
            ' message or a "Location not valid for user" message, the local password decides. Any
            ' other message ends the attempt.
            If XNetClient <> "" And rr!XNetUserId <> 0 Then
                flgRunLocalAuth = False

                XNetLogin = New Global.BelriVel.XNetSimple.XNetSimpleLoginManager("https://login.example/auth")

                response = XNetLogin.AuthenticateUser(XNetClient, XNetClientSecret, txtUserID.Text, txtPassword.Text, NavNetID)


                If Not response Is Nothing Then

                    If response.StatusCode = HttpStatusCode.ServiceUnavailable Then
                        'cause user to try local password
                        flgRunLocalAuth = True

                    ElseIf response.StatusCode = HttpStatusCode.OK Then
                        loginToken = response.ResponseModel
                        ' Stores the password just accepted remotely as the local encrypted copy,
                        ' so a later local fallback accepts the same password.
                        UpdateLocalPassword()
                        flgRunLocalAuth = False
                    Else
                        If response.ResponseModel.Message = "User does not exist" Then
                            flgRunLocalAuth = True
                        ElseIf response.ResponseModel.Message = "Location not valid for user" Then
                            flgRunLocalAuth = True
                        Else
                            lblStatus.Text = response.ResponseModel.Message & " - XNet"

                            GoTo LoginFailed
                        End If
                    End If

                Else
                    flgRunLocalAuth = True 'no answer from XNet: the local password decides
                End If

            End If
            ' The local check compares the upper-cased strings, so letter case does not matter. A
            ' NULL stored password accepts only an empty entry. Lockout applies only on this local
            ' path.
            If flgRunLocalAuth Then
                If Not IsDBNull(rr!PasswordEncrypted) Then
                    If UCase(Me.txtPassword.Text) <> UCase(cEncryption.Decrypt(rr!PasswordEncrypted, "")) Then

                        If PasswordLockout > 0 And lngLoginAttempt >= PasswordLockout Then
                            cCN.Execute("UPDATE SecUser SET Locked = 'Y' WHERE UserID = '" & Replace(txtUserID.Text, "'", "''") & "'")
                            lblStatus.Text = "User " & txtUserID.Text & " has been locked."
                            GoTo LoginFailed

                        Else
                            lblStatus.Text = "Invalid password for UserID."
                            GoTo LoginFailed
                        End If
                    End If
                Else
                    If txtPassword.Text <> "" Then
                        If PasswordLockout > 0 And lngLoginAttempt >= PasswordLockout Then
                            cCN.Execute("UPDATE SecUser SET Locked = 'Y' WHERE UserID = '" & Replace(txtUserID.Text, "'", "''") & "'")
                            lblStatus.Text = "User " & txtUserID.Text & " has been locked."
                            GoTo LoginFailed
                        Else
                            lblStatus.Text = "Invalid password for UserID."
                            GoTo LoginFailed
                        End If

                    End If
                End If
            End If


            ' The password lifetime comes from Config SECURITYPASSEXPIRE and falls back to 30 days
            ' when the row is missing or not numeric.
            rs = cCN.Open("SELECT * FROM Config WHERE Type = 'SECURITYPASSEXPIRE'", 60)
            If rs.Tables(0).Rows.Count > 0 Then
                strDays = rs.Tables(0).Rows(0)!Value

            End If
            If Not IsNumeric(strDays) Then strDays = "30"

            '*** Required Change Password due to End-Of-Life for Password ****  

            If Not Me.FlgIgnorePasswordChange Then
                Dim dateDiff As TimeSpan = Now.Subtract(rr!PWLastChanged)
                ' TotalDays keeps fractions, so with a 30-day limit a password changed 30.5 days
                ' ago has already expired.
                If dateDiff.TotalDays > CInt(strDays) Then
                    ' loginToken is Nothing unless remote authentication succeeded.
                    Dim frm As New frmPasswordChange("Password has expired and must be changed.")
                    frm.gUserID = txtUserID.Text
                    frm.gXNetUserId = rr!XNetUserId
                    frm.XNetLogin = Me.XNetLogin
                    frm.XNetToken = loginToken
                    frm.ShowDialog()
                    ' A changed password returns here without StartSystem or an audit entry, so
                    ' this call does not complete the sign-in.
                    If frm.PasswordChanged = False Then
                        GoTo LoginFailed
                    Else
                        Return
                    End If

                End If
            End If

        Else
            lblStatus.Text = "Invalid UserName"
            Me.txtUserID.Focus()
            GoTo LoginFailed
        End If


        ' Runs again for the typed user, who may differ from the one set at startup.
        Call Environment_Set(Me.txtUserID.Text)
        '** Login Success **
        StartSystem(Me.txtUserID.Text, Me.txtPassword.Text, cmbLocation.Text)
        ' The form is hidden, not closed: StartSystem passed it to the SMXNAV constructor.
        Me.Hide()
        Me.Cursor = Cursors.Default
        Me.cmdSignIn.Enabled = True

        Me.cAuditLog.AuditLog_Add("LOGIN", "UserID=" & txtUserID.Text, "", "", txtUserID.Text, "LOGIN", "")


        Return
LoginFailed:


        ' The failure reason from lblStatus goes into the audit record as a small XML fragment.
        Me.cAuditLog.AuditLog_Add("LOGIN", "UserID=" & Trim(Replace(Me.txtUserID.Text, "'", "''")), "", "<NewDataSet><Table><Error>" & lblStatus.Text & "</Error></Table></NewDataSet>", Trim(Replace(Me.txtUserID.Text, "'", "''")), "LOGIN_FAILED", "")
        Me.Cursor = Cursors.Default
        Me.cmdSignIn.Enabled = True
        Exit Sub
ErrorHandler:
        cErrCtl.ErrorEvent("BelriVel\cmdSignIn_Click\Error " & Err.Number & "-" & Err.Description)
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
    ''' Writes the typed password, encrypted, through a parameterized update on its own connection.
    ''' Any exception is swallowed and sign-in carries on.
    ''' </summary>
    Private Sub UpdateLocalPassword()
        Dim cn As New SqlConnection(cCN.gCNNStr)

        Dim pQuery = "UPDATE SecUser SET PasswordEncrypted = @password WHERE UserID = @userid"
        Dim cmd As New SqlCommand(pQuery, cn)

        cmd.Parameters.AddWithValue("@password", cEncryption.Encrypt(Me.txtPassword.Text, ""))
        cmd.Parameters.AddWithValue("@userid", txtUserID.Text)

        Try
            cn.Open()
            cmd.ExecuteNonQuery()
        Catch ex As Exception

        Finally
            cn.Close()
            cn.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Gets the SMXNAV assembly, records the startup as successful and the last user, then creates
    ''' SMXNAV.SMXNAV and calls BELRIVEL_SIGNON by reflection.
    ''' </summary>
    Private Sub StartSystem(ByVal pUserID As String, ByVal pPassword As String, ByVal pLocation As String)
        Dim ocls As Object
        Dim arrPar(1) As Object
        Dim arrSign(3) As Object


        On Error GoTo ErrorHandler


        ' From here on, status text goes to the visible lblStatus.
        MMStatus = Me.lblStatus
        If cINI.Find("MELLAFEN", "GETLATEST", "", False) <> "NO" Then
            MMGetLatest(gBinPath, "SMXNAV", "DLL")
        Else
            gLocalFilePath = gBinPath & "SMXNAV.dLL"
        End If


        ' The INI is saved before the assembly is loaded, so a failure inside it still counts as a
        ' successful startup next time.
        cINI.Change("MELLAFEN", "LASTSTARTUPSUCESSFUL", "TRUE")
        cINI.Change("MELLAFEN", "LASTUSER", pUserID)
        cINI.Save("")

        Dim dll_assembly As System.Reflection.Assembly
        dll_assembly = System.Reflection.Assembly.LoadFrom(gLocalFilePath)

        Dim dll_type As Type

        dll_type = dll_assembly.GetType("SMXNAV.SMXNAV")

        Dim method_to_invoke As System.Reflection.MethodInfo
        method_to_invoke = dll_type.GetMethod("BELRIVEL_SIGNON")

        arrPar(0) = Me
        arrPar(1) = True
        ' arrPar(1) has two slots, so the constructor must take two arguments: this form and True.
        ocls = Activator.CreateInstance(dll_type, arrPar)

        ' arrSign(3) has four slots, and the fourth stays Nothing. Invoke needs a matching count,
        ' so BELRIVEL_SIGNON must take four parameters.
        arrSign(0) = UCase(pUserID)
        arrSign(1) = pPassword
        arrSign(2) = pLocation
        method_to_invoke.Invoke(ocls, arrSign)

        Exit Sub
ErrorHandler:
        cErrCtl.ErrorEvent("BelriVel\frmMain2\StartSystem\Error " & Err.Number & "-" & Err.Description)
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
    ''' Opens the password-change dialog for the typed user with the XNet settings. A login manager
    ''' is supplied only when XNETCLIENT is configured.
    ''' </summary>
    Private Sub cmdChangePassword_Clicked(sender As Object, e As EventArgs) Handles cmdChangePassword.Click
        Dim frm As New frmPasswordChange("")
        frm.gUserID = txtUserID.Text
        frm.XNetClient = XNetClient
        frm.XNetClientSecret = XNetClientSecret
        frm.NavNetID = NavNetID

        If XNetClient <> "" Then

            XNetLogin = New Global.BelriVel.XNetSimple.XNetSimpleLoginManager("https://login.example/auth")
            frm.XNetLogin = XNetLogin
        End If

        frm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Stops the pending-wait countdown and hides its label before opening the diagnostics dialog.
    ''' </summary>
    Private Sub cmdConfig_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdConfig.Click, cmdConfig2.Click
        timWait.Enabled = False
        lblWait.Visible = False
        pbIni.Visible = False
        Dim frm As New frmDiagnostic
        frm.ShowDialog()
    End Sub

    Private Sub txtUserID_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtUserID.TextChanged

    End Sub
    ''' <summary>
    ''' Enter in the user box submits, just like the button.
    ''' </summary>
    Private Sub txtUserID_KeyUp(sender As Object, e As KeyEventArgs) Handles txtUserID.KeyUp
        If e.KeyCode = Keys.Enter Then
            cmdSignIn_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Runs after a newer executable was fetched. It creates desktop and Start-menu shortcuts to
    ''' gBelriVelPath and starts that program with the current user and password, which its
    ''' INI_Build reads as "-u=" and "-p=". The user ID is quoted so a name with spaces stays one
    ''' argument.
    ''' </summary>
    Private Sub timClose_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles timClose.Tick
        Dim folderPath As String = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory) & "\"
        CreateShortCut(gBelriVelPath, folderPath, "Mellafen")

        folderPath = Environment.GetFolderPath(Environment.SpecialFolder.StartMenu) & "\"
        CreateShortCut(gBelriVelPath, folderPath, "Mellafen")

        Dim startInfo As ProcessStartInfo = New ProcessStartInfo()
        startInfo.FileName = gBelriVelPath
        startInfo.Arguments = "-u=""" & UserID & """ -p=" & Password
        Process.Start(startInfo)
        Me.Close()
    End Sub
    ''' <summary>
    ''' Builds a .lnk through the WScript.Shell COM object by late binding; any exception is
    ''' swallowed.
    ''' </summary>
    Private Function CreateShortCut(ByVal TargetName As String, ByVal ShortCutPath As String, ByVal ShortCutName As String) As Boolean
        Try
            Dim oShell As Object, oLink As Object
            oShell = CreateObject("WScript.Shell")
            oLink = oShell.CreateShortcut(ShortCutPath & "\" & ShortCutName & ".lnk")
            oLink.TargetPath = TargetName
            oLink.WindowStyle = 1
            oLink.Save()
        Catch ex As Exception
        End Try
    End Function

    Private Sub txtPassword_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPassword.TextChanged

    End Sub

    ''' <summary>
    ''' Enter in the password box submits, just like the button.
    ''' </summary>
    Private Sub txtPassword_KeyUp(sender As Object, e As KeyEventArgs) Handles txtPassword.KeyUp
        If e.KeyCode = Keys.Enter Then
            cmdSignIn_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub cmdConnect_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub
    ''' <summary>
    ''' When focus leaves the user box, selects the user's SecUser location. FindString picks the
    ''' first item that starts with that text, ignoring case.
    ''' </summary>
    Private Sub txtUserID_Leave(sender As Object, e As EventArgs) Handles txtUserID.Leave
        Dim rs As DataSet
        Dim rr As DataRow
        Dim lngLoc As Integer
        rs = cCN.Open("SELECT * FROM SecUser WHERE UserID = '" & Replace(Me.txtUserID.Text, "'", "''") & "'", 60)
        If rs.Tables(0).Rows.Count > 0 Then
            rr = rs.Tables(0).Rows(0)
            lngLoc = cmbLocation.ComboBox1.FindString(rr!Location)
            If lngLoc > -1 Then cmbLocation.ComboBox1.SelectedIndex = lngLoc
        End If
    End Sub

    ''' <summary>
    ''' Toggles between clear and masked password text, then returns focus to the password box so
    ''' typing can continue.
    ''' </summary>
    Private Sub chkShowPW_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowPW.CheckedChanged
        If chkShowPW.Checked Then
            Me.txtPassword.PasswordChar = ""
        Else
            Me.txtPassword.PasswordChar = "•"
        End If
        Me.txtPassword.Focus()
    End Sub
End Class
