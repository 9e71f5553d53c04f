Imports Xunit
Imports BelriVel

''' <summary>frmDiagnostic from the sign-on's wrench, and the connection-lost panel (clsRetry).</summary>
Public Class BelriVelDiagnosticTests
    <Fact>
    Public Sub DiagnosticsTestTheServerAndOfferRecovery()
        Dim tmpLog As String() = Nothing
        Dim tmpRecovery As New List(Of String)
        ' The desktop folder is fixed for the shortcut; the later ReadAllText on this path proves
        ' that the Create Shortcut button wrote the file.
        Dim tmpLink = Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & "/Mellafen Clinical Navigator.lnk"
        ' File.Delete throws when the folder is missing but not when only the file is, so the
        ' folder is created first; deleting the file means an old shortcut can't satisfy the check
        ' at the end.
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(tmpLink))
        IO.File.Delete(tmpLink)
        ' The Connections button is expected to start this program from the startup folder; the
        ' pkill poll at the end looks for a running VelnoVik.exe to prove it.
        gLocalFilePath = IO.Path.Combine(Application.StartupPath, "VelnoVik.exe") 'as a fresh start has it
        ' The copy sits in its own temp folder with no INI beside it, so it stops at its message
        ' and keeps running until End All Navigators ends it.
        Dim tmpOtherExe = IO.Path.Combine(IO.Path.GetTempPath(), "mellafen-endall", "BelriVel.exe") 'a copy with no INI beside it stays at its message
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(tmpOtherExe))
        IO.File.Copy(Db.Root & "/build/BelriVel/BelriVel.exe", tmpOtherExe, True)
        ' Started through the launcher named BelriVel with the copied exe as its argument, so the
        ' new process is listed under the name BelriVel.
        Dim tmpOther = Process.Start(Db.Root & "/build/BelriVel/BelriVel", tmpOtherExe) 'another sign-on, through the runtime named BelriVel as the README starts it
        ' Waiting until the process shows up under that name gives End All a real target; without
        ' it, the WaitForExit below could pass on a process that never appeared.
        Assert.True(UI.PumpUntil(Function() Process.GetProcessesByName("BelriVel").Any(Function(p) p.Id = tmpOther.Id)))
        Using tmpForm = BelriVelSignOnTests.OpenSignOn()
            ' The watcher in UI hands the modal frmDiagnostic to this handler after its own tick,
            ' so message boxes raised by the buttons below are still answered.
            UI.OnDialog = Sub(d)
                              Dim tmpDiag = CType(d, frmDiagnostic)
                              tmpDiag.cmdRunAll.PerformClick()
                              tmpLog = tmpDiag.lvLog.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & "=" & i.SubItems(1).Text).ToArray()
                              ' The watcher clears OnDialog after each use, so a fresh handler is
                              ' set before every click; each one records the dialog's type name
                              ' and closes it, keeping the click order in tmpRecovery.
                              For Each tmpButton In {tmpDiag.cmdRecoveryEthernet, tmpDiag.cmdRecoveryTCP, tmpDiag.cmdRecoverySQL}
                                  UI.OnDialog = Sub(r)
                                                    tmpRecovery.Add(r.GetType().Name)
                                                    r.Close()
                                                End Sub
                                  tmpButton.PerformClick()
                              Next
                              tmpDiag.cmdCreateShortcut.PerformClick()
                              tmpDiag.cmdEndAll.PerformClick()
                              Assert.Equal("End process completed.", tmpDiag.lblStatus.Text)
                              ' Up to 10 seconds are allowed for the other sign-on process to end
                              ' after End All reports completion.
                              Assert.True(tmpOther.WaitForExit(10000), "End All Navigators left the other BelriVel running")
                              ' Connections is clicked last, so the connections manager it starts
                              ' is still running for the pkill check after the form is closed.
                              tmpDiag.cmdConnections.PerformClick()
                          End Sub
            ' cmdConfig_Click is private, so it is called through reflection; it opens
            ' frmDiagnostic, which the handler above drives while it is shown.
            GetType(frmMain2).GetMethod("cmdConfig_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(tmpForm, {Nothing, Nothing})
        End Using
        Assert.Equal(3, tmpLog.Length)
        Assert.Matches("^Check Ethernet=(Passed|Failed)$", tmpLog(0))
        Assert.Equal("Check server port 127.0.0.1," & Db.Port & "=Passed", tmpLog(1))
        Assert.Equal("Check SQL Connectivity 127.0.0.1," & Db.Port & "=Passed", tmpLog(2))
        Assert.Equal({"frmRecoveryEthernet", "frmRecoveryTCP", "frmRecoverySQL"}, tmpRecovery)
        Assert.Equal("Shortcut created.", UI.Messages.Last())
        Assert.Contains("TargetPath=" & Application.StartupPath & "/BelriVel.exe", IO.File.ReadAllText(tmpLink))
        ' This polls for up to 10 seconds. pkill exits with 0 only when its pattern matched a
        ' process, so success both proves the connections manager was started and ends it.
        Assert.True(UI.PumpUntil(Function()
                                     Dim tmpKill = Process.Start("pkill", "-f Mellafen.Tests.VelnoVik.exe")
                                     tmpKill.WaitForExit()
                                     Return tmpKill.ExitCode = 0 'a VelnoVik.exe was running
                                 End Function, 10), "the connections manager was not started")
    End Sub

    <Fact>
    Public Sub ConnectionLostPanelWaitsForTheServerAndTheQueryGoesOn()
        Using tmpForm = BelriVelSignOnTests.OpenSignOn()
            Dim tmpPanel As PictureBox = Nothing
            ' The SQL process is killed now and restarted 4 seconds later on another thread, so
            ' the lookup that leaving the user field triggers first meets a dead server.
            Db.RestartSql(4)
            tmpForm.txtUserID.Text = "ADMIN"
            Dim tmpLeave = GetType(frmMain2).GetMethod("txtUserID_Leave", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            ' A WinForms timer ticks only while messages are pumped, which happens inside the
            ' Invoke below while the program waits to reconnect; the first visible yellow
            ' PictureBox it sees is kept.
            Dim tmpWatch As New Timer With {.Interval = 100}
            AddHandler tmpWatch.Tick, Sub()
                                          If tmpPanel Is Nothing Then tmpPanel = tmpForm.Controls.OfType(Of PictureBox).FirstOrDefault(Function(p) p.Visible AndAlso p.BackColor = Color.Yellow)
                                      End Sub
            tmpWatch.Start()
            ' Invoke returns only once the lookup has finished, which by then has to be against
            ' the restarted server.
            tmpLeave.Invoke(tmpForm, {Nothing, Nothing})
            tmpWatch.Stop()
            Assert.NotNull(tmpPanel)
            Assert.False(tmpPanel.Visible)
            ' The user's location was still filled in after the reconnect, so the interrupted
            ' query went on rather than being dropped.
            Assert.Equal("NORTH", tmpForm.cmbLocation.ComboBox1.Text)
            SqlClient.SqlConnection.ClearAllPools() 'the connections of the stopped server are gone
        End Using
    End Sub
End Class
