<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain2
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain2))
        Me.cmdSignIn = New System.Windows.Forms.Button()
        Me.lblError = New System.Windows.Forms.Label()
        Me.cmdConfig = New System.Windows.Forms.Button()
        Me.pbxBackground = New System.Windows.Forms.PictureBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.chkShowPW = New System.Windows.Forms.CheckBox()
        Me.timFocus = New System.Windows.Forms.Timer(Me.components)
        Me.txtPassword = New ZalreLix.cntrlTextBox()
        Me.txtUserID = New ZalreLix.cntrlTextBox()
        CType(Me.pbxBackground, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdSignIn
        '
        Me.cmdSignIn.BackColor = System.Drawing.Color.FromArgb(CType(CType(152, Byte), Integer), CType(CType(203, Byte), Integer), CType(CType(243, Byte), Integer))
        Me.cmdSignIn.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdSignIn.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(160, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cmdSignIn.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(176, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.cmdSignIn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdSignIn.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSignIn.ForeColor = System.Drawing.Color.White
        Me.cmdSignIn.Location = New System.Drawing.Point(388, 253)
        Me.cmdSignIn.Name = "cmdSignIn"
        Me.cmdSignIn.Size = New System.Drawing.Size(218, 44)
        Me.cmdSignIn.TabIndex = 3
        Me.cmdSignIn.Text = "Sign-In"
        Me.cmdSignIn.UseVisualStyleBackColor = True
        '
        'lblError
        '
        Me.lblError.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(121, Byte), Integer), CType(CType(215, Byte), Integer))
        Me.lblError.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblError.ForeColor = System.Drawing.Color.Snow
        Me.lblError.Location = New System.Drawing.Point(296, 314)
        Me.lblError.Name = "lblError"
        Me.lblError.Size = New System.Drawing.Size(342, 29)
        Me.lblError.TabIndex = 8
        Me.lblError.Text = "<error>"
        Me.lblError.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblError.Visible = False
        '
        'cmdConfig
        '
        Me.cmdConfig.BackColor = System.Drawing.Color.WhiteSmoke
        Me.cmdConfig.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdConfig.FlatAppearance.MouseDownBackColor = System.Drawing.Color.LightGray
        Me.cmdConfig.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Gainsboro
        Me.cmdConfig.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdConfig.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdConfig.ForeColor = System.Drawing.Color.White
        Me.cmdConfig.Image = My.Resources.Resources.icon_wrench
        Me.cmdConfig.Location = New System.Drawing.Point(613, 4)
        Me.cmdConfig.Name = "cmdConfig"
        Me.cmdConfig.Size = New System.Drawing.Size(34, 30)
        Me.cmdConfig.TabIndex = 4
        Me.cmdConfig.UseVisualStyleBackColor = False
        Me.cmdConfig.Visible = False
        '
        'pbxBackground
        '
        Me.pbxBackground.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pbxBackground.Image = My.Resources.Resources.bg_navLauncher
        Me.pbxBackground.Location = New System.Drawing.Point(0, 0)
        Me.pbxBackground.Name = "pbxBackground"
        Me.pbxBackground.Size = New System.Drawing.Size(650, 350)
        Me.pbxBackground.TabIndex = 3
        Me.pbxBackground.TabStop = False
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "icon_person.png")
        Me.ImageList1.Images.SetKeyName(1, "icon_lock.png")
        '
        'chkShowPW
        '
        Me.chkShowPW.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(121, Byte), Integer), CType(CType(215, Byte), Integer))
        Me.chkShowPW.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkShowPW.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.chkShowPW.FlatAppearance.CheckedBackColor = System.Drawing.Color.White
        Me.chkShowPW.FlatAppearance.MouseDownBackColor = System.Drawing.Color.White
        Me.chkShowPW.FlatAppearance.MouseOverBackColor = System.Drawing.Color.White
        Me.chkShowPW.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkShowPW.Font = New System.Drawing.Font("Segoe UI", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkShowPW.ForeColor = System.Drawing.Color.White
        Me.chkShowPW.Location = New System.Drawing.Point(304, 204)
        Me.chkShowPW.Name = "chkShowPW"
        Me.chkShowPW.Size = New System.Drawing.Size(75, 22)
        Me.chkShowPW.TabIndex = 24
        Me.chkShowPW.Text = "Show?"
        Me.chkShowPW.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkShowPW.UseVisualStyleBackColor = False
        '
        'txtPassword
        '
        Me.txtPassword.BackColor = System.Drawing.Color.Gray
        Me.txtPassword.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPassword.GhostText = Nothing
        Me.txtPassword.Location = New System.Drawing.Point(388, 198)
        Me.txtPassword.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtPassword.MaxLength = 32767
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Nothing
        Me.txtPassword.ReadOnly = False
        Me.txtPassword.Size = New System.Drawing.Size(218, 32)
        Me.txtPassword.TabIndex = 2
        '
        'txtUserID
        '
        Me.txtUserID.BackColor = System.Drawing.Color.Gray
        Me.txtUserID.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUserID.GhostText = Nothing
        Me.txtUserID.Location = New System.Drawing.Point(388, 162)
        Me.txtUserID.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtUserID.MaxLength = 32767
        Me.txtUserID.Name = "txtUserID"
        Me.txtUserID.PasswordChar = Nothing
        Me.txtUserID.ReadOnly = False
        Me.txtUserID.Size = New System.Drawing.Size(218, 32)
        Me.txtUserID.TabIndex = 1
        '
        'frmMain2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 21.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(650, 350)
        Me.Controls.Add(Me.chkShowPW)
        Me.Controls.Add(Me.lblError)
        Me.Controls.Add(Me.cmdConfig)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.txtUserID)
        Me.Controls.Add(Me.cmdSignIn)
        Me.Controls.Add(Me.pbxBackground)
        Me.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmMain2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Clinical Navigator by Mellafen"
        CType(Me.pbxBackground, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pbxBackground As PictureBox
    Friend WithEvents cmdSignIn As Button
    Friend WithEvents txtUserID As cntrlTextBox
    Friend WithEvents txtPassword As cntrlTextBox
    Friend WithEvents cmdConfig As Button
    Friend WithEvents lblError As Label
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents ImageList1 As ImageList
    Friend WithEvents chkShowPW As CheckBox
    Friend WithEvents timFocus As Timer
End Class
