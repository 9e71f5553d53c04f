''' <summary>
''' The launcher's wrench: shows where the Navigator is installed and the INI that it reads.
''' </summary>
Public Class frmAdvanced
    Inherits Form

    ''' <summary>
    ''' The dialog is built entirely in code. A label that fills the form shows three paths under
    ''' the common application data folder, and a Close button sits at the bottom.
    ''' </summary>
    Public Sub New()
        Dim tmpFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Mellafen"
        Dim lblInfo As New Label With {.Dock = DockStyle.Fill, .Padding = New Padding(12), .Font = New Font("Arial", 10),
            .Text = "Navigator: " & tmpFolder & "\Navigator" & vbCrLf & vbCrLf & "Programs: " & tmpFolder & "\Bin" & vbCrLf & vbCrLf & "Settings: " & tmpFolder & "\Navigator\Mellafen.INI"}
        Dim cmdClose As New Button With {.Text = "Close", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}
        Text = "Advanced"
        ClientSize = New Size(480, 200)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        Controls.Add(lblInfo)
        Controls.Add(cmdClose)
        ' Because AcceptButton is set and the button's DialogResult is OK, pressing Enter closes
        ' the dialog when it is shown with ShowDialog.
        AcceptButton = cmdClose
    End Sub
End Class
