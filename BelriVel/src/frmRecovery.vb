''' <summary>
''' The recovery windows of frmDiagnostic: each lists the steps that mend what its test found.
''' </summary>
Public Class frmRecovery
    Inherits Form

    ''' <summary>
    ''' Protected, so only the recovery windows below can build it. Each passes a title and its
    ''' steps, which fill a label above a Close button in a fixed 460 by 240 dialog centred on its
    ''' parent.
    ''' </summary>
    Protected Sub New(ByVal pTitle As String, ByVal pSteps As String)
        Dim lblSteps As New Label With {.Text = pSteps, .Dock = DockStyle.Fill, .Padding = New Padding(12), .Font = New Font("Arial", 10)}
        Dim cmdClose As New Button With {.Text = "Close", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}
        Text = pTitle
        ClientSize = New Size(460, 240)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        ' Docked controls are laid out from the last added, so the button takes the bottom strip
        ' first and the label fills what is left; swapping the two Add calls would let the label
        ' take the whole client area.
        Controls.Add(lblSteps)
        Controls.Add(cmdClose)
        ' With DialogResult OK, the button closes the window when it is shown with ShowDialog, and
        ' AcceptButton lets Enter do the same.
        AcceptButton = cmdClose
    End Sub
End Class

Public Class frmRecoveryEthernet
    Inherits frmRecovery
    Public Sub New()
        ' The steps are joined with vbCrLf so each one shows on its own line in the label.
        MyBase.New("Recovery - Ethernet Connectivity",
            "1. Check that the network cable is plugged in, or that Wi-Fi is connected." & vbCrLf &
            "2. Turn the network adapter off and on again." & vbCrLf &
            "3. Restart the computer." & vbCrLf &
            "4. If the test still fails, call your network support.")
    End Sub
End Class

Public Class frmRecoveryTCP
    Inherits frmRecovery
    Public Sub New()
        MyBase.New("Recovery - TCP/IP Port",
            "1. Check the server name and port of the connection (Connections)." & vbCrLf &
            "2. Connect to the VPN if the server is outside this network." & vbCrLf &
            "3. Make sure the firewall lets this computer reach the server's port." & vbCrLf &
            "4. If the test still fails, call your network support.")
    End Sub
End Class

Public Class frmRecoverySQL
    Inherits frmRecovery
    Public Sub New()
        MyBase.New("Recovery - SQL Connectivity",
            "1. Check the database, user and password of the connection (Connections)." & vbCrLf &
            "2. Make sure the SQL Server service is running on the server." & vbCrLf &
            "3. Run the TCP/IP Port test; it must pass first." & vbCrLf &
            "4. If the test still fails, call your database support.")
    End Sub
End Class
