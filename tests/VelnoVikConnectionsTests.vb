Imports Xunit
Imports VelnoVik

''' <summary>The connections manager as VelnoVik.exe runs it, on the Mellafen.INI beside it.</summary>
Public Class VelnoVikConnectionsTests
    ''' <summary>
    ''' Open rewrites this file for each test, so each test starts from a known INI.
    ''' </summary>
    Private IniPath As String = IO.Path.Combine(Application.StartupPath, "Mellafen.INI")

    ''' <summary>
    ''' Writes [MELLAFEN] with the first name's CNN as current, one SERVER= line per name under
    ''' [CNNS], and a section for each name. Each password is pw- plus the name, so a test can tell
    ''' whose string it read. For example, Open("Dev", "Prod") makes the current CNN end in pw-Dev.
    ''' At least one name is needed, because pConnections(0) is read.
    ''' </summary>
    Private Function Open(ParamArray pConnections As String()) As frmConnections
        UI.Reset()
        Dim tmpText = "[MELLAFEN]" & vbCrLf & "CNN=server=a;database=SMXBASE;User ID=u;Password=pw-" & pConnections(0) & vbCrLf & "[CNNS]" & vbCrLf
        For Each tmpName In pConnections
            tmpText &= "SERVER=" & tmpName & vbCrLf
        Next
        For Each tmpName In pConnections
            tmpText &= "[" & tmpName & "]" & vbCrLf & "CNN=server=a;database=SMXBASE;User ID=u;Password=pw-" & tmpName & vbCrLf & "WAN=NEVER" & vbCrLf
        Next
        IO.File.WriteAllText(IniPath, tmpText)
        'The passwords are encrypted as the launcher's (and the sign-on's) clsIni writes them.
        Dim tmpIni As New BelriVel.clsIni
        ' Find returns the value just written, and putting it back with Encrypt on makes Save
        ' store it encrypted.
        tmpIni.LoadFile(IniPath)
        tmpIni.Encrypt = True
        ' MELLAFEN is added so the current CNN is encrypted too.
        For Each tmpName In pConnections.Concat({"MELLAFEN"})
            tmpIni.Change(tmpName, "CNN", tmpIni.Find(tmpName, "CNN"))
        Next
        tmpIni.Save("")
        ' Replaced before the form is built, so the form reads the file written above and not an
        ' object left by an earlier test.
        cINI = New clsIni
        Dim tmpForm As New frmConnections
        tmpForm.Show()
        UI.Pump(0.3)
        Return tmpForm
    End Function

    <Fact>
    Public Sub ListsConnectionsWithTheCurrentOneSelectedAndReadsTheLaunchersPasswords()
        Using tmpForm = Open("Dev", "Prod")
            ' The list follows the order under [CNNS], and Dev is selected because the [MELLAFEN]
            ' CNN is Dev's.
            Assert.Equal({"Dev", "Prod"}, tmpForm.lvwCNN.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
            Assert.Equal("Dev", tmpForm.lvwCNN.SelectedItems(0).Text)
            Assert.Contains("$$", IO.File.ReadAllText(IniPath))
            Dim tmpEdit As New frmConnectionEdit With {.gName = "Prod"}
            tmpEdit.Show()
            ' pw-Prod shows that the edit form turns Prod's encrypted value back into plain text.
            Assert.Equal("pw-Prod", tmpEdit.txtPassword.Text)
            Assert.Equal("SMXBASE", tmpEdit.txtDatabase.Text)
            tmpEdit.Close()
        End Using
    End Sub

    <Fact>
    Public Sub AddsAConnectionAndRefusesDuplicates()
        Using tmpForm = Open("Dev")
            Dim tmpEdit As New frmConnectionEdit
            tmpEdit.Show()
            ' The é checks that non-ASCII text comes back unchanged from the saved file.
            tmpEdit.txtName.Text = "Test" : tmpEdit.txtServer.Text = "srvé2" : tmpEdit.txtUserID.Text = "u2" : tmpEdit.txtPassword.Text = "p2"
            tmpEdit.chkGetLatest.Checked = False
            ' Added straight to cINI and not to [CNNS], so it stays out of the list but is written
            ' when OK saves, with its CNN that has no password left readable in the file.
            cINI.Change("Trusted", "CNN", "server=t;database=SMXBASE;Trusted_Connection=yes") 'a connection with no password
            tmpEdit.cmdOK.PerformClick()
            Assert.Equal({"Dev", "Test"}, tmpForm.lvwCNN.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
            Dim tmpIni As New BelriVel.clsIni
            tmpIni.LoadFile(IniPath)
            Assert.Equal("server=srvé2;database=SMXBASE;User ID=u2;Password=p2", tmpIni.Find("Test", "CNN"))
            ' Clearing chkGetLatest writes GETLATEST=NO.
            Assert.Equal("NO", tmpIni.Find("Test", "GETLATEST"))
            Assert.Contains("CNN=server=t;database=SMXBASE;Trusted_Connection=yes", IO.File.ReadAllText(IniPath))

            tmpEdit = New frmConnectionEdit
            tmpEdit.Show()
            tmpEdit.txtName.Text = "Other" : tmpEdit.txtServer.Text = "srvé2" : tmpEdit.txtUserID.Text = "u2" : tmpEdit.txtPassword.Text = "p2"
            ' Refused although the name differs: duplicates are judged by server, user and
            ' password.
            tmpEdit.cmdOK.PerformClick()
            Assert.Equal("Item already exists with this connection", UI.Messages.Last())
            tmpEdit.Close()
        End Using
    End Sub

    <Fact>
    Public Sub DeletesTheSelectedConnection()
        Using tmpForm = Open("Dev", "Prod")
            tmpForm.lvwCNN.SelectedItems.Clear()
            tmpForm.cmdDelete.PerformClick()
            Assert.Equal("No connection selected", UI.Messages.Last())
            tmpForm.lvwCNN.Items(0).Selected = True
            ' Deleting removes both the section and its SERVER= line, as checked below.
            tmpForm.cmdDelete.PerformClick()
            Assert.Equal({"Prod"}, tmpForm.lvwCNN.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
            Assert.DoesNotContain("[Dev]", IO.File.ReadAllText(IniPath))
            Assert.DoesNotContain("SERVER=Dev", IO.File.ReadAllText(IniPath))
        End Using
    End Sub

    <Fact>
    Public Sub OkMakesTheSelectionCurrent()
        Using tmpForm = Open("Dev", "Prod")
            tmpForm.lvwCNN.SelectedItems.Clear()
            tmpForm.lvwCNN.Items(1).Selected = True
            tmpForm.chkAllow.Checked = True
            tmpForm.chkStart.Checked = True
            tmpForm.cmdOK.PerformClick()
            Dim tmpIni As New BelriVel.clsIni
            tmpIni.LoadFile(IniPath)
            ' OK copies the selected section's CNN and WAN into [MELLAFEN], and pw-Prod shows that
            ' Prod's string became current. chkAllow gives MULTISESSION=YES, and chkStart gives
            ' the start awaited below.
            Assert.Equal("server=a;database=SMXBASE;User ID=u;Password=pw-Prod", tmpIni.Find("MELLAFEN", "CNN"))
            Assert.Equal("NEVER", tmpIni.Find("MELLAFEN", "WAN"))
            Assert.Equal("YES", tmpIni.Find("MELLAFEN", "MULTISESSION"))
            Assert.True(UI.PumpUntil(Function() UI.EndProcess("Mellafen.Tests.BelriVel.exe"), 20), "BelriVel.exe beside the program was not started")
        End Using
    End Sub

    <Fact>
    Public Sub DesktopShortcutForTheSelectedConnection()
        Using tmpForm = Open("Dev")
            Dim tmpLink = Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & "/Dev.lnk"
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(tmpLink))
            ' Deleted first, so finding Arguments=Dev proves that cmdShort wrote the file.
            IO.File.Delete(tmpLink)
            tmpForm.lvwCNN.Items(0).Selected = True
            tmpForm.cmdShort.PerformClick()
            Assert.Equal("Desktop shortcut created", UI.Messages.Last())
            Assert.Contains("Arguments=Dev", IO.File.ReadAllText(tmpLink))
        End Using
    End Sub

    <Fact>
    Public Sub WithoutAnIniADefaultOneIsMade()
        UI.Reset()
        Dim tmpPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "/Mellafen/Navigator/Mellafen.INI"
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(tmpPath))
        ' Every mellafen.ini, in any letter case, is removed from beside the test program and from
        ' the common Navigator folder, so the form finds neither.
        For Each tmpIni In IO.Directory.GetFiles(Application.StartupPath).Concat(IO.Directory.GetFiles(IO.Path.GetDirectoryName(tmpPath))).Where(Function(f) IO.Path.GetFileName(f).ToLower() = "mellafen.ini")
            IO.File.Delete(tmpIni)
        Next
        cINI = New clsIni
        Using tmpForm As New frmConnections
            tmpForm.Show()
            UI.Pump(0.3)
            Assert.Empty(tmpForm.lvwCNN.Items)
        End Using
        Dim tmpText = IO.File.ReadAllText(tmpPath)
        Assert.Contains("CNN=server=[ip_address];database=[db_name];User ID=[user_id];Password=", tmpText)
        ' LOCALBIN is the startup folder's parent plus \BIN\. A startup path of C:\App\Tests gives
        ' C:\App\BIN\.
        Assert.Contains("LOCALBIN=" & IO.Path.GetDirectoryName(Application.StartupPath) & "\BIN\", tmpText)
        IO.File.Delete(tmpPath) 'an INI object with nothing loaded makes the missing file it is told to create
        ' Run on a worker task with the create flag set, and the 10000 ms wait keeps a hang from
        ' stalling the test.
        Dim tmpLoad = Threading.Tasks.Task.Run(Function() New clsIni().LoadFile(tmpPath, True))
        Assert.True(tmpLoad.Wait(10000) AndAlso tmpLoad.Result AndAlso IO.File.Exists(tmpPath))
    End Sub

    <Fact>
    Public Sub EditRenamesAConnectionAndConfigOpensTheIni()
        Using tmpForm = Open("Dev", "Prod")
            Dim tmpEdit As New frmConnectionEdit
            tmpEdit.Show()
            tmpEdit.txtName.Text = "Prod"
            tmpEdit.txtServer.Text = "other"
            tmpEdit.cmdOK.PerformClick()
            Assert.Equal("Prod already exists.", UI.Messages.Last())
            tmpEdit.Close()
            tmpEdit = New frmConnectionEdit With {.gName = "Prod"}
            tmpEdit.Show()
            Assert.Equal("a", tmpEdit.txtServer.Text) 'the refused add left Prod as it was
            tmpEdit.txtName.Text = "Test"
            tmpEdit.txtServer.Text = "other"
            tmpEdit.cmdOK.PerformClick()
            ' Renaming keeps the entry's place in the list: Prod becomes Test, after Dev.
            Assert.Equal({"Dev", "Test"}, tmpForm.lvwCNN.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
            Dim tmpIni As New BelriVel.clsIni
            tmpIni.LoadFile(IniPath)
            ' Only the start is pinned, since user and password carry over from Prod.
            Assert.StartsWith("server=other;database=SMXBASE;", tmpIni.Find("Test", "CNN"))
            Assert.Equal("NOT FOUND", tmpIni.Find("Prod", "CNN"))

            Dim tmpLog = IO.Path.Combine(IO.Path.GetTempPath(), "mellafen-stubs.log")
            ' Emptied first so that only the command line logged for this click can match.
            ' Backslashes become forward slashes before the text is compared with IniPath.
            IO.File.WriteAllText(tmpLog, "")
            tmpForm.cmdConfig.PerformClick()
            Assert.True(UI.PumpUntil(Function() IO.File.ReadAllText(tmpLog).Replace("\", "/").Contains("NOTEPAD.EXE " & IniPath), 10))
        End Using
    End Sub
End Class
