Imports System.IO
Imports System.Security.Principal
Imports System.Security.AccessControl
Imports System.Runtime.InteropServices


''' <summary>
''' Windows form that lists the named database connections stored in the Mellafen INI, lets the user
''' pick, add, edit or delete one, and copies the chosen one's settings into the MELLAFEN section.
''' </summary>
Public Class frmConnections
    ''' <summary>
    ''' Connection strings keyed by server name; lvwCNN_Build fills it and Server_Change reads it by
    ''' the list item's text.
    ''' </summary>
    Private cCNN As New Collection
    Private ProgramDir As String
    Private IniPath As String

    Private Sub frmConnections_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim F As String
        Dim NewIni As Boolean
        Application.DoEvents()
        If cFrmBTErr Is Nothing Then cFrmBTErr = New frmBTErr
        cFrmConnections = Me
        ' If winbootdir is not set, the concatenation yields just "\", which triggers the
        ' SystemRoot fallback.
        Dim WinDir As String = Environ("winbootdir") + "\"
        If WinDir = "\" Then WinDir = Environ("SystemRoot") & "\"
        ProgramDir = Application.StartupPath + "\"
        ' BIN folder beside the startup folder, e.g. a startup path of X\Nav gives X\BIN\.
        Dim LocalBIN As String = Path.GetDirectoryName(Application.StartupPath) & "\BIN\"
        'Look for INI in current folder
        If System.IO.File.Exists(ProgramDir + "Mellafen.INI") Then       'Running from testing folder
            IniPath = ProgramDir + "Mellafen.INI"
        Else
            IniPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Mellafen\Navigator\Mellafen.INI"   'In production, locate and load INI from program data
        End If
        ' When no INI exists at the chosen path, a placeholder connection string and LOCALBIN are
        ' set, and NewIni makes the permission grants below happen once, after the list is built.
        If Not System.IO.File.Exists(IniPath) Then        'If doesn't exist, make a new one
            cINI.Change("MELLAFEN", "CNN", "server=[ip_address];database=[db_name];User ID=[user_id];Password=[password]")
            cINI.Change("MELLAFEN", "LOCALBIN", LocalBIN)
            NewIni = True
        End If
        cINI.Encrypt = False
        cINI.LoadFile(IniPath, True)

        F = cINI.Find("MELLAFEN", "MULTISESSION", "", False)
        ' Any stored value other than exactly "YES" leaves the box unchanged.
        If F = "YES" Then chkAllow.Checked = True
        lvwCNN_Build()
        If NewIni Then
            SetFilePermissions(LocalBIN)
            SetFilePermissions(Application.StartupPath)
            SetFilePermissions(IniPath)
        End If
        Me.TopMost = True
        Me.BringToFront()
    End Sub

    ''' <summary>
    ''' Grants the built-in Users group Modify rights on the folder, inherited by subfolders and
    ''' files; NoPropagateInherit limits that inheritance to immediate children.
    ''' </summary>
    Private Sub SetFilePermissions(ByVal pPath As String)
        Dim dInfo As New DirectoryInfo(pPath) 'as the input directorypath for example "C:\1\"
        Try
            Dim dSecurity As DirectorySecurity = dInfo.GetAccessControl()
            dSecurity.AddAccessRule(New FileSystemAccessRule(New SecurityIdentifier(WellKnownSidType.BuiltinUsersSid, Nothing), FileSystemRights.Modify, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.NoPropagateInherit, AccessControlType.Allow))
            dInfo.SetAccessControl(dSecurity)
        Catch ex As PlatformNotSupportedException 'no Windows ACLs on this system
        End Try
    End Sub
    Private Sub RemoveWindowsINI(ByVal pWinDir As String, ByVal pAppDataDir As String)
        Dim sCmdLine As String
        Dim sBat As String
        Dim sPath As String
        ' A quote, CR or LF in the path could end the quoted del argument or start a new batch
        ' command, so such paths are rejected.
        If InStr(pWinDir, """") > 0 OrElse InStr(pWinDir, vbCr) > 0 OrElse InStr(pWinDir, vbLf) > 0 Then Exit Sub
        ' Each % is doubled because batch files expand %...% sequences; pWinDir must end with a
        ' separator since the file name is appended directly.
        sBat = "del """ & Replace(pWinDir, "%", "%%") & "Mellafen.ini""" & vbCrLf & vbCrLf & "exit"
        sCmdLine = "remINI.bat"
        sPath = pAppDataDir & sCmdLine
        Try
            If File.Exists(sPath) Then
                File.Delete(sPath)
            End If
            File.WriteAllText(sPath, sBat)
            Dim Info As New ProcessStartInfo()
            With Info
                ' The runas verb needs shell execution, which raises an elevation prompt for the
                ' batch file.
                .UseShellExecute = True
                .WorkingDirectory = pAppDataDir
                .FileName = sCmdLine
                .Verb = "runas"
            End With
            ' A failed or refused launch is ignored so that the temporary batch file is still
            ' deleted.
            Try
                Dim sp As Process = Process.Start(Info)
                sp.WaitForExit()
            Catch ex As Exception
            End Try
            File.Delete(sPath)
        Catch ex1 As Exception
            MsgBox(ex1.Message)
        End Try
    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim Afile As String
        If lvwCNN.SelectedItems.Count > 0 Then
            ' The selection is applied before MULTISESSION is set, and both changes are written by
            ' the single Save.
            Server_Change(lvwCNN.SelectedItems(0).Text)
        End If
        If chkAllow.Checked = True Then
            cINI.Change("MELLAFEN", "MULTISESSION", "YES")
        Else
            cINI.Change("MELLAFEN", "MULTISESSION", "NO")
        End If
        cINI.Save("")
        Me.Close()
        Afile = Application.StartupPath & "\"
        If chkStart.Checked Then Shell("""" & Afile & "BelriVel.exe""", AppWinStyle.NormalFocus)
    End Sub

    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        Dim CX As New frmConnectionEdit

        CX.Show()
    End Sub

    ''' <summary>
    ''' Public so the list can be rebuilt after connections change; it reloads cCNN and the list
    ''' view from the INI.
    ''' </summary>
    Public Sub lvwCNN_Build()
        Dim col As New Collection
        Dim S As String
        Dim LI As ListViewItem
        Dim i As Integer
        Dim j As Integer = -1
        Dim ST As String = ""
        Dim keyx As Object
        Dim sValue As String

        lvwCNN.Items.Clear()
        ' Empties cCNN by removing the first item on each pass, so re-adding the same server keys
        ' does not raise a duplicate-key error.
        For Each keyx In cCNN
            cCNN.Remove(1)
        Next

        'get collection of servers from ini
        sValue = cINI.Find("CNNS", "SERVER", "", False)
        ' The first Find passes False and later ones pass True; the loop stops on an empty result
        ' or "NOT FOUND".
        Do Until sValue = "" Or sValue = "NOT FOUND"
            col.Add(sValue)
            sValue = cINI.Find("CNNS", "SERVER", "", True)
        Loop

        S = cINI.Find("MELLAFEN", "CNN", "", False)
        For Each keyx In col
            LI = lvwCNN.Items.Add(CStr(keyx), 0)
            sValue = cINI.Find(CStr(keyx), "CNN", "", False)
            cCNN.Add(sValue, CStr(keyx))
            ' A server whose connection string equals the active MELLAFEN CNN is shown bold and
            ' selected; with servers A, B, C and B matching, ST becomes "B".
            If sValue = S Then
                LI.Font = New Font(LI.Font, LI.Font.Style Or FontStyle.Bold)
                ST = LI.Text
                LI.Selected = True
            End If
        Next

        ' Finds the index of ST for scrolling; in the A, B, C example j becomes 1, and it stays -1
        ' if nothing matched.
        For Each LI2 As ListViewItem In lvwCNN.Items
            If LI2.Text = ST Then j = i
            i = i + 1
        Next
        If j > -1 Then lvwCNN.EnsureVisible(j)
    End Sub

    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        Dim S As String
        If lvwCNN.SelectedItems.Count = 0 Then
            MsgBox("No connection selected")
            Exit Sub
        End If
        ' Removes the server's own section first, then scans the CNNS SERVER entries for the same
        ' name.
        cINI.Delete(lvwCNN.SelectedItems(0).Text, "")
        S = cINI.Find("CNNS", "SERVER", "", False)
        ' Find starts the scan and ReadEqual advances it; the Delete with empty arguments is
        ' issued while positioned on the matching entry.
        Do Until S = ""
            If S = lvwCNN.SelectedItems(0).Text Then
                cINI.Delete("", "")
                Exit Do
            End If
            S = cINI.ReadEqual("", "")
        Loop
        cINI.Save("")
        lvwCNN_Build()
    End Sub

    Private Sub cmdEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdEdit.Click
        Dim CX As New frmConnectionEdit

        If lvwCNN.SelectedItems.Count = 0 Then
            MsgBox("No connection selected")
            Exit Sub
        End If
        ' gName is set before Show so the edit form receives the chosen connection's name.
        CX.gName = lvwCNN.SelectedItems(0).Text
        CX.Show()
    End Sub

    Private Sub lvwCNN_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwCNN.SelectedIndexChanged
        Dim LI As ListViewItem
        If lvwCNN.SelectedItems.Count > 0 Then
            LI = lvwCNN.SelectedItems(0)
            LI.Font = New Font(LI.Font, LI.Font.Style And Not FontStyle.Bold)
        End If
    End Sub

    ''' <summary>
    ''' Copies the server's connection string, WAN and GETLATEST values into the MELLAFEN section;
    ''' pServer must be a key in cCNN.
    ''' </summary>
    Private Sub Server_Change(ByVal pServer As String)
        cINI.Change("MELLAFEN", "CNN", CStr(cCNN(pServer)))
        cINI.Change("MELLAFEN", "WAN", cINI.Find(pServer, "WAN", "", False))
        cINI.Change("MELLAFEN", "GETLATEST", cINI.Find(pServer, "GETLATEST", "", False))
    End Sub

    Private Sub cmdShort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdShort.Click
        If lvwCNN.SelectedItems.Count = 0 Then
            MsgBox("No item selected")
            Exit Sub
        End If
        If CreateShortCutOnDesktop() Then MsgBox("Desktop shortcut created")
    End Sub

    ''' <summary>
    ''' Requires a selected item, which cmdShort_Click checks; it always returns True, and any COM
    ''' error reaches the caller.
    ''' </summary>
    Public Function CreateShortCutOnDesktop() As Boolean
        Dim strTargetFilePath As String = Path.Combine(Application.StartupPath, "LORLEVONavLoader.exe")
        ' The shortcut file is named after the connection and passes that same name to the loader
        ' as its argument.
        Dim strShortCutLocation As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop) + "\" + lvwCNN.SelectedItems(0).Text + ".lnk"
        Dim shell = New IWshRuntimeLibrary.WshShell()
        Dim shortcut As IWshRuntimeLibrary.WshShortcut
        shortcut = shell.CreateShortcut(strShortCutLocation)

        With shortcut
            .TargetPath = strTargetFilePath
            .WindowStyle = 1  '3=Maximized, 7=Minimized, 1=Default
            .Description = lvwCNN.SelectedItems(0).Text
            .IconLocation = strTargetFilePath & ",0"
            .WorkingDirectory = Application.StartupPath
            .Arguments = lvwCNN.SelectedItems(0).Text
            .Save()
        End With
        Return True
    End Function

    Private Sub clsINI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdConfig.Click
        ' Notepad runs independently, and the form closes right after launching it.
        Shell("NOTEPAD.EXE """ & IniPath & """", AppWinStyle.NormalFocus)
        Me.Close()
    End Sub
End Class
