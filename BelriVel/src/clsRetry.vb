Imports VB = Microsoft.VisualBasic



''' <summary>
''' Shows a yellow banner with a Retry button over the container and keeps reopening the given
''' connection until it succeeds. It then hides itself and sets flgOK, which clsCN and clsDS poll.
''' </summary>
Public Class clsRetry
    Private WithEvents gPic As New PictureBox
    Dim gLabel As New Label
    Private WithEvents gCmd As New System.Windows.Forms.Button
    Dim gContainer As Object
    Dim gRetryCount As Integer
    Dim gSQLCNN As System.Data.SqlClient.SqlConnection
    Dim gControl As Control
    Private WithEvents gTimNetworkUP As Timer
    Public flgOK As Boolean
    Dim Initialized As Boolean


    Public Sub New(pCNN As SqlClient.SqlConnection, _
            pContainer As Object)
        gContainer = pContainer

        gSQLCNN = pCNN

    End Sub
    ''' <summary>
    ''' Builds the banner and creates the timer only on the first Show. gContainer is an Object, so
    ''' Controls.Add is bound at run time, and when it is Nothing the banner is placed in no
    ''' container.
    ''' </summary>
    Private Sub Initialize()
        If Initialized = False Then
            Initialized = True
            If gContainer IsNot Nothing Then
                gContainer.controls.add(gPic)
            End If


            gPic.Top = 10
            gPic.Left = 10
            gPic.Width = 375
            gPic.Height = 58
            gPic.BackColor = Drawing.Color.Yellow
            gPic.BorderStyle = BorderStyle.FixedSingle
            gPic.BringToFront()

            gLabel.AutoSize = True
            gLabel.Text = "Connection failure. Waiting for network connection."
            gLabel.Left = 10
            gLabel.Font = New Drawing.Font("ARIAL", 10, FontStyle.Regular)

            gPic.Controls.Add(gLabel)

            gCmd.Top = 25
            gCmd.Left = 160
            gCmd.Text = "Retry"
            gCmd.BackColor = Drawing.Color.LightGray
            gPic.Controls.Add(gCmd)

            gTimNetworkUP = New Timer
            gTimNetworkUP.Interval = 100
            gTimNetworkUP.Enabled = True

        End If
    End Sub

    Private Sub gCmd_Click(sender As Object, e As EventArgs) Handles gCmd.Click
        gTimNetworkUP.Enabled = False 'this retry replaces the pending one
        ' A manual retry starts the attempt count again at 1.
        gRetryCount = 1
        CNN_Retry()
    End Sub

    Private Sub gTimNetworkUP_Tick(sender As Object, e As EventArgs) Handles gTimNetworkUP.Tick
        'Stop Timer
        gTimNetworkUP.Enabled = False

        'Check if the network is up yet
        Dim network As Boolean = Net.NetworkInformation.NetworkInterface.GetIsNetworkAvailable()
        ' The timer was stopped first so another tick cannot re-enter a slow Open inside
        ' CNN_Retry. While no network interface is up, it checks again every 100 ms.
        If network = True Then
            CNN_Retry()
        Else
            gLabel.Text = "Network failure. Waiting for network connection."
            gTimNetworkUP.Interval = 100
            gTimNetworkUP.Enabled = True

        End If

    End Sub

    Private Sub CNN_Retry()

        If gRetryCount = 0 Then gRetryCount = 1
        gLabel.Text = "(Attempt - " & gRetryCount & ") Retrying connection to server."
        ' DoEvents repaints the label before Open blocks the UI thread.
        Application.DoEvents()

        Try
            ' Open throws on a connection that is already open, so it is closed first.
            If gSQLCNN.State = ConnectionState.Open Then gSQLCNN.Close()
            gSQLCNN.Open()

            gPic.Visible = False
            flgOK = True
        Catch
            ' Attempts 1 to 19 wait 3 seconds before the next tick; attempt 20 onward waits 30
            ' seconds.
            If gRetryCount < 20 Then
                gLabel.Text = "(Attempts - " & gRetryCount & ") Connection failed.  Waiting 3 secs to retry."
                Application.DoEvents()
                gTimNetworkUP.Interval = 3000
                gTimNetworkUP.Enabled = True
            Else
                gLabel.Text = "(Attempts - " & gRetryCount & ") Connection failed.  Waiting 30 secs to retry."
                Application.DoEvents()
                gTimNetworkUP.Interval = 30000
                gTimNetworkUP.Enabled = True
            End If
        End Try

        ' Counted after every attempt, successful or not. Show resets it only when the banner was
        ' hidden.
        gRetryCount += 1

    End Sub

    Public Sub Show()
        Initialize()
        gLabel.Text = "Network failure. Waiting for network connection."

        flgOK = False
        ' A Show while the banner is already up keeps the current count, so repeated failures keep
        ' their longer wait.
        If gPic.Visible = False Then
            gRetryCount = 1
        End If
        gPic.Visible = True
        gTimNetworkUP.Enabled = True

    End Sub

End Class
