Imports System.ComponentModel
Imports System.Configuration
Imports System.Data.SqlClient
Imports System.Net
Imports System.IO
Imports System.Net.Http
Imports System.Web.Script.Serialization
Imports Microsoft.Win32
Imports System.Environment
Imports System.Security.Permissions
Imports System.Security.AccessControl

Public Class frmMain
    Private _URL As String = "https://webservices2.example/"


    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        cFrmMain = Me
        cErrCtl.gMode = ""
        gFolder = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\Mellafen"
    End Sub


    Private Sub cmdLaunch_Click(sender As Object, e As EventArgs) Handles cmdLaunch.Click
        Dim vCNN As String
        Dim vExePath As String

        lblError.Text = ""
        lblError.Visible = False
        If Trim(txtUserID.Text) = "" Then
            lblError.Text = "Invalid User ID"
            lblError.Visible = True
            Return

        ElseIf Trim(txtPassword.Text) = "" Then
            lblError.Text = "Invalid Password"
            lblError.Visible = True
            Return
        End If

        vCNN = GetCNNString(txtUserID.Text, txtPassword.Text)
        If vCNN = "" Then
            Return
        Else
            ' Figure out the local folder
            vExePath = gFolder
            If Not IO.Directory.Exists(vExePath) Then
                IO.Directory.CreateDirectory(vExePath)
                Security_Set(vExePath)
            End If

            vExePath = gFolder + "\Navigator"
            If Not IO.Directory.Exists(vExePath) Then
                IO.Directory.CreateDirectory(vExePath)
                Security_Set(vExePath)
            End If

            vExePath = gFolder + "\Bin"
            If Not IO.Directory.Exists(vExePath) Then
                IO.Directory.CreateDirectory(vExePath)
                Security_Set(vExePath)
            End If

            vExePath = gFolder + "\Bin\CACHE"
            If Not IO.Directory.Exists(vExePath) Then
                IO.Directory.CreateDirectory(vExePath)
                Security_Set(vExePath)
            End If

            vExePath = gFolder + "\Navigator\BelriVel.exe"
            If Not IO.File.Exists(vExePath) Then
                ' Write the file to the folder
                Dim vData As Byte() = My.Resources.BelriVel
                Dim vStream As New IO.FileStream(vExePath, IO.FileMode.OpenOrCreate, IO.FileAccess.Write)
                vStream.Write(vData, 0, UBound(vData) + 1)
                vStream.Close()
                Security_Set(vExePath)
            End If

            ' Check for Start Menu Icon
            If Not IO.File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.StartMenu) & "\BelriVel.lnk") Then
                CreateShortCutOnStartMenu(gFolder + "\Navigator\BelriVel.exe", "BelriVel.lnk")
            End If

            ' See if we have the LORLEVOConnection for this account on the PC.  If not, load the file plus make the startmenu icon.
            ' MUST see if it exists because on some machines this program will be used to ensure the NAVIGATOR gets installed (should only need to do this on a terminal server)
            ' but we do not want to allow this on users machines unless they have to go through this first program which means they have internet connection (they are not trying this
            ' whole procedure when they are on the off line system in the hotels.  So we want to ensure the Configuration systems uses this All the time in the beginning so that we are sure
            ' to get the latest navigator used all the time.  After a week or two we can let this relax just a little by only going to the web once a week to ensure updates.  Possibly encrypt
            ' the last time it checked a file and ope it in the start script or just say OK in the registry for the next week.  Not hard but we will get the ball rolling before we add hotel systems
            ' so that the latest navigator gets used in the hotels (hopefully) but to make development easier and changes easier to get in the system, we are going to go this way for a week or two.
            ' Later we can delay this so that it does not happen all the time.
            vExePath = gFolder + "\Navigator\VelnoVik.exe"
            If Not IO.File.Exists(vExePath) Then
                ' Write the file to the folder
                Dim vData As Byte() = My.Resources.VelnoVik
                Dim vStream As New IO.FileStream(vExePath, IO.FileMode.OpenOrCreate, IO.FileAccess.Write)
                vStream.Write(vData, 0, UBound(vData) + 1)
                vStream.Close()
                Security_Set(vExePath)
            End If

            ' Check for LORLEVOConnection has shortcut
            If Not IO.File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.StartMenu) & "\VelnoVik.lnk") Then
                CreateShortCutOnStartMenu(gFolder + "\Navigator\VelnoVik.exe", "VelnoVik.lnk")
            End If

            vExePath = gFolder + "\Navigator\Mellafen.INI"
            If Not IO.File.Exists(vExePath) Then
                Dim vStream As IO.StreamWriter
                vStream = File.CreateText(vExePath)           'THIS WILL OVER WRITE IF FILE EXISTS
                vStream.WriteLine("[MELLAFEN]")
                vStream.Flush()
                vStream.Close()
            End If

            ' Load the file as the INI file
            Dim vExists As Boolean
            cINI.LoadFile(vExePath, False)
            cINI.Encrypt = True

            cINI.Change("MELLAFEN", "CNN", vCNN)
            cINI.Change("MELLAFEN", "LOCALBIN", gFolder + "\Bin\")
            cINI.Change("MELLAFEN", "MULTISESSION", "YES")

            ' Force Launch Entry


            'MUST add this to a server when adding the NAVIGATOR to it.  If not the server when in multisession mode will not
            ' allow a connection.  Do this so that we can install these programs on terminal server to do testing or training
            vExists = False
            vExePath = cINI.Find("CNNS", "SERVER", "", False)
            While vExePath <> "NOT FOUND"
                If UCase(vExePath) = "LAUNCHER" Then vExists = True
                vExePath = cINI.ReadEqual("CNNS", "SERVER")
            End While
            If Not vExists Then cINI.Add("CNNS", "SERVER", "LAUNCHER")

            ' Change the connection string for the server
            cINI.Change("LAUNCHER", "CNN", vCNN)

            cINI.Save("")

            vExePath = gFolder + "\Navigator\BelriVel.exe"
            Dim vStart As New ProcessStartInfo()
            vStart.FileName = vExePath
            ' PASS USERNAME/PASSWORD
            vStart.Arguments = "-u=""" & txtUserID.Text.Replace("""", "\""") & """ -p=""" & txtPassword.Text.Replace("""", "\""") & """"
            Process.Start(vStart)


            ' Everything is done here.  Close this program and shortly thereafter the Navigator will be started.
            Me.Close()
        End If
    End Sub

    Private Function GetCNNString(ByVal pUserID As String, ByVal pPassword As String) As String
        Dim vToken As String

        GetCNNString = "server=dev.example;database=SMXBASE;User ID=<user>;Password=<password>"

        ' First get the APIToken (from AAD)
        vToken = GetAPIToken(pUserID, pPassword)
        If vToken = "" Then
            GetCNNString = ""
            Exit Function
        Else
            ' With the token get the connection string
            GetCNNString = GetConnectionString(vToken)
        End If
    End Function

    Private Function GetAPIToken(ByVal pUserID As String, ByVal pPassword As String) As String
        Dim vRequest As HttpWebRequest = Nothing
        Dim vJSON As String
        Dim vToken As String = ""

        vRequest = BuildTokenRequest(pUserID, pPassword)

        If vRequest IsNot Nothing Then
            Try
                ' Get the response
                Using vResponse As HttpWebResponse = vRequest.GetResponse()
                    ' Check the status code
                    If vResponse.StatusCode = HttpStatusCode.OK Then
                        vToken = GetTokenFromResponse(ParseResponse(vResponse))
                    End If
                End Using
            Catch ex As WebException
                ' Errors can come here when in Headless mode
                Using vResponse As HttpWebResponse = ex.Response
                    If vResponse IsNot Nothing AndAlso vResponse.StatusCode = HttpStatusCode.BadRequest Then

                        Using vStream = vResponse.GetResponseStream
                            Using vReader As New StreamReader(vStream)
                                vJSON = vReader.ReadToEnd

                                If InStr(vJSON, "The user name or password is incorrect.") > 0 Then
                                    lblError.Text = "The user name or password is incorrect."
                                    lblError.Visible = True
                                Else
                                    lblError.Text = "Login unsuccessful."
                                    lblError.Visible = True
                                End If
                            End Using
                        End Using
                    End If
                End Using

            Catch ex As Exception
                vToken = ""
            End Try

        End If

        vRequest = Nothing

        Return vToken
    End Function

    Private Function GetTokenFromResponse(ByVal pJSON As String) As String
        Dim vResponseArr As Array
        Dim vToken As String = ""


        ' Parse the response and return just the needed access token

        If pJSON = "INVALID" Then Return vToken

        vResponseArr = ParseJsonResponse(pJSON)

        For i As Integer = vResponseArr.GetLowerBound(0) To vResponseArr.GetUpperBound(0)
            If UCase(vResponseArr(i, 0)) = "ACCESS_TOKEN" Then vToken = vResponseArr(i, 1)
        Next
        Return vToken

    End Function

    Private Function GetConnectionString(ByVal pToken As String) As String
        Dim vRequest As HttpWebRequest = Nothing
        Dim vResponse As HttpWebResponse
        Dim vJSON As String
        Dim vData As String
        Dim vConnectionString As String = ""

        vRequest = BuildGetConnectionStringRequest(pToken)

        If vRequest IsNot Nothing Then
            Try
                ' Get the response
                vResponse = vRequest.GetResponse()
            Catch ex As WebException
                ' Errors can come here when in Headless mode
                vResponse = ex.Response
            End Try
            If vResponse IsNot Nothing Then
                If vResponse.StatusCode = HttpStatusCode.OK Then
                    vConnectionString = GetConnectionStringFromResponse(ParseResponse(vResponse))
                Else
                    vConnectionString = ""

                End If
            End If
        End If

        vResponse = Nothing
        vRequest = Nothing

        Return vConnectionString

    End Function

    Private Function GetConnectionStringFromResponse(ByVal pConnectionString As String) As String
        ' LOADSMXAPP returns a string with quotes around it.  This routine strips out the quotes
        Dim vData As String
        vData = pConnectionString.Replace("""", "")
        Return vData

    End Function

    Private Function ParseResponse(ByVal pResponse As HttpWebResponse) As String
        Dim vStream As StreamReader = Nothing
        Dim vJSON As String

        ' Parse the response which should be a string.
        Try
            vStream = New StreamReader(pResponse.GetResponseStream())
            vJSON = vStream.ReadToEnd()
        Catch ex As Exception
            vJSON = "INVALID"
        End Try

        ' Do cleanup
        If vStream IsNot Nothing Then
            vStream.Dispose()
        End If

        Return vJSON
    End Function

    Private Function ParseJsonResponse(ByVal pResponse As String) As Array
        Dim vRes As Array
        Dim vValue(,) As String = New String(0, 0) {}
        Dim vCnt As Integer = 0


        pResponse = Replace(pResponse, "{", "")
        pResponse = Replace(pResponse, "}", "")
        pResponse = Replace(pResponse, vbCrLf, "")
        pResponse = Replace(pResponse, vbCr, "")
        pResponse = Replace(pResponse, vbLf, "")
        pResponse = Replace(pResponse, """", "")
        pResponse = Replace(pResponse, " ", "")

        vRes = Split(pResponse, ",")
        ReDim vValue(vRes.Length - 1, 1)
        For Each vData As String In vRes
            vValue(vCnt, 0) = Split(vData, ":")(0)
            vValue(vCnt, 1) = Replace(vData, Split(vData, ":")(0) & ":", "")
            vCnt = vCnt + 1
        Next
        Return vValue

    End Function

    Public Function CreateShortCutOnStartMenu(ByVal pExePath As String, ByVal pLink As String) As Boolean
        Dim vShellType As Type
        Dim vObj As IWshRuntimeLibrary.WshShell
        Dim vStartMenuPath As String = Environment.GetFolderPath(Environment.SpecialFolder.StartMenu)
        Dim vLnkPath As String

        vLnkPath = vStartMenuPath & "\" & pLink

        vShellType = System.Runtime.InteropServices.Marshal.GetTypeFromCLSID(New System.Guid("72C24DD5-D70A-438B-8A42-98424B88AFB8")) 'Windows Script Host Shell Object
        vObj = CType(Activator.CreateInstance(vShellType), IWshRuntimeLibrary.WshShell) 'Create a new WshShell Interface
        Dim link As IWshRuntimeLibrary.WshShortcut = CType(vObj.CreateShortcut(vLnkPath), IWshRuntimeLibrary.WshShortcut) 'Link path

        With link
            .TargetPath = pExePath 'Target path of .exe
            .WindowStyle = 1 'Window style can be [maximized,minized,normal]
            .Description = IO.Path.GetFileNameWithoutExtension(pExePath) 'Desc
            .IconLocation = pExePath + ",0" 'If you want you can specify a path to a .ico icon pack ActXPrf.dll,0 (ActiveX Control Pack)
            .WorkingDirectory = IO.Path.GetDirectoryName(pExePath) 'Working Directory is the folder of the target
            .Arguments = "" 'Args
            .Save() 'Save it
        End With

        link = Nothing
    End Function
    Private Sub Security_Set(ByVal pObject As String)
        Dim vDirInfo As DirectoryInfo = New DirectoryInfo(pObject)
        Dim vFileSecurity As DirectorySecurity
        Try
            vFileSecurity = vDirInfo.GetAccessControl()
        Catch ex As PlatformNotSupportedException 'no Windows ACLs on this system
            Exit Sub
        End Try
        vFileSecurity.AddAccessRule(New FileSystemAccessRule(New System.Security.Principal.SecurityIdentifier(System.Security.Principal.WellKnownSidType.BuiltinUsersSid, Nothing), FileSystemRights.Modify, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.NoPropagateInherit, AccessControlType.Allow))
        vDirInfo.SetAccessControl(vFileSecurity)
    End Sub

    Private Sub cmdConfig_Click(sender As Object, e As EventArgs) Handles cmdConfig.Click
        Dim vForm1 As New frmAdvanced()

        vForm1.Show()
    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click

    End Sub

    Private Sub Panel1_Paint(sender As Object, e As PaintEventArgs) Handles Panel1.Paint

    End Sub

    Private Sub txtPassword_KeyUp(ByVal sender As Object, e As KeyEventArgs) Handles txtPassword.KeyUp
        ' If pressing enter
        If e.KeyCode = Keys.Enter Then
            cmdLaunch_Click(Nothing, Nothing)
        End If
    End Sub
End Class
