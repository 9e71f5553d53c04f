<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNetworkError
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents timCheckNetwork As System.Windows.Forms.Timer
    Friend WithEvents cmdRetry As System.Windows.Forms.Button
    Friend WithEvents cmdQuit As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblRetry As System.Windows.Forms.Label
  'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmNetworkError))
    Me.Label1 = New System.Windows.Forms.Label()
    Me.cmdRetry = New System.Windows.Forms.Button()
    Me.cmdQuit = New System.Windows.Forms.Button()
    Me.timCheckNetwork = New System.Windows.Forms.Timer(Me.components)
    Me.PictureBox1 = New System.Windows.Forms.PictureBox()
    Me.Label3 = New System.Windows.Forms.Label()
    Me.lblRetry = New System.Windows.Forms.Label()
    Me.Panel1 = New System.Windows.Forms.Panel()
    Me.Panel1.SuspendLayout()
    Me.SuspendLayout()
    '
    'Label1
    '
    Me.Label1.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label1.Location = New System.Drawing.Point(128, 24)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(336, 32)
    Me.Label1.TabIndex = 1
    Me.Label1.Text = "Reconnecting..."
    '
    'cmdRetry
    '
    Me.cmdRetry.BackColor = System.Drawing.Color.White
    Me.cmdRetry.Location = New System.Drawing.Point(32, 16)
    Me.cmdRetry.Name = "cmdRetry"
    Me.cmdRetry.Size = New System.Drawing.Size(75, 25)
    Me.cmdRetry.TabIndex = 2
    Me.cmdRetry.Text = "Retry"
    Me.cmdRetry.Visible = False
    '
    'cmdQuit
    '
    Me.cmdQuit.BackColor = System.Drawing.Color.White
    Me.cmdQuit.Location = New System.Drawing.Point(344, 16)
    Me.cmdQuit.Name = "cmdQuit"
    Me.cmdQuit.Size = New System.Drawing.Size(100, 25)
    Me.cmdQuit.TabIndex = 3
    Me.cmdQuit.Text = "Close Program"
    '
    'timCheckNetwork
    '
    Me.timCheckNetwork.Interval = 5000
    '
    'PictureBox1
    '
    Me.PictureBox1.BackColor = System.Drawing.Color.White
    Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
    Me.PictureBox1.Location = New System.Drawing.Point(16, 16)
    Me.PictureBox1.Name = "PictureBox1"
    Me.PictureBox1.Size = New System.Drawing.Size(115, 103)
    Me.PictureBox1.TabIndex = 0
    Me.PictureBox1.TabStop = False
    '
    'Label3
    '
    Me.Label3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label3.Location = New System.Drawing.Point(128, 64)
    Me.Label3.Name = "Label3"
    Me.Label3.Size = New System.Drawing.Size(336, 24)
    Me.Label3.TabIndex = 6
    Me.Label3.Text = "Your connection to the server has been interrupted."
    '
    'lblRetry
    '
    Me.lblRetry.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblRetry.Location = New System.Drawing.Point(128, 88)
    Me.lblRetry.Name = "lblRetry"
    Me.lblRetry.Size = New System.Drawing.Size(336, 24)
    Me.lblRetry.TabIndex = 7
    Me.lblRetry.Text = "Connection attempt: 2"
    '
    'Panel1
    '
    Me.Panel1.BackColor = System.Drawing.Color.CornflowerBlue
    Me.Panel1.Controls.Add(Me.cmdRetry)
    Me.Panel1.Controls.Add(Me.cmdQuit)
    Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.Panel1.Location = New System.Drawing.Point(0, 176)
    Me.Panel1.Name = "Panel1"
    Me.Panel1.Size = New System.Drawing.Size(472, 56)
    Me.Panel1.TabIndex = 8
    '
    'frmNetworkError
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
    Me.BackColor = System.Drawing.Color.White
    Me.ClientSize = New System.Drawing.Size(472, 232)
    Me.Controls.Add(Me.Panel1)
    Me.Controls.Add(Me.lblRetry)
    Me.Controls.Add(Me.Label3)
    Me.Controls.Add(Me.Label1)
    Me.Controls.Add(Me.PictureBox1)
    Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
    Me.Name = "frmNetworkError"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "Network Error"
    Me.TopMost = True
    Me.Panel1.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub
End Class
