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
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdChangePassword = New System.Windows.Forms.Button()
        Me.cmdConfig = New System.Windows.Forms.Button()
        Me.cmdSignIn = New System.Windows.Forms.Button()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.timIni = New System.Windows.Forms.Timer(Me.components)
        Me.timWait = New System.Windows.Forms.Timer(Me.components)
        Me.timConnect = New System.Windows.Forms.Timer(Me.components)
        Me.timGetLatest = New System.Windows.Forms.Timer(Me.components)
        Me.timFocus = New System.Windows.Forms.Timer(Me.components)
        Me.timClose = New System.Windows.Forms.Timer(Me.components)
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.tabConnect = New System.Windows.Forms.TabPage()
        Me.cmdConfig2 = New System.Windows.Forms.Button()
        Me.lblWait = New System.Windows.Forms.Label()
        Me.lblConnectingToServer = New System.Windows.Forms.Label()
        Me.lblInitialize = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.pbIni = New System.Windows.Forms.PictureBox()
        Me.pbConnect = New System.Windows.Forms.PictureBox()
        Me.pbSpinner = New System.Windows.Forms.PictureBox()
        Me.pbGetLatest = New System.Windows.Forms.PictureBox()
        Me.pbOK = New System.Windows.Forms.PictureBox()
        Me.tabSignOn = New System.Windows.Forms.TabPage()
        Me.chkShowPW = New System.Windows.Forms.CheckBox()
        Me.cmbLocation = New cntrlComboBox()
        Me.lblSystem = New System.Windows.Forms.Label()
        Me.txtPassword = New cntrlTextBox()
        Me.txtUserID = New cntrlTextBox()
        Me.pbxBackground = New System.Windows.Forms.PictureBox()
        Me.TabControl1.SuspendLayout()
        Me.tabConnect.SuspendLayout()
        CType(Me.pbIni, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbConnect, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbSpinner, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbGetLatest, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbOK, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabSignOn.SuspendLayout()
        CType(Me.pbxBackground, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "icon_person.png")
        Me.ImageList1.Images.SetKeyName(1, "icon_lock.png")
        Me.ImageList1.Images.SetKeyName(2, "icon_location.png")
        Me.ImageList1.Images.SetKeyName(3, "icon_user.png")
        Me.ImageList1.Images.SetKeyName(4, "icon_lock.png")
        '
        'cmdChangePassword
        '
        Me.cmdChangePassword.BackColor = System.Drawing.Color.WhiteSmoke
        Me.cmdChangePassword.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdChangePassword.FlatAppearance.MouseDownBackColor = System.Drawing.Color.LightGray
        Me.cmdChangePassword.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Gainsboro
        Me.cmdChangePassword.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdChangePassword.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdChangePassword.ForeColor = System.Drawing.Color.White
        Me.cmdChangePassword.Image = My.Resources.Resources.icon_password_reset2
        Me.cmdChangePassword.Location = New System.Drawing.Point(612, 189)
        Me.cmdChangePassword.Name = "cmdChangePassword"
        Me.cmdChangePassword.Size = New System.Drawing.Size(34, 30)
        Me.cmdChangePassword.TabIndex = 21
        Me.cmdChangePassword.TabStop = False
        Me.ToolTip1.SetToolTip(Me.cmdChangePassword, "Update Password")
        Me.cmdChangePassword.UseVisualStyleBackColor = False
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
        Me.cmdConfig.Location = New System.Drawing.Point(612, 4)
        Me.cmdConfig.Name = "cmdConfig"
        Me.cmdConfig.Size = New System.Drawing.Size(34, 30)
        Me.cmdConfig.TabIndex = 5
        Me.cmdConfig.TabStop = False
        Me.ToolTip1.SetToolTip(Me.cmdConfig, "Diagnostic Page")
        Me.cmdConfig.UseVisualStyleBackColor = False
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
        Me.cmdSignIn.Location = New System.Drawing.Point(387, 263)
        Me.cmdSignIn.Name = "cmdSignIn"
        Me.cmdSignIn.Size = New System.Drawing.Size(218, 35)
        Me.cmdSignIn.TabIndex = 4
        Me.cmdSignIn.Text = "Sign-In"
        Me.cmdSignIn.UseVisualStyleBackColor = True
        '
        'lblStatus
        '
        Me.lblStatus.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(121, Byte), Integer), CType(CType(215, Byte), Integer))
        Me.lblStatus.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.ForeColor = System.Drawing.Color.Snow
        Me.lblStatus.Location = New System.Drawing.Point(361, 313)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(276, 25)
        Me.lblStatus.TabIndex = 9
        Me.lblStatus.Text = "<error>"
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'timWait
        '
        Me.timWait.Interval = 1000
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tabConnect)
        Me.TabControl1.Controls.Add(Me.tabSignOn)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.ItemSize = New System.Drawing.Size(77, 20)
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(650, 350)
        Me.TabControl1.TabIndex = 12
        '
        'tabConnect
        '
        Me.tabConnect.Controls.Add(Me.cmdConfig2)
        Me.tabConnect.Controls.Add(Me.lblWait)
        Me.tabConnect.Controls.Add(Me.lblConnectingToServer)
        Me.tabConnect.Controls.Add(Me.lblInitialize)
        Me.tabConnect.Controls.Add(Me.Label2)
        Me.tabConnect.Controls.Add(Me.pbIni)
        Me.tabConnect.Controls.Add(Me.pbConnect)
        Me.tabConnect.Controls.Add(Me.pbSpinner)
        Me.tabConnect.Controls.Add(Me.pbGetLatest)
        Me.tabConnect.Controls.Add(Me.pbOK)
        Me.tabConnect.Location = New System.Drawing.Point(4, 24)
        Me.tabConnect.Name = "tabConnect"
        Me.tabConnect.Size = New System.Drawing.Size(642, 322)
        Me.tabConnect.TabIndex = 2
        Me.tabConnect.Text = "Connect"
        Me.tabConnect.UseVisualStyleBackColor = True
        '
        'cmdConfig2
        '
        Me.cmdConfig2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.cmdConfig2.FlatAppearance.BorderColor = System.Drawing.Color.LightGray
        Me.cmdConfig2.FlatAppearance.MouseDownBackColor = System.Drawing.Color.LightGray
        Me.cmdConfig2.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Gainsboro
        Me.cmdConfig2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdConfig2.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdConfig2.ForeColor = System.Drawing.Color.White
        Me.cmdConfig2.Image = My.Resources.Resources.icon_wrench
        Me.cmdConfig2.Location = New System.Drawing.Point(613, 4)
        Me.cmdConfig2.Name = "cmdConfig2"
        Me.cmdConfig2.Size = New System.Drawing.Size(34, 30)
        Me.cmdConfig2.TabIndex = 24
        Me.cmdConfig2.TabStop = False
        Me.cmdConfig2.UseVisualStyleBackColor = False
        '
        'lblWait
        '
        Me.lblWait.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.lblWait.Location = New System.Drawing.Point(3, 230)
        Me.lblWait.Name = "lblWait"
        Me.lblWait.Size = New System.Drawing.Size(637, 35)
        Me.lblWait.TabIndex = 23
        Me.lblWait.Text = "Waiting 3 secs since last attempt was not successful"
        Me.lblWait.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblWait.Visible = False
        '
        'lblConnectingToServer
        '
        Me.lblConnectingToServer.AutoSize = True
        Me.lblConnectingToServer.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblConnectingToServer.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.lblConnectingToServer.Location = New System.Drawing.Point(256, 137)
        Me.lblConnectingToServer.Name = "lblConnectingToServer"
        Me.lblConnectingToServer.Size = New System.Drawing.Size(154, 21)
        Me.lblConnectingToServer.TabIndex = 14
        Me.lblConnectingToServer.Text = "Connecting to server"
        '
        'lblInitialize
        '
        Me.lblInitialize.AutoSize = True
        Me.lblInitialize.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInitialize.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.lblInitialize.Location = New System.Drawing.Point(256, 92)
        Me.lblInitialize.Name = "lblInitialize"
        Me.lblInitialize.Size = New System.Drawing.Size(81, 21)
        Me.lblInitialize.TabIndex = 21
        Me.lblInitialize.Text = "Initializing"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(256, 181)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(157, 21)
        Me.Label2.TabIndex = 19
        Me.Label2.Text = "Getting latest version"
        '
        'pbIni
        '
        Me.pbIni.BackColor = System.Drawing.Color.Transparent
        Me.pbIni.Image = My.Resources.Resources.bluespinner2
        Me.pbIni.Location = New System.Drawing.Point(229, 92)
        Me.pbIni.Name = "pbIni"
        Me.pbIni.Size = New System.Drawing.Size(20, 20)
        Me.pbIni.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbIni.TabIndex = 22
        Me.pbIni.TabStop = False
        Me.pbIni.Visible = False
        '
        'pbConnect
        '
        Me.pbConnect.BackColor = System.Drawing.Color.Transparent
        Me.pbConnect.Image = My.Resources.Resources.bluespinner2
        Me.pbConnect.Location = New System.Drawing.Point(229, 137)
        Me.pbConnect.Name = "pbConnect"
        Me.pbConnect.Size = New System.Drawing.Size(20, 20)
        Me.pbConnect.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbConnect.TabIndex = 15
        Me.pbConnect.TabStop = False
        Me.pbConnect.Visible = False
        '
        'pbSpinner
        '
        Me.pbSpinner.BackColor = System.Drawing.Color.Transparent
        Me.pbSpinner.Image = My.Resources.Resources.bluespinner2
        Me.pbSpinner.Location = New System.Drawing.Point(324, 41)
        Me.pbSpinner.Name = "pbSpinner"
        Me.pbSpinner.Size = New System.Drawing.Size(20, 20)
        Me.pbSpinner.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbSpinner.TabIndex = 16
        Me.pbSpinner.TabStop = False
        Me.pbSpinner.Visible = False
        '
        'pbGetLatest
        '
        Me.pbGetLatest.BackColor = System.Drawing.Color.Transparent
        Me.pbGetLatest.Image = My.Resources.Resources.bluespinner2
        Me.pbGetLatest.Location = New System.Drawing.Point(229, 181)
        Me.pbGetLatest.Name = "pbGetLatest"
        Me.pbGetLatest.Size = New System.Drawing.Size(20, 20)
        Me.pbGetLatest.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbGetLatest.TabIndex = 18
        Me.pbGetLatest.TabStop = False
        Me.pbGetLatest.Visible = False
        '
        'pbOK
        '
        Me.pbOK.BackColor = System.Drawing.Color.Transparent
        Me.pbOK.Image = My.Resources.Resources.ICON_Success_Flat
        Me.pbOK.Location = New System.Drawing.Point(298, 41)
        Me.pbOK.Name = "pbOK"
        Me.pbOK.Size = New System.Drawing.Size(20, 20)
        Me.pbOK.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbOK.TabIndex = 17
        Me.pbOK.TabStop = False
        Me.pbOK.Visible = False
        '
        'tabSignOn
        '
        Me.tabSignOn.Controls.Add(Me.chkShowPW)
        Me.tabSignOn.Controls.Add(Me.cmbLocation)
        Me.tabSignOn.Controls.Add(Me.cmdChangePassword)
        Me.tabSignOn.Controls.Add(Me.lblSystem)
        Me.tabSignOn.Controls.Add(Me.txtPassword)
        Me.tabSignOn.Controls.Add(Me.txtUserID)
        Me.tabSignOn.Controls.Add(Me.cmdConfig)
        Me.tabSignOn.Controls.Add(Me.lblStatus)
        Me.tabSignOn.Controls.Add(Me.cmdSignIn)
        Me.tabSignOn.Controls.Add(Me.pbxBackground)
        Me.tabSignOn.Location = New System.Drawing.Point(4, 24)
        Me.tabSignOn.Name = "tabSignOn"
        Me.tabSignOn.Size = New System.Drawing.Size(642, 322)
        Me.tabSignOn.TabIndex = 1
        Me.tabSignOn.Text = "SignOn"
        Me.tabSignOn.UseVisualStyleBackColor = True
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
        Me.chkShowPW.Location = New System.Drawing.Point(304, 196)
        Me.chkShowPW.Name = "chkShowPW"
        Me.chkShowPW.Size = New System.Drawing.Size(75, 22)
        Me.chkShowPW.TabIndex = 0
        Me.chkShowPW.TabStop = False
        Me.chkShowPW.Text = "Show?"
        Me.chkShowPW.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkShowPW.UseVisualStyleBackColor = False
        '
        'cmbLocation
        '
        Me.cmbLocation.BackColor = System.Drawing.Color.Gray
        Me.cmbLocation.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLocation.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.cmbLocation.Location = New System.Drawing.Point(387, 223)
        Me.cmbLocation.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmbLocation.Name = "cmbLocation"
        Me.cmbLocation.Size = New System.Drawing.Size(218, 35)
        Me.cmbLocation.TabIndex = 3
        Me.cmbLocation.TabStop = False
        '
        'lblSystem
        '
        Me.lblSystem.BackColor = System.Drawing.Color.White
        Me.lblSystem.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSystem.ForeColor = System.Drawing.Color.Silver
        Me.lblSystem.Location = New System.Drawing.Point(28, 198)
        Me.lblSystem.Name = "lblSystem"
        Me.lblSystem.Size = New System.Drawing.Size(218, 18)
        Me.lblSystem.TabIndex = 12
        Me.lblSystem.Text = "<system>"
        Me.lblSystem.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblSystem.Visible = False
        '
        'txtPassword
        '
        Me.txtPassword.BackColor = System.Drawing.Color.Gray
        Me.txtPassword.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPassword.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.txtPassword.GhostText = Nothing
        Me.txtPassword.Location = New System.Drawing.Point(387, 188)
        Me.txtPassword.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Nothing
        Me.txtPassword.Size = New System.Drawing.Size(218, 32)
        Me.txtPassword.TabIndex = 2
        '
        'txtUserID
        '
        Me.txtUserID.BackColor = System.Drawing.Color.Gray
        Me.txtUserID.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUserID.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.txtUserID.GhostText = Nothing
        Me.txtUserID.Location = New System.Drawing.Point(387, 153)
        Me.txtUserID.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtUserID.Name = "txtUserID"
        Me.txtUserID.PasswordChar = Nothing
        Me.txtUserID.Size = New System.Drawing.Size(218, 32)
        Me.txtUserID.TabIndex = 1
        '
        'pbxBackground
        '
        Me.pbxBackground.Image = My.Resources.Resources.bg_navLauncher
        Me.pbxBackground.Location = New System.Drawing.Point(0, 0)
        Me.pbxBackground.Margin = New System.Windows.Forms.Padding(0)
        Me.pbxBackground.Name = "pbxBackground"
        Me.pbxBackground.Size = New System.Drawing.Size(650, 350)
        Me.pbxBackground.TabIndex = 4
        Me.pbxBackground.TabStop = False
        '
        'frmMain2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 21.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(650, 350)
        Me.Controls.Add(Me.TabControl1)
        Me.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MaximumSize = New System.Drawing.Size(666, 389)
        Me.Name = "frmMain2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Clinical Navigator by Mellafen"
        Me.TabControl1.ResumeLayout(False)
        Me.tabConnect.ResumeLayout(False)
        Me.tabConnect.PerformLayout()
        CType(Me.pbIni, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbConnect, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbSpinner, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbGetLatest, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbOK, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabSignOn.ResumeLayout(False)
        CType(Me.pbxBackground, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pbxBackground As System.Windows.Forms.PictureBox
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents cmdConfig As System.Windows.Forms.Button
    Friend WithEvents cmdSignIn As System.Windows.Forms.Button
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents txtUserID As cntrlTextBox
    Friend WithEvents txtPassword As cntrlTextBox
    Friend WithEvents timIni As System.Windows.Forms.Timer
    Friend WithEvents timWait As System.Windows.Forms.Timer
    Friend WithEvents timConnect As System.Windows.Forms.Timer
    Friend WithEvents timGetLatest As System.Windows.Forms.Timer
    Friend WithEvents timFocus As System.Windows.Forms.Timer
    Friend WithEvents timClose As System.Windows.Forms.Timer
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tabSignOn As System.Windows.Forms.TabPage
    Friend WithEvents tabConnect As System.Windows.Forms.TabPage
    Friend WithEvents lblWait As System.Windows.Forms.Label
    Friend WithEvents pbIni As System.Windows.Forms.PictureBox
    Friend WithEvents lblConnectingToServer As System.Windows.Forms.Label
    Friend WithEvents lblInitialize As System.Windows.Forms.Label
    Friend WithEvents pbConnect As System.Windows.Forms.PictureBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents pbSpinner As System.Windows.Forms.PictureBox
    Friend WithEvents pbGetLatest As System.Windows.Forms.PictureBox
    Friend WithEvents pbOK As System.Windows.Forms.PictureBox
    Friend WithEvents lblSystem As System.Windows.Forms.Label
    Friend WithEvents cmdChangePassword As System.Windows.Forms.Button
    Friend WithEvents cmbLocation As cntrlComboBox
    Friend WithEvents cmdConfig2 As System.Windows.Forms.Button
    Friend WithEvents chkShowPW As System.Windows.Forms.CheckBox

End Class
