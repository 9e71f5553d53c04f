<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.pnlSignOn = New System.Windows.Forms.Panel()
        Me.cmdConfig = New System.Windows.Forms.Button()
        Me.cmbLocation = New System.Windows.Forms.ComboBox()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.lblSystem = New System.Windows.Forms.Label()
        Me.lblChangePassword = New System.Windows.Forms.LinkLabel()
        Me.cmdSignIn = New System.Windows.Forms.Button()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.txtUserID = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.pnlConnect = New System.Windows.Forms.Panel()
        Me.lblWait = New System.Windows.Forms.Label()
        Me.pbIni = New System.Windows.Forms.PictureBox()
        Me.lblConnectingToServer = New System.Windows.Forms.Label()
        Me.lblInitialize = New System.Windows.Forms.Label()
        Me.cmdConnect = New System.Windows.Forms.Button()
        Me.pbConnect = New System.Windows.Forms.PictureBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.pbSpinner = New System.Windows.Forms.PictureBox()
        Me.pbGetLatest = New System.Windows.Forms.PictureBox()
        Me.pbOK = New System.Windows.Forms.PictureBox()
        Me.timIni = New System.Windows.Forms.Timer(Me.components)
        Me.timWait = New System.Windows.Forms.Timer(Me.components)
        Me.timConnect = New System.Windows.Forms.Timer(Me.components)
        Me.timGetLatest = New System.Windows.Forms.Timer(Me.components)
        Me.timFocus = New System.Windows.Forms.Timer(Me.components)
        Me.timClose = New System.Windows.Forms.Timer(Me.components)
        Me.pnlSignOn.SuspendLayout()
        Me.pnlConnect.SuspendLayout()
        CType(Me.pbIni, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbConnect, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbSpinner, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbGetLatest, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbOK, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlSignOn
        '
        Me.pnlSignOn.Controls.Add(Me.cmdConfig)
        Me.pnlSignOn.Controls.Add(Me.cmbLocation)
        Me.pnlSignOn.Controls.Add(Me.lblStatus)
        Me.pnlSignOn.Controls.Add(Me.lblSystem)
        Me.pnlSignOn.Controls.Add(Me.lblChangePassword)
        Me.pnlSignOn.Controls.Add(Me.cmdSignIn)
        Me.pnlSignOn.Controls.Add(Me.txtPassword)
        Me.pnlSignOn.Controls.Add(Me.txtUserID)
        Me.pnlSignOn.Controls.Add(Me.Label1)
        Me.pnlSignOn.Controls.Add(Me.Label3)
        Me.pnlSignOn.Controls.Add(Me.Label4)
        Me.pnlSignOn.Controls.Add(Me.Label5)
        Me.pnlSignOn.Location = New System.Drawing.Point(6, 5)
        Me.pnlSignOn.Name = "pnlSignOn"
        Me.pnlSignOn.Size = New System.Drawing.Size(499, 246)
        Me.pnlSignOn.TabIndex = 16
        Me.pnlSignOn.Visible = False
        '
        'cmdConfig
        '
        Me.cmdConfig.Image = My.Resources.Resources.WRENCH
        Me.cmdConfig.Location = New System.Drawing.Point(464, 6)
        Me.cmdConfig.Name = "cmdConfig"
        Me.cmdConfig.Size = New System.Drawing.Size(29, 23)
        Me.cmdConfig.TabIndex = 18
        Me.cmdConfig.UseVisualStyleBackColor = True
        '
        'cmbLocation
        '
        Me.cmbLocation.FormattingEnabled = True
        Me.cmbLocation.Location = New System.Drawing.Point(127, 119)
        Me.cmbLocation.Name = "cmbLocation"
        Me.cmbLocation.Size = New System.Drawing.Size(287, 21)
        Me.cmbLocation.TabIndex = 24
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.ForeColor = System.Drawing.Color.Red
        Me.lblStatus.Location = New System.Drawing.Point(130, 147)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(56, 13)
        Me.lblStatus.TabIndex = 23
        Me.lblStatus.Text = "lblStatus"
        '
        'lblSystem
        '
        Me.lblSystem.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSystem.Location = New System.Drawing.Point(258, 11)
        Me.lblSystem.Name = "lblSystem"
        Me.lblSystem.Size = New System.Drawing.Size(192, 23)
        Me.lblSystem.TabIndex = 22
        Me.lblSystem.Text = "192.168.70.5"
        Me.lblSystem.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblChangePassword
        '
        Me.lblChangePassword.Location = New System.Drawing.Point(327, 181)
        Me.lblChangePassword.Name = "lblChangePassword"
        Me.lblChangePassword.Size = New System.Drawing.Size(128, 23)
        Me.lblChangePassword.TabIndex = 19
        Me.lblChangePassword.TabStop = True
        Me.lblChangePassword.Text = "Change Password"
        Me.lblChangePassword.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cmdSignIn
        '
        Me.cmdSignIn.Location = New System.Drawing.Point(127, 165)
        Me.cmdSignIn.Name = "cmdSignIn"
        Me.cmdSignIn.Size = New System.Drawing.Size(80, 32)
        Me.cmdSignIn.TabIndex = 17
        Me.cmdSignIn.Text = "Sign In"
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(127, 77)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(200, 20)
        Me.txtPassword.TabIndex = 16
        '
        'txtUserID
        '
        Me.txtUserID.Location = New System.Drawing.Point(127, 37)
        Me.txtUserID.Name = "txtUserID"
        Me.txtUserID.Size = New System.Drawing.Size(200, 20)
        Me.txtUserID.TabIndex = 15
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(39, 80)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(144, 24)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Password:"
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(39, 40)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(144, 24)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "Username:"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(39, 120)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(144, 24)
        Me.Label4.TabIndex = 21
        Me.Label4.Text = "Location:"
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Black
        Me.Label5.Location = New System.Drawing.Point(63, 213)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(368, 23)
        Me.Label5.TabIndex = 18
        Me.Label5.Text = "The system should only be accessed by authorized users."
        '
        'pnlConnect
        '
        Me.pnlConnect.Controls.Add(Me.lblWait)
        Me.pnlConnect.Controls.Add(Me.pbIni)
        Me.pnlConnect.Controls.Add(Me.lblConnectingToServer)
        Me.pnlConnect.Controls.Add(Me.lblInitialize)
        Me.pnlConnect.Controls.Add(Me.cmdConnect)
        Me.pnlConnect.Controls.Add(Me.pbConnect)
        Me.pnlConnect.Controls.Add(Me.Label2)
        Me.pnlConnect.Controls.Add(Me.pbSpinner)
        Me.pnlConnect.Controls.Add(Me.pbGetLatest)
        Me.pnlConnect.Controls.Add(Me.pbOK)
        Me.pnlConnect.Location = New System.Drawing.Point(39, 4)
        Me.pnlConnect.Name = "pnlConnect"
        Me.pnlConnect.Size = New System.Drawing.Size(432, 249)
        Me.pnlConnect.TabIndex = 17
        '
        'lblWait
        '
        Me.lblWait.AutoSize = True
        Me.lblWait.Location = New System.Drawing.Point(81, 186)
        Me.lblWait.Name = "lblWait"
        Me.lblWait.Size = New System.Drawing.Size(255, 13)
        Me.lblWait.TabIndex = 13
        Me.lblWait.Text = "Waiting 3 secs since last attempt was not successful"
        Me.lblWait.Visible = False
        '
        'pbIni
        '
        Me.pbIni.BackColor = System.Drawing.Color.Transparent
        Me.pbIni.Image = My.Resources.Resources.bluespinner2
        Me.pbIni.Location = New System.Drawing.Point(67, 47)
        Me.pbIni.Name = "pbIni"
        Me.pbIni.Size = New System.Drawing.Size(20, 20)
        Me.pbIni.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbIni.TabIndex = 12
        Me.pbIni.TabStop = False
        Me.pbIni.Visible = False
        '
        'lblConnectingToServer
        '
        Me.lblConnectingToServer.AutoSize = True
        Me.lblConnectingToServer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblConnectingToServer.Location = New System.Drawing.Point(94, 97)
        Me.lblConnectingToServer.Name = "lblConnectingToServer"
        Me.lblConnectingToServer.Size = New System.Drawing.Size(105, 13)
        Me.lblConnectingToServer.TabIndex = 0
        Me.lblConnectingToServer.Text = "Connecting to server"
        '
        'lblInitialize
        '
        Me.lblInitialize.AutoSize = True
        Me.lblInitialize.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInitialize.Location = New System.Drawing.Point(94, 52)
        Me.lblInitialize.Name = "lblInitialize"
        Me.lblInitialize.Size = New System.Drawing.Size(52, 13)
        Me.lblInitialize.TabIndex = 11
        Me.lblInitialize.Text = "Initializing"
        '
        'cmdConnect
        '
        Me.cmdConnect.Location = New System.Drawing.Point(167, 186)
        Me.cmdConnect.Name = "cmdConnect"
        Me.cmdConnect.Size = New System.Drawing.Size(75, 23)
        Me.cmdConnect.TabIndex = 10
        Me.cmdConnect.Text = "Connect"
        Me.cmdConnect.UseVisualStyleBackColor = True
        Me.cmdConnect.Visible = False
        '
        'pbConnect
        '
        Me.pbConnect.BackColor = System.Drawing.Color.Transparent
        Me.pbConnect.Image = My.Resources.Resources.bluespinner2
        Me.pbConnect.Location = New System.Drawing.Point(67, 92)
        Me.pbConnect.Name = "pbConnect"
        Me.pbConnect.Size = New System.Drawing.Size(20, 20)
        Me.pbConnect.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbConnect.TabIndex = 2
        Me.pbConnect.TabStop = False
        Me.pbConnect.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(93, 140)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(106, 13)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Getting latest version"
        '
        'pbSpinner
        '
        Me.pbSpinner.BackColor = System.Drawing.Color.Transparent
        Me.pbSpinner.Image = My.Resources.Resources.bluespinner2
        Me.pbSpinner.Location = New System.Drawing.Point(258, 17)
        Me.pbSpinner.Name = "pbSpinner"
        Me.pbSpinner.Size = New System.Drawing.Size(20, 20)
        Me.pbSpinner.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbSpinner.TabIndex = 3
        Me.pbSpinner.TabStop = False
        Me.pbSpinner.Visible = False
        '
        'pbGetLatest
        '
        Me.pbGetLatest.BackColor = System.Drawing.Color.Transparent
        Me.pbGetLatest.Image = My.Resources.Resources.bluespinner2
        Me.pbGetLatest.Location = New System.Drawing.Point(67, 136)
        Me.pbGetLatest.Name = "pbGetLatest"
        Me.pbGetLatest.Size = New System.Drawing.Size(20, 20)
        Me.pbGetLatest.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbGetLatest.TabIndex = 8
        Me.pbGetLatest.TabStop = False
        Me.pbGetLatest.Visible = False
        '
        'pbOK
        '
        Me.pbOK.BackColor = System.Drawing.Color.Transparent
        Me.pbOK.Image = My.Resources.Resources.OK
        Me.pbOK.Location = New System.Drawing.Point(232, 17)
        Me.pbOK.Name = "pbOK"
        Me.pbOK.Size = New System.Drawing.Size(20, 20)
        Me.pbOK.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbOK.TabIndex = 4
        Me.pbOK.TabStop = False
        Me.pbOK.Visible = False
        '
        'timWait
        '
        Me.timWait.Interval = 1000
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(511, 256)
        Me.Controls.Add(Me.pnlSignOn)
        Me.Controls.Add(Me.pnlConnect)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmMain"
        Me.Text = "Mellafen Navigator 3"
        Me.pnlSignOn.ResumeLayout(False)
        Me.pnlSignOn.PerformLayout()
        Me.pnlConnect.ResumeLayout(False)
        Me.pnlConnect.PerformLayout()
        CType(Me.pbIni, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbConnect, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbSpinner, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbGetLatest, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbOK, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlSignOn As System.Windows.Forms.Panel
    Friend WithEvents cmbLocation As System.Windows.Forms.ComboBox
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents lblSystem As System.Windows.Forms.Label
    Friend WithEvents lblChangePassword As System.Windows.Forms.LinkLabel
    Friend WithEvents cmdSignIn As System.Windows.Forms.Button
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtUserID As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents pnlConnect As System.Windows.Forms.Panel
    Friend WithEvents lblWait As System.Windows.Forms.Label
    Friend WithEvents pbIni As System.Windows.Forms.PictureBox
    Friend WithEvents lblConnectingToServer As System.Windows.Forms.Label
    Friend WithEvents lblInitialize As System.Windows.Forms.Label
    Friend WithEvents cmdConnect As System.Windows.Forms.Button
    Friend WithEvents pbConnect As System.Windows.Forms.PictureBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents pbSpinner As System.Windows.Forms.PictureBox
    Friend WithEvents pbGetLatest As System.Windows.Forms.PictureBox
    Friend WithEvents pbOK As System.Windows.Forms.PictureBox
    Friend WithEvents cmdConfig As System.Windows.Forms.Button
    Friend WithEvents timIni As System.Windows.Forms.Timer
    Friend WithEvents timWait As System.Windows.Forms.Timer
    Friend WithEvents timConnect As System.Windows.Forms.Timer
    Friend WithEvents timGetLatest As System.Windows.Forms.Timer
    Friend WithEvents timFocus As System.Windows.Forms.Timer
    Friend WithEvents timClose As System.Windows.Forms.Timer
End Class
