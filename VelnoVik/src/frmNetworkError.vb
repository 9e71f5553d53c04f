' Probes the SQL Server named by the given connection string and keeps the form open until a probe
' succeeds. NetworkUp does each probe, and Load, the Retry button, the timer and the Closing
' handler all call it. A failed probe on load or on close starts the timer, which probes again
' until one succeeds. Quit records its choice in Action and ends the whole process.
Option Explicit On
Imports System.Data.SqlClient

Public Class frmNetworkError

  Public Enum Actions
    Retry = 0
    Quit = 1
  End Enum

  Public Action As Actions = Actions.Retry

  Dim ConnectionString As String
  Dim RetryCount As Integer


  Public Sub New(pConnectionString As String)

    ' This call is required by the Windows Form Designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.
    ConnectionString = pConnectionString
  End Sub

  Private Sub frmNetworkError_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    ' Starts at 1 so the first label reads "Connection attempt: 1"; each probe adds one.
    RetryCount = 1
    Me.BringToFront()
    Application.DoEvents()

    If NetworkUp() Then
      Me.Close()
    Else
      timCheckNetwork.Enabled = True
    End If


  End Sub

  Private Sub cmdRetry_Click(sender As Object, e As EventArgs) Handles cmdRetry.Click

    If NetworkUp() Then Me.Close()

  End Sub

  Private Sub cmdQuit_Click(sender As Object, e As EventArgs) Handles cmdQuit.Click

    Action = Actions.Quit

    Application.Exit()

    ' Forcibly ends this process by its own ID after the exit request.
    Shell("TASKKILL /F /PID " & System.Diagnostics.Process.GetCurrentProcess.Id, AppWinStyle.Hide)

    Me.Close()

  End Sub

  Private Sub timCheckNetwork_Tick(sender As Object, e As EventArgs) Handles timCheckNetwork.Tick

    ' The timer is stopped while the blocking probe runs so ticks cannot queue up, and it is
    ' restarted only on failure.
    timCheckNetwork.Enabled = False

    If NetworkUp() Then
      Me.Close()
    Else
      timCheckNetwork.Enabled = True
    End If

  End Sub

  Private Function NetworkUp() As Boolean

    Dim cn As SqlConnection = Nothing
    Dim da As SqlDataAdapter = Nothing
    Dim ds As New DataSet

    cmdRetry.Enabled = False
    lblRetry.Text = "Connection attempt: " & RetryCount
    Application.DoEvents()

    Try
      cn = New SqlConnection(ConnectionString)
      cn.Open()

      ' TOP 0 fetches no rows, so success only shows the server answered a query within 5 seconds.
      da = New SqlDataAdapter("SELECT TOP 0 * FROM sysobjects", cn)
      da.SelectCommand.CommandTimeout = 5

      da.Fill(ds)
      cn.Close()
      NetworkUp = True

    Catch ex As Exception
      NetworkUp = False
    Finally
      If Not cn Is Nothing Then cn.Close()
      If Not da Is Nothing Then da.Dispose()
      If Not ds Is Nothing Then ds.Dispose()
    End Try

    RetryCount += 1

    cmdRetry.Enabled = True
    Application.DoEvents()

    Return NetworkUp

  End Function

  ''' <summary>
  ''' Every close, even after a successful probe, probes again and is cancelled while the server
  ''' fails to answer; the timer then goes on probing.
  ''' </summary>
  Private Sub frmNetworkError_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

    If Not NetworkUp() Then
      e.Cancel = True
      timCheckNetwork.Enabled = True
    End If

  End Sub

End Class
