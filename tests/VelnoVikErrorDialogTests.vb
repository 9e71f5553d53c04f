Imports Xunit
Imports VelnoVik

''' <summary>The connections manager's error dialog (frmBTErr) and network-error dialog, as its data layer shows them.</summary>
Public Class VelnoVikErrorDialogTests
    'Notes the dialog's error text and which buttons its mask enabled, then clicks pButton (Nothing: none).
    Private Function Answer(pButton As Func(Of frmBTErr, Button)) As Action(Of Form)
        Return Sub(f)
                   Dim tmpDialog = CType(f, frmBTErr)
                   UI.Messages.Add(tmpDialog.lblError.Text)
                   ' Enabled flags in the order Ignore, Retry, Cancel, for example True,True,True.
                   UI.Messages.Add(String.Join(",", {tmpDialog.cmdIgnore, tmpDialog.cmdRetry, tmpDialog.cmdCancel}.Select(Function(b) b.Enabled)))
                   If pButton IsNot Nothing Then pButton(tmpDialog).PerformClick()
               End Sub
    End Function

    <Fact>
    Public Sub ErrorDialogAnswersWithTheButtonsOfItsMask()
        UI.Reset()
        cFrmBTErr = New frmBTErr
        UI.OnDialog = Answer(Function(d) d.cmdIgnore)
        ' With mask 7, all three buttons are enabled, and the Ignore click makes pRtn IGNORE.
        cFrmBTErr.ErrorEvent("Quick error", 7)
        Assert.Equal("IGNORE", cFrmBTErr.pRtn)
        ' The error text begins with the calling class and method, taken from the stack, then a
        ' blank line and the message.
        Assert.Equal("VelnoVikErrorDialogTests:ErrorDialogAnswersWithTheButtonsOfItsMask" & vbCrLf & vbCrLf & "Quick error", UI.Messages(0))
        Assert.Equal("True,True,True", UI.Messages(1))
        Assert.Equal("VelnoVikErrorDialogTests", cFrmBTErr.lvStack.Items(0).Text)

        UI.OnDialog = Answer(Function(d) d.cmdRetry)
        cFrmBTErr.ErrorEvent("Again", 6)
        Assert.Equal("RETRY", cFrmBTErr.pRtn)
        ' Index 3 is the second call's button line, and mask 6 leaves Ignore disabled.
        Assert.Equal("False,True,True", UI.Messages(3))

        UI.OnDialog = Answer(Nothing)
        cFrmBTErr = New frmBTErr
        Dim tmpStart = Now
        ' Nothing is clicked. With 2 as the sixth argument, the call still ends with RETRY,
        ' flgRetry set and Retrying shown, after between 2 and 10 seconds.
        cFrmBTErr.ErrorEvent("Auto", 6, , , , 2)
        Assert.True(cFrmBTErr.flgRetry)
        Assert.Equal("RETRY", cFrmBTErr.pRtn)
        Assert.Equal("Retrying", cFrmBTErr.Status.Text)
        Assert.InRange(Now.Subtract(tmpStart).TotalSeconds, 2, 10)
    End Sub

    <Fact>
    Public Sub QueriesThatFailShowTheErrorDialogAndRetry()
        UI.Reset()
        cFrmBTErr = New frmBTErr
        Dim tmpCNN As New clsCNN(Db.CNN)
        ' Open_CEH lets the SqlException reach the caller instead of showing the dialog.
        Assert.Throws(Of SqlClient.SqlException)(Function() tmpCNN.Open_CEH("SELECT * FROM NoSuchTable"))
        Dim tmpTries = 0
        UI.OnDialog = Sub(f)
                          tmpTries += 1
                          UI.Messages.Add(CType(f, frmBTErr).lblError.Text)
                          ' Creating the table during the first dialog means the retried query
                          ' succeeds, so one dialog is enough and the result is an empty table.
                          If tmpTries = 1 Then Db.Exec("CREATE TABLE LateTable (ID INT)")
                          CType(f, frmBTErr).cmdRetry.PerformClick()
                      End Sub
        Dim tmpDS = tmpCNN.OpenRetry("SELECT * FROM LateTable")
        Assert.Equal(1, tmpTries)
        Assert.Contains("Invalid object name 'LateTable'.", UI.Messages(0))
        Assert.Equal(0, tmpDS.Tables(0).Rows.Count)
    End Sub

    <Fact>
    Public Sub ServerThatDoesNotAnswerBringsTheErrorDialog()
        UI.Reset()
        cFrmBTErr = New frmBTErr
        UI.OnDialog = Sub(f)
                          UI.Messages.Add(CType(f, frmBTErr).lblError.Text)
                          ' The first handler swaps in one that only notes "again" and clicks
                          ' nothing. After Retry, the second dialog therefore stays open until the
                          ' timer answers it.
                          UI.OnDialog = Sub(g) UI.Messages.Add("again")
                          CType(f, frmBTErr).cmdRetry.PerformClick()
                      End Sub
        ' A forms Timer ticks on the UI thread, so it can reach the dialog while it is shown. It
        ' enables Ignore before clicking, since the dialog's mask may leave Ignore disabled.
        Dim tmpThread As New Timer With {.Interval = 3000}
        AddHandler tmpThread.Tick, Sub()
                                       tmpThread.Stop()
                                       Dim tmpDialog = Application.OpenForms.OfType(Of frmBTErr).FirstOrDefault(Function(f) f.Visible)
                                       If tmpDialog IsNot Nothing Then tmpDialog.cmdIgnore.Enabled = True : tmpDialog.cmdIgnore.PerformClick()
                                   End Sub
        tmpThread.Start()
        Dim tmpCNN As New clsCNN("server=127.0.0.1,14337;database=SMXBASE;User ID=sa;Password=x;Connect Timeout=1")
        ' The caller recorded is the clsCNN constructor, and when the constructor returns, the
        ' connection is closed.
        Assert.StartsWith("clsCNN:.ctor" & vbCrLf & vbCrLf & "Error connecting to SQL database", UI.Messages(0))
        Assert.Contains("again", UI.Messages)
        Assert.Equal(ConnectionState.Closed, tmpCNN.gCNN.State)
    End Sub

    <Fact>
    Public Sub NetworkErrorDialogProbesUntilTheServerAnswers()
        UI.Reset()
        Using tmpDialog As New frmNetworkError("server=127.0.0.1,14337;database=SMXBASE;User ID=sa;Password=x;Connect Timeout=1")
            tmpDialog.Show()
            ' lblRetry counts probes, and reaching attempt 3 within 30 shows that the dialog keeps
            ' trying.
            Assert.True(UI.PumpUntil(Function() tmpDialog.lblRetry.Text = "Connection attempt: 3", 30))
            tmpDialog.Close()
            Assert.True(tmpDialog.Visible) 'closing is refused while the server does not answer
        End Using
        Using tmpDialog As New frmNetworkError(Db.CNN)
            tmpDialog.Show()
            Assert.True(UI.PumpUntil(Function() Not tmpDialog.Visible, 10))
            ' Against a server that answers, the dialog hides itself and reports Retry.
            Assert.Equal(frmNetworkError.Actions.Retry, tmpDialog.Action)
        End Using
    End Sub
End Class
