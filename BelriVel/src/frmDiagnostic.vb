' Runs connectivity diagnostics (a network adapter check, a TCP probe of the server port, and a
' database connection attempt) and writes a pass or fail row for each into a list view. The three
' checks can run one at a time or together, and a shared flag keeps the log from being cleared
' between them during a combined run. The form also opens recovery dialogs, ends other running
' instances of the program, creates a desktop shortcut and launches the file at gLocalFilePath. A
' nested helper class clips a control to a rounded rectangle each time that control paints.
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Net.NetworkInformation
Imports System.Net.Sockets
Imports IWshRuntimeLibrary

Public Class frmDiagnostic
    ''' <summary>
    ''' Set only while cmdRunAll_Click is running, so each check handler keeps earlier rows instead
    ''' of clearing the log.
    ''' </summary>
    Private flgRunAll As Boolean
    Private cPnlEndAll As clsControlRound
    Private cpnlCreateShortcut As clsControlRound

    Private Sub frmDiagnostic_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        lblStatus.Text = ""
    End Sub

    ''' <summary>
    ''' Returns True at the first usable IPv4 address found; any exception during enumeration gives
    ''' False.
    ''' </summary>
    Private Function Ethernet_Check() As Boolean
        Try
            Dim j As Integer

            For Each adapter In System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()
                With adapter
                    If .OperationalStatus = Net.NetworkInformation.OperationalStatus.Up Then
                        ' Only Ethernet and Wi-Fi adapters count, so loopback, tunnel and other
                        ' interface types are skipped.
                        If .NetworkInterfaceType <> Net.NetworkInformation.NetworkInterfaceType.Ethernet And
                    .NetworkInterfaceType <> Net.NetworkInformation.NetworkInterfaceType.Wireless80211 Then Continue For
                        Dim Info As Net.NetworkInformation.IPInterfaceProperties = .GetIPProperties()
                        Dim UniCast As Net.NetworkInformation.UnicastIPAddressInformationCollection = Info.UnicastAddresses

                        If UniCast.Count > 0 Then


                            For j = 0 To UniCast.Count - 1
                                With UniCast.Item(j)

                                    ' IPv6 entries are ignored, so an adapter with only IPv6
                                    ' addresses fails the check.
                                    If .Address.AddressFamily <> System.Net.Sockets.AddressFamily.InterNetwork Then
                                        Continue For
                                    Else
                                        If Mid(.Address.ToString, 1, 3) = "169" Then
                                            Continue For
                                        Else
                                            Return True
                                        End If

                                    End If

                                End With
                            Next

                        Else
                            Continue For
                        End If
                    End If
                End With
            Next
            Return False
        Catch ex As Exception

            Return False
        End Try

    End Function

    ''' <summary>
    ''' Runs the three checks in a fixed order (adapter, port, database) into one cleared log, then
    ''' resets the flag so later single clicks clear the log again.
    ''' </summary>
    Private Sub cmdRunAll_Click(sender As Object, e As EventArgs) Handles cmdRunAll.Click

        flgRunAll = True
        lvLog.Items.Clear()
        cmdEthernet_Click(Nothing, Nothing)
        cmdPort_Click(Nothing, Nothing)
        cmdCNN_Click(Nothing, Nothing)
        flgRunAll = False
    End Sub

    Private Sub cmdEthernet_Click(sender As Object, e As EventArgs) Handles cmdEthernet.Click
        If flgRunAll = False Then lvLog.Items.Clear()


        If Ethernet_Check() = True Then
            lvLog_Add("Check Ethernet", "Passed")
        Else
            lvLog_Add("Check Ethernet", "Failed")
        End If


    End Sub

    Private Sub cmdPort_Click(sender As Object, e As EventArgs) Handles cmdPort.Click
        If flgRunAll = False Then lvLog.Items.Clear()

        If Port_Open(gServer) Then
            lvLog_Add("Check server port " & gServer, "Passed")
        Else
            lvLog_Add("Check server port " & gServer, "Failed")
        End If
    End Sub


    Private Sub cmdCNN_Click(sender As Object, e As EventArgs) Handles cmdCNN.Click
        If flgRunAll = False Then lvLog.Items.Clear()

        If cCN_Check() Then
            lvLog_Add("Check SQL Connectivity " & gServer, "Passed")
        Else
            lvLog_Add("Check SQL Connectivity " & gServer, "Failed")
        End If

    End Sub

    ''' <summary>
    ''' Adds one row to the log, with the message in the first column and the status in the second.
    ''' </summary>
    Private Sub lvLog_Add(pMsg As String, pStatus As String)
        Dim LiListItem As New ListViewItem


        LiListItem.Text = pMsg
        LiListItem.SubItems.Add(pStatus)
        lvLog.Items.Add(LiListItem)


    End Sub
    ''' <summary>
    ''' Passes when clsCN can be built from gCNNStr without throwing. Any exception is reported as a
    ''' failure, and on success the new object replaces cCN.
    ''' </summary>
    Private Function cCN_Check() As Boolean
        Try
            cCN = New clsCN(gCNNStr)


            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Splits a "host,port" server string. For "db01,1444" it tries host "db01" on port 1444, and
    ''' with no comma, as in "db01", it uses 1433, the usual SQL Server port.
    ''' </summary>
    Private Function Port_Open(pServer As String) As Boolean
        Dim TcpClient As TcpClient = Nothing
        Dim SrvHost As String
        Dim SrvPort As String

        Dim Pos As Integer
        Try
            Pos = InStr(pServer, ",")
            If Pos > 0 Then
                SrvHost = Mid(pServer, 1, Pos - 1)
                SrvPort = Mid(pServer, Pos + 1)
            Else
                SrvHost = pServer
                SrvPort = "1433"
            End If
            ' The TcpClient constructor connects synchronously, so reaching the next line means
            ' the port accepted a connection.
            TcpClient = New TcpClient(SrvHost, SrvPort)
            Return True
        Catch ex As SocketException

            Return False
        Finally
            If Not (TcpClient Is Nothing) Then
                TcpClient.Close()
            End If
        End Try
    End Function

    Private Sub pnlEndAll_Paint(sender As Object, e As PaintEventArgs)

    End Sub

    ''' <summary>
    ''' Ends every process named BelriVel except this one, so the diagnostic screen stays open.
    ''' </summary>
    Private Sub pnlEndAll_Click(sender As Object, e As EventArgs)
        Dim Navs() As Process = Process.GetProcessesByName("BelriVel")
        For Each nav As Process In Navs
            If nav.Id = Process.GetCurrentProcess.Id Then Continue For
            nav.Kill()
        Next
        lblStatus.Text = "End process completed."

    End Sub

    Private Sub lblEndAll_Click(sender As Object, e As EventArgs)
        pnlEndAll_Click(Nothing, Nothing)
    End Sub

    Private Sub pnlCreateShortcut_Paint(sender As Object, e As PaintEventArgs)

    End Sub

    Private Sub pnlCreateShortcut_Click(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Writes a .lnk file to the current user's desktop through the Windows Script Host COM object,
    ''' pointing at the executable in the startup folder.
    ''' </summary>
    Public Function CreateShortCutOnDesktop() As Boolean
        Dim pTargetPath As String = Path.Combine(System.Windows.Forms.Application.StartupPath, "BelriVel.exe")
        Dim pShortCutPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & "\Mellafen Clinical Navigator.lnk"
        Dim pObjShell As New WshShell()
        Dim pObjShortCut As WshShortcut = DirectCast(pObjShell.CreateShortcut(pShortCutPath), WshShortcut)
        With pObjShortCut
            .TargetPath = pTargetPath
            ' Window style 1 opens the target in a normal window, and ",0" on the icon path picks
            ' the executable's first icon.
            .WindowStyle = 1
            .Description = "BelriVel"
            .IconLocation = pTargetPath + ",0"
            .WorkingDirectory = Application.StartupPath
            .Arguments = ""
            .Save()
        End With
        pObjShortCut = Nothing
    End Function

    Private Sub cmdRecoveryEthernet_Click(sender As Object, e As EventArgs) Handles cmdRecoveryEthernet.Click


        Dim frmRecov As New frmRecoveryEthernet
        frmRecov.ShowDialog()
    End Sub

    Private Sub cmdRecoveryTCP_Click(sender As Object, e As EventArgs) Handles cmdRecoveryTCP.Click


        Dim frmRecov As New frmRecoveryTCP
        frmRecov.ShowDialog()

    End Sub

    Private Sub cmdRecoverySQL_Click(sender As Object, e As EventArgs) Handles cmdRecoverySQL.Click

        Dim frmRecov As New frmRecoverySQL
        frmRecov.ShowDialog()
    End Sub

    Private Sub cmdCreateShortcut_Click(sender As Object, e As EventArgs) Handles cmdCreateShortcut.Click
        CreateShortCutOnDesktop()
        MsgBox("Shortcut created.", vbOKOnly, "Shortcut created")
    End Sub

    ''' <summary>
    ''' Ends every other process with the same name, comparing each process ID against the current
    ''' one so this form stays open.
    ''' </summary>
    Private Sub cmdEndAll_Click(sender As Object, e As EventArgs) Handles cmdEndAll.Click
        Dim Navs() As Process = Process.GetProcessesByName("BelriVel")
        For Each nav As Process In Navs
            If nav.Id = Process.GetCurrentProcess.Id Then Continue For
            nav.Kill()
        Next
        lblStatus.Text = "End process completed."

    End Sub

    ''' <summary>
    ''' Starts the program at gLocalFilePath with a focused normal window, then closes this form.
    ''' </summary>
    Private Sub cmdConnections_Click(sender As Object, e As EventArgs) Handles cmdConnections.Click
        Shell(gLocalFilePath, AppWinStyle.NormalFocus)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Holds a control and a corner size, and hooks the control's Paint event in its constructor so
    ''' the clipping region is rebuilt on every repaint.
    ''' </summary>
    Public Class clsControlRound
        Private gControl As Control
        Private gEdge As Integer
        Public Sub New(pControl As Control, pEdge As Integer)
            gControl = pControl
            gEdge = pEdge


            AddHandler gControl.Paint, AddressOf Control_Paint

        End Sub

        Private Sub Control_Paint(sender As Object, e As PaintEventArgs)

            e.Graphics.SmoothingMode = SmoothingMode.AntiAlias

            ' Setting Region clips both drawing and mouse hits to the rounded shape, and
            ' rebuilding it at each paint follows any size change.
            gControl.Region = New Region(Round_Edges(gControl))

        End Sub
        ''' <summary>
        ''' Traces the outline clockwise from the top-left corner. gEdge is the width and height of
        ''' each corner arc's bounding box, so the corner radius is gEdge/2. GraphicsPath joins each
        ''' segment to the end of the previous one, which closes the short gaps between the arcs and
        ''' the lines.
        ''' </summary>
        Private Function Round_Edges(pControl As Control) As GraphicsPath

            Dim _Path As New GraphicsPath

            _Path.StartFigure()
            ' The corner arcs use start angles of 180, 270, 0 and 90 degrees, each sweeping 90,
            ' for the top-left, top-right, bottom-right and bottom-left corners. For a 100 by 40
            ' control with gEdge 20, the top line runs from x 20 to 80.
            _Path.AddArc(0, 0, gEdge, gEdge, 180, 90)

            _Path.AddLine(gEdge, 0, pControl.Width - gEdge, 0)

            _Path.AddArc(pControl.Width - gEdge, -1, gEdge, gEdge, 270, 90)

            _Path.AddLine(pControl.Width, gEdge, pControl.Width, pControl.Height - gEdge)


            _Path.AddArc(pControl.Width - gEdge, pControl.Height - gEdge, gEdge, gEdge, 0, 90)


            _Path.AddLine(pControl.Width - gEdge, pControl.Height, gEdge, pControl.Height)


            _Path.AddArc(0, pControl.Height - gEdge, gEdge, gEdge, 90, 90)


            _Path.AddLine(0, pControl.Height - gEdge, 0, gEdge)

            _Path.CloseFigure()



            Return _Path

        End Function

    End Class
End Class
