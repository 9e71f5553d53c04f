Imports System.Net
Imports System.IO
Imports System.Web.Script.Serialization
Imports System.Security.Permissions
Imports System.Net.Sockets
Imports ZalreLix.XNetSimple.XNetSimpleLoginManager

''' <summary>
''' Sign-in form. It checks the two fields and gets a database connection string through the login
''' service. It then extracts the embedded executables and creates the INI under gFolder where they
''' are missing, writes the connection string into the INI, starts BelriVel.exe with the
''' credentials, and closes.
''' </summary>
Public Class frmMain2

    ''' <summary>
    ''' Set on Load to the common application data folder plus a fixed subfolder. Every folder and
    ''' file path in cmdSignIn_Click is built from it.
    ''' </summary>
    Public gFolder As String

    Private _URL As String = "https://webservices2.example/"

    ''' <summary>
    ''' Created in Load. GetCNNString calls AuthenticateUser on it, so it must exist before any
    ''' sign-in.
    ''' </summary>
    Private XNetLogin As XNetSimple.XNetSimpleLoginManager
    Private XNetClient As String = "YOUR_CLIENT_ID"
    Private XNetClientSecret As String = "YOUR_CLIENT_SECRET"

    ''' <summary>
    ''' Load does several things: it publishes this form as cFrmMain2, clears the error-control
    ''' mode, fixes gFolder, styles both custom text boxes and creates the login manager.
    ''' </summary>
    Private Sub frmMain2_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        cFrmMain2 = Me

        cErrCtl.gMode = ""

        gFolder = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Mellafen"

        ' Focus is parked on the background picture rather than on a text box. Only timFocus_Tick
        ' moves focus into a field.
        pbxBackground.Focus()

        With txtUserID
            .BackColor = Color.White
            .BorderSize = 1
            .Icon = ImageList1.Images(0)
            .GhostText = "Username"
            .GhostTextColor = Color.FromArgb(180, 180, 180)
        End With

        With txtPassword
            .BackColor = Color.White
            .BorderSize = 1
            .Icon = ImageList1.Images(1)
            ' chkShowPW_CheckedChanged puts this same masking character back when the box is
            ' unchecked.
            .PasswordChar = "•"
            .GhostText = "Password"
            .GhostTextColor = Color.FromArgb(180, 180, 180)
        End With
        XNetLogin = New XNetSimple.XNetSimpleLoginManager(_URL & "auth")

    End Sub
    ''' <summary>
    ''' Also called with Nothing arguments from txtPassword_KeyUp when Enter is pressed. Any runtime
    ''' error not routed elsewhere jumps to L1, shows a message box and ends the sign-in.
    ''' </summary>
    Private Sub cmdSignIn_Click(sender As Object, e As EventArgs) Handles cmdSignIn.Click
        On Error GoTo L1

        lblError.Text = ""
        lblError.Visible = False

        ' Input that is only whitespace is rejected, but the untrimmed text is what gets sent on.
        If Trim(txtUserID.Text) = "" Then
            lblError.Text = "Invalid User ID"
            lblError.Visible = True
            Exit Sub
        End If

        If Trim(txtPassword.Text) = "" Then
            lblError.Text = "Invalid Password"
            lblError.Visible = True
            Exit Sub
        End If
        ' The result is "" when no token was obtained or the connection-string request failed. It
        ' is a fixed failure sentence when neither server answers. Otherwise it is the chosen
        ' connection string.
        Dim tmpCNN = GetCNNString(txtUserID.Text, txtPassword.Text)

        If tmpCNN = "" Then
            If lblError.Text = "" Then lblError.Text = "Unable to sign in. Please try again." 'else the login service's reason
            lblError.Visible = True
            Exit Sub
        End If

        ' This must match the exact sentence returned by GetConnectionStringFromResponse.
        If tmpCNN = "Database connection failed." Then
            lblError.Text = "Login successful. Database connection failed."
            lblError.Visible = True
            Exit Sub
        End If

        ' Each folder is created only if it is missing. Only newly created folders get the Users
        ' rule from Security_Set; existing folders keep their permissions.
        Dim tmpDir As String
        tmpDir = gFolder
        If Not Directory.Exists(tmpDir) Then
            Directory.CreateDirectory(tmpDir)
            Security_Set(tmpDir)
        End If

        tmpDir = gFolder & "\Navigator"
        If Not Directory.Exists(tmpDir) Then
            Directory.CreateDirectory(tmpDir)
            Security_Set(tmpDir)

        End If


        tmpDir = gFolder & "\Bin"
        If Not Directory.Exists(tmpDir) Then
            Directory.CreateDirectory(tmpDir)
            Security_Set(tmpDir)
        End If

        tmpDir = gFolder & "\Bin\CACHE"
        If Not Directory.Exists(tmpDir) Then
            Directory.CreateDirectory(tmpDir)
            Security_Set(tmpDir)
        End If

        Dim tmpStartDir As String
        ' This is a start-menu group in the all-users start menu. If creating it raises an error,
        ' Startup2 switches to the current user's start menu and comes back here.
        tmpStartDir = Environment.GetFolderPath(Environment.SpecialFolder.CommonStartMenu) & "\Programs\MELLAFEN\"
Startin:
        If Not Directory.Exists(tmpStartDir) Then
            ' Errors are routed to Startup2 only around CreateDirectory. Routing then goes back to
            ' L1, so a Security_Set failure still reaches L1.
            On Error GoTo Startup2
            Directory.CreateDirectory(tmpStartDir)
            On Error GoTo L1
            Security_Set(tmpStartDir)
        End If

        ' Executables are extracted from resources only when absent, so an existing copy is never
        ' replaced. The shortcuts for it are made only on extraction.
        tmpDir = gFolder & "\Navigator\BelriVel.exe"
        If File.Exists(tmpDir) = False Then
            Dim mydata() As Byte

            mydata = My.Resources.BelriVel
            ' The file did not exist, so OpenOrCreate starts it empty. UBound + 1 is the array
            ' length, so the whole resource is written.
            Dim stream As New FileStream(tmpDir, FileMode.OpenOrCreate, FileAccess.Write)
            stream.Write(mydata, 0, UBound(mydata) + 1)
            stream.Close()
            Dim tmpD As Date
            Dim tmpStr As String
            Security_Set(tmpDir)
            tmpD = CDate("03/09/2022 10:04:47 AM")
            File.SetLastWriteTime(tmpDir, tmpD)
            ' Two shortcuts with the same name are made, one on the all-users desktop and one in
            ' the start-menu group. CreateShortCut swallows any failure.
            tmpStr = Environment.GetFolderPath(Environment.SpecialFolder.CommonDesktopDirectory) & "\"
            CreateShortCut(tmpDir, tmpStr, "Mellafen")
            CreateShortCut(tmpDir, tmpStartDir, "Mellafen")

        End If

        tmpDir = gFolder & "\Navigator\VelnoVik.exe"
        If File.Exists(tmpDir) = False Then
            Dim mydata() As Byte

            mydata = My.Resources.VelnoVik
            Dim stream As New FileStream(tmpDir, FileMode.OpenOrCreate, FileAccess.Write)
            stream.Write(mydata, 0, UBound(mydata) + 1)
            stream.Close()
            Dim tmpD As Date
            Security_Set(tmpDir)
            tmpD = CDate("03/09/2022 09:44:55 AM")
            File.SetLastWriteTime(tmpDir, tmpD)
            MsgBox("tmpStartDir=" & tmpStartDir)
            CreateShortCut(tmpDir, tmpStartDir, "LORLEVOConn")
        End If


        ' A file holding only the section header gives LoadFile something to read. File.CreateText
        ' would overwrite an existing file, which is why the existence check comes first.
        tmpDir = gFolder & "\Navigator\Mellafen.INI"
        If File.Exists(tmpDir) = False Then
            Dim sw As StreamWriter
            sw = File.CreateText(tmpDir)
            sw.WriteLine("[MELLAFEN]")
            sw.Flush()
            sw.Close()
        End If

        cINI.LoadFile(tmpDir, False)
        cINI.Encrypt = True
        ' The connection string is written under MELLAFEN here and under LAUNCHER below, so both
        ' hold the value from this sign-in.
        cINI.Change("MELLAFEN", "CNN", tmpCNN)
        cINI.Change("MELLAFEN", "LOCALBIN", gFolder & "\Bin\")
        cINI.Change("MELLAFEN", "MULTISESSION", "YES")

        Dim tmpS As String
        Dim tmpLauncher As Boolean
        tmpLauncher = False

        ' The loop reads SERVER values in CNNS until clsIni answers "NOT FOUND", noting any
        ' LAUNCHER entry case-insensitively. LAUNCHER is added only when none was seen, so
        ' repeated sign-ins do not add it twice.
        tmpS = cINI.Find("CNNS", "SERVER", "", False)
        While tmpS <> "NOT FOUND"
            If UCase(tmpS) = "LAUNCHER" Then
                tmpLauncher = True
            End If
            tmpS = cINI.ReadEqual("CNNS", "SERVER")
        End While
        If tmpLauncher = False Then
            cINI.Add("CNNS", "SERVER", "LAUNCHER")
        End If
        cINI.Change("LAUNCHER", "CNN", tmpCNN)
        cINI.Save("")

        tmpDir = gFolder & "\Navigator\BelriVel.exe"
        Dim psi As New ProcessStartInfo
        psi.FileName = tmpDir
        ' Embedded double quotes are escaped with a backslash so each credential stays one quoted
        ' argument. For example, the password pa"ss becomes -p="pa\"ss".
        psi.Arguments = "-u=""" & txtUserID.Text.Replace("""", "\""") & """ -p=""" & txtPassword.Text.Replace("""", "\""") & """"
        Process.Start(psi)

        Me.Close()
        Exit Sub
' Reached only from the CreateDirectory error trap. It switches to the current user's start menu
' and repeats the existence check.
Startup2:
        tmpStartDir = Environment.GetFolderPath(Environment.SpecialFolder.StartMenu) & "\Programs\MELLAFEN\"
        Resume Startin

' Catch-all for other runtime errors in the handler. Nothing after the failing step runs.
L1:
        MsgBox("Err-" & Err.Description)

    End Sub

    ''' <summary>
    ''' Loops with the login manager until one of three outcomes. A token ends the loop. A location
    ''' list supplies a location id, either the only one or the user's choice, and the call is
    ''' repeated with that id. Any error status, an empty id or a cancelled choice ends the loop
    ''' without a token, and the result is "".
    ''' </summary>
    Private Function GetCNNString(pUserID As String, pPassword As String) As String

        Dim tmpRsp As HttpResponseModel = Nothing

        Dim tmpToken As TokenModel = Nothing
        Dim tmpLocation As SelectLocationModel = Nothing

        Dim tmpLocationId As String = ""

        ' Example: the first call, with an empty id, returns three locations. The dialog's choice
        ' supplies a Nav_Id, and the second call with that id returns a TokenModel, so the loop
        ' exits holding a token.
        While True
            tmpRsp = XNetLogin.AuthenticateUser(XNetClient, XNetClientSecret, pUserID, pPassword, tmpLocationId)

            tmpLocation = Nothing

            If tmpRsp IsNot Nothing Then

                ' A failed call only sets lblError. The loop then exits because tmpLocation stays
                ' Nothing.
                If tmpRsp.StatusCode = Net.HttpStatusCode.ServiceUnavailable Then

                    lblError.Text = "Remote login service unavailable"

                Else

                    If tmpRsp.StatusCode <> Net.HttpStatusCode.OK Then

                        lblError.Text = tmpRsp.ResponseModel.Message

                    Else
                        ' An OK response is either a token or a location list. Anything that is
                        ' not a TokenModel is treated as a SelectLocationModel.
                        If TypeOf (tmpRsp.ResponseModel) Is TokenModel Then
                            tmpToken = tmpRsp.ResponseModel
                        Else

                            tmpLocation = tmpRsp.ResponseModel

                        End If
                    End If
                End If

            End If


            If tmpLocation IsNot Nothing Then

                If tmpLocation.SelectLocation.Count = 1 Then

                    tmpLocationId = tmpLocation.SelectLocation.First().Nav_Id

                    If tmpLocationId <> "" Then
                        Continue While
                    End If

                Else
                    tmpLocationId = SelectLocation(tmpLocation.SelectLocation)

                    If tmpLocationId <> "" Then
                        Continue While
                    End If

                End If
            End If

            Exit While

        End While

        ' No token means authentication did not finish, and the empty string tells cmdSignIn_Click
        ' to stop.
        If tmpToken Is Nothing Then
            Return ""
        End If

        Dim tmpConnectionString As String
        tmpConnectionString = GetConnectionString(tmpToken)

        Return tmpConnectionString

    End Function
    ''' <summary>
    ''' Shows frmSelectLocation modally and returns the chosen Nav_Id. It returns "" when nothing
    ''' was chosen, which ends the login loop.
    ''' </summary>
    Private Function SelectLocation(pLocations As List(Of LocationDataModel)) As String

        Dim tmpLocation As LocationDataModel
        tmpLocation = Nothing

        Dim tmpForm As frmSelectLocation
        tmpForm = New frmSelectLocation

        tmpForm.StartPosition = FormStartPosition.CenterParent
        tmpForm.Locations = pLocations

        tmpForm.ShowDialog()

        If tmpForm.SelectedLocation IsNot Nothing Then

            tmpLocation = tmpForm.SelectedLocation

        End If

        If tmpForm IsNot Nothing Then
            tmpForm.Dispose()
        End If

        If tmpLocation IsNot Nothing Then
            Return tmpLocation.Nav_Id
        Else
            Return ""
        End If

    End Function
    ''' <summary>
    ''' A WebException still yields its response. Both a non-OK status and a missing response give
    ''' "".
    ''' </summary>
    Private Function GetConnectionString(pToken As TokenModel) As String

        Dim tmpReq As HttpWebRequest
        tmpReq = Nothing

        Dim tmpResponse As HttpWebResponse
        tmpResponse = Nothing

        Dim tmpConnectionString As String
        tmpConnectionString = ""

        tmpReq = BuildGetConnectionStringRequest(pToken.Token)

        If tmpReq IsNot Nothing Then

            Try
                tmpResponse = tmpReq.GetResponse()
            Catch ex As Net.WebException
                tmpResponse = ex.Response
            End Try

            If tmpResponse IsNot Nothing Then

                If tmpResponse.StatusCode = Net.HttpStatusCode.OK Then

                    tmpConnectionString = GetConnectionStringFromResponse(ParseResponse(tmpResponse))

                Else
                    tmpConnectionString = ""

                End If

            End If
        End If

        tmpResponse = Nothing
        tmpReq = Nothing

        Return tmpConnectionString

    End Function
    ''' <summary>
    ''' The input is read as a JSON array of objects with Name and CNN. The last Inside entry and
    ''' the last Outside entry are kept. Inside wins if its server accepts a TCP connection, then
    ''' Outside; otherwise the fixed failure sentence is returned.
    ''' </summary>
    Private Function GetConnectionStringFromResponse(pConnectionString As String) As String

        Dim outCNN As String
        outCNN = ""


        Dim tmpConnectionList As List(Of clsConnection)
        Dim tmpInside As String = ""
        Dim tmpOutside As String = ""

        tmpConnectionList = DeserializeJson(Of List(Of clsConnection))(pConnectionString)

        For Each tmpItem In tmpConnectionList

            If tmpItem.Name = "Inside" Then
                tmpInside = tmpItem.CNN
            ElseIf tmpItem.Name = "Outside" Then
                tmpOutside = tmpItem.CNN
            End If

        Next

        If PortOpen(tmpInside) = True Then
            outCNN = tmpInside
        ElseIf PortOpen(tmpOutside) = True Then
            outCNN = tmpOutside
        Else
            outCNN = "Database connection failed."
        End If
        Return outCNN

    End Function
    Public Function DeserializeJson(Of T)(Json As String)

        Dim tmpSerializer As New JavaScriptSerializer

        Return tmpSerializer.Deserialize(Of T)(Json)

    End Function
    ''' <summary>
    ''' Reads the whole body as text. A read error gives the literal "INVALID" instead of throwing.
    ''' </summary>
    Private Function ParseResponse(pResponse As HttpWebResponse) As String

        Dim tmpReader As StreamReader
        tmpReader = Nothing
        Dim tmpStr As String

        Try

            tmpReader = New StreamReader(pResponse.GetResponseStream())
            tmpStr = tmpReader.ReadToEnd()

        Catch ex As Exception
            tmpStr = "INVALID"
        End Try

        If tmpReader IsNot Nothing Then
            tmpReader.Dispose()
        End If

        Return tmpStr

    End Function
    ''' <summary>
    ''' Flattens a one-level JSON object into a two-column key/value array. It strips braces, line
    ''' breaks, quotes and spaces, splits on commas, and removes each key and its colon. Example:
    ''' {"a": "b", "c": "d:e"} gives the rows (a, b) and (c, d:e).
    ''' </summary>
    Private Function ParseJsonResponse(pResponse As String) As Array

        Dim outJson As String

        Dim tmpArray As Array
        Dim tmpArray2(,) As String
        ReDim tmpArray2(0, 0)
        Dim tmpIndex As Integer = 0

        outJson = pResponse

        outJson = Replace(outJson, "{", "")
        outJson = Replace(outJson, "}", "")

        outJson = Replace(outJson, Chr(13) + Chr(10), "")
        outJson = Replace(outJson, Chr(13), "")
        outJson = Replace(outJson, Chr(10), "")
        outJson = Replace(outJson, Chr(34), "")
        outJson = Replace(outJson, Chr(32), "")

        tmpArray = Split(outJson, ",")

        ReDim tmpArray2(tmpArray.Length - 1, 1)

        For Each tmpItem As String In tmpArray
            tmpArray2(tmpIndex, 0) = Split(tmpItem, ":")(0)
            tmpArray2(tmpIndex, 1) = Replace(tmpItem, Split(tmpItem, ":")(0) & ":", "")
            tmpIndex += 1
        Next
        Return tmpArray2

    End Function
    ''' <summary>
    ''' Creates ShortCutPath\ShortCutName.lnk pointing at TargetName through a late-bound
    ''' WScript.Shell. Any failure is swallowed, so sign-in carries on without the shortcut.
    ''' </summary>
    Private Function CreateShortCut(TargetName As String, ShortCutPath As String, ShortCutName As String) As Boolean
        Try
            Dim shell, link
            shell = CreateObject("WScript.Shell")
            link = shell.CreateShortcut(ShortCutPath & "\" & ShortCutName & ".lnk")
            link.TargetPath = TargetName
            link.WindowStyle = 1
            link.Save()

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Makes a .lnk in the current user's start menu root, with the target's folder as working
    ''' directory and its first icon. pLink must include the extension.
    ''' </summary>
    Public Function CreateShortCutOnStartMenu(ByVal pExePath As String, ByVal pLink As String) As Boolean
        Dim target As String = Environment.GetFolderPath(Environment.SpecialFolder.StartMenu) & "\" & pLink
        Dim shell As New IWshRuntimeLibrary.WshShell

        With DirectCast(shell.CreateShortcut(target), IWshRuntimeLibrary.WshShortcut)
            .TargetPath = pExePath
            .WindowStyle = 1
            .Description = Path.GetFileNameWithoutExtension(pExePath)
            .IconLocation = pExePath & ",0"
            .WorkingDirectory = Path.GetDirectoryName(pExePath)
            .Arguments = ""
            .Save()
        End With
    End Function
    ''' <summary>
    ''' Grants the built-in Users group Modify, inherited by subfolders and files.
    ''' NoPropagateInherit limits the rule to direct children. Where ACLs are unsupported the method
    ''' exits without change.
    ''' </summary>
    Private Sub Security_Set(ByVal pObject As String)


        Dim tmpinfo As New IO.DirectoryInfo(pObject)
        Dim tmpac As System.Security.AccessControl.DirectorySecurity
        Try
            tmpac = tmpinfo.GetAccessControl()
        Catch ex As PlatformNotSupportedException 'no Windows ACLs on this system
            Exit Sub
        End Try

        tmpac.AddAccessRule(New System.Security.AccessControl.FileSystemAccessRule(New System.Security.Principal.SecurityIdentifier(System.Security.Principal.WellKnownSidType.BuiltinUsersSid, Nothing), System.Security.AccessControl.FileSystemRights.Modify, System.Security.AccessControl.InheritanceFlags.ContainerInherit Or System.Security.AccessControl.InheritanceFlags.ObjectInherit,
         System.Security.AccessControl.PropagationFlags.NoPropagateInherit, System.Security.AccessControl.AccessControlType.Allow))
        tmpinfo.SetAccessControl(tmpac)

    End Sub

    Private Sub cmdConfig_Click(sender As Object, e As EventArgs) Handles cmdConfig.Click
        Dim tmpAdvanced As New frmAdvanced
        tmpAdvanced.ShowDialog()
    End Sub

    Private Sub txtPassword_KeyUp(sender As Object, e As KeyEventArgs) Handles txtPassword.KeyUp
        If e.KeyCode = Keys.Enter Then
            cmdSignIn_Click(Nothing, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Takes the first semicolon-separated part of the connection string and strips "server=". An
    ''' optional ",port" is split off, with 1433 as the default, and a TCP connect is tried for one
    ''' second. Example: "server=db1,1500;database=x" tries db1 on port 1500. Empty input returns
    ''' False.
    ''' </summary>
    Private Function PortOpen(ByVal pCNN As String) As Boolean
        If pCNN = "" Then
            Return False
        End If

        Dim ServerName As String

        Dim ServerAndPort() As String
        Dim DBServer As String
        Dim DBPort As String
        Dim DBServerAndPortNo As Integer

        ServerAndPort = Split(pCNN, ";")
        ServerName = ServerAndPort(0)
        ServerName = ServerName.Replace("server=", "")

        Try


            DBServerAndPortNo = InStr(ServerName, ",")

            If DBServerAndPortNo > 0 Then


                DBServer = Mid(ServerName, 1, DBServerAndPortNo - 1)
                DBPort = Mid(ServerName, DBServerAndPortNo + 1)

            Else
                DBServer = ServerName
                DBPort = "1433"
            End If

            Using client As New TcpClient
                Dim tmpResult As IAsyncResult = client.BeginConnect(DBServer, CInt(DBPort), Nothing, Nothing)
                ' A timeout returns False straight away. A refused connection surfaces from
                ' EndConnect as a SocketException, which is caught as False.
                Dim success As Boolean = tmpResult.AsyncWaitHandle.WaitOne(TimeSpan.FromSeconds(1))

                If Not success Then
                    Return False
                End If
                client.EndConnect(tmpResult)

                Return True

            End Using

        Catch ex As SocketException
            Return False
        End Try

    End Function
    ''' <summary>
    ''' An empty PasswordChar shows the text in plain form.
    ''' </summary>
    Private Sub chkShowPW_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowPW.CheckedChanged
        If chkShowPW.Checked = True Then
            txtPassword.PasswordChar = ""
        Else
            txtPassword.PasswordChar = "•"
        End If
        txtPassword.Focus()
    End Sub
    ''' <summary>
    ''' Runs once because it disables itself first. It focuses the user box if that is empty,
    ''' otherwise the password box, and calls CustomPaint to redraw it.
    ''' </summary>
    Private Sub timFocus_Tick(sender As Object, e As EventArgs) Handles timFocus.Tick

        timFocus.Enabled = False

        If txtUserID.Text = "" Then
            txtUserID.Focus()
            txtUserID.CustomPaint()
        Else
            txtPassword.Focus()
            txtPassword.CustomPaint()
        End If

    End Sub

End Class
