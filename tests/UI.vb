Imports System.Reflection

''' <summary>
''' Drives forms as a user would: pumps the message loop until a condition holds, and answers every
''' message box that comes up (its text is kept in Messages) with the button that Answer names.
''' </summary>
Public Module UI
    Public Messages As New List(Of String)
    Public Answer As DialogResult = DialogResult.Cancel
    Public OnDialog As Action(Of Form)
    'Windows that wait for an answer without being modal (the connections manager's error dialogs).
    Private ReadOnly Waiting As String() = {"frmBTErr", "frmNetworkError"}
    Private WithEvents Watcher As Timer
    Private Busy As Boolean 'an OnDialog handler is running: its dialog stays open

    Public Sub Reset()
        For k = 1 To 20 'what the last test's windows left in the queue is done with before this test starts
            Try
                Application.DoEvents()
            Catch ex As ObjectDisposedException
            End Try
        Next
        Messages.Clear()
        Answer = DialogResult.Cancel
        OnDialog = Nothing
        If Watcher Is Nothing Then
            Watcher = New Timer With {.Interval = 50}
            Watcher.Start()
            'an error in an event handler is noted as the program's window would show it, not thrown into the next test
            AddHandler Application.ThreadException, Sub(s, e) Messages.Add("Exception: " & e.Exception.Message)
        End If
    End Sub

    'Only the topmost window is answered: a message box is closed, a dialog goes to OnDialog or is cancelled.
    Private Sub Watcher_Tick(sender As Object, e As EventArgs) Handles Watcher.Tick
        Dim tmpForm As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Visible)
        If tmpForm Is Nothing Then Return
        If tmpForm.GetType().Name = "MessageBoxForm" Then
            Dim tmpText = tmpForm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(tmpForm)
            Messages.Add(tmpText)
            tmpForm.DialogResult = Answer
            tmpForm.Close()
        ElseIf (tmpForm.Modal OrElse Waiting.Contains(tmpForm.Name)) AndAlso OnDialog IsNot Nothing Then
            Dim tmpHandler = OnDialog
            OnDialog = Nothing
            Busy = True
            tmpForm.BeginInvoke(Sub() 'after this tick, so that its own message boxes are answered too
                                    Try
                                        tmpHandler(tmpForm)
                                    Finally
                                        Busy = False
                                    End Try
                                End Sub)
        ElseIf tmpForm.Modal AndAlso Not Busy Then 'a dialog that the test did not expect is noted and cancelled
            Messages.Add(tmpForm.Name)
            tmpForm.DialogResult = DialogResult.Cancel
            tmpForm.Close()
        End If
    End Sub

    ''' <summary>Pumps the message loop until pDone is true; False when pSeconds pass first.</summary>
    Public Function PumpUntil(pDone As Func(Of Boolean), Optional pSeconds As Integer = 20) As Boolean
        Dim tmpEnd = Now.AddSeconds(pSeconds)
        Do Until pDone()
            If Now > tmpEnd Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        Return True
    End Function

    Public Sub Pump(pSeconds As Double)
        Dim tmpEnd = Now.AddSeconds(pSeconds)
        PumpUntil(Function() Now > tmpEnd, CInt(pSeconds) + 1)
    End Sub

    ''' <summary>Ends the processes whose command line matches pPattern (pkill -f); True when there was one.</summary>
    Public Function EndProcess(pPattern As String) As Boolean
        Dim p = Process.Start("pkill", "-f " & pPattern)
        p.WaitForExit()
        Return p.ExitCode = 0
    End Function

    Public Function Field(pObject As Object, pName As String) As Object
        Return pObject.GetType().GetField(pName, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(pObject)
    End Function
End Module
