<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDiagnostic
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
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cmdRecoverySQL = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cmdRecoveryTCP = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmdRecoveryEthernet = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.cmdCNN = New System.Windows.Forms.Button()
        Me.cmdPort = New System.Windows.Forms.Button()
        Me.lvLog = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.cmdRunAll = New System.Windows.Forms.Button()
        Me.cmdEthernet = New System.Windows.Forms.Button()
        Me.cmdConnections = New System.Windows.Forms.Button()
        Me.cmdCreateShortcut = New System.Windows.Forms.Button()
        Me.cmdEndAll = New System.Windows.Forms.Button()
        Me.Panel1.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(132, 99)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(190, 13)
        Me.Label7.TabIndex = 38
        Me.Label7.Text = "This test will run all the test below. "
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(132, 83)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(45, 13)
        Me.Label8.TabIndex = 37
        Me.Label8.Text = "Run All"
        '
        'cmdRecoverySQL
        '
        Me.cmdRecoverySQL.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.cmdRecoverySQL.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.cmdRecoverySQL.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Gainsboro
        Me.cmdRecoverySQL.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdRecoverySQL.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRecoverySQL.Location = New System.Drawing.Point(468, 290)
        Me.cmdRecoverySQL.Name = "cmdRecoverySQL"
        Me.cmdRecoverySQL.Size = New System.Drawing.Size(75, 23)
        Me.cmdRecoverySQL.TabIndex = 36
        Me.cmdRecoverySQL.Text = "Recovery"
        Me.cmdRecoverySQL.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(132, 297)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(337, 29)
        Me.Label5.TabIndex = 35
        Me.Label5.Text = "This test will check to see if the PC can connect to the SQL Server."
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(132, 281)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(95, 13)
        Me.Label6.TabIndex = 34
        Me.Label6.Text = "SQL Connectivity"
        '
        'cmdRecoveryTCP
        '
        Me.cmdRecoveryTCP.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.cmdRecoveryTCP.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.cmdRecoveryTCP.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Gainsboro
        Me.cmdRecoveryTCP.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdRecoveryTCP.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRecoveryTCP.Location = New System.Drawing.Point(468, 224)
        Me.cmdRecoveryTCP.Name = "cmdRecoveryTCP"
        Me.cmdRecoveryTCP.Size = New System.Drawing.Size(75, 23)
        Me.cmdRecoveryTCP.TabIndex = 33
        Me.cmdRecoveryTCP.Text = "Recovery"
        Me.cmdRecoveryTCP.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(132, 229)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(327, 39)
        Me.Label3.TabIndex = 32
        Me.Label3.Text = "This test will check to see if the TCP/IP port is open to the server. "
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(132, 215)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(110, 13)
        Me.Label4.TabIndex = 31
        Me.Label4.Text = "TCP/IP Connectivity"
        '
        'cmdRecoveryEthernet
        '
        Me.cmdRecoveryEthernet.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.cmdRecoveryEthernet.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.cmdRecoveryEthernet.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Gainsboro
        Me.cmdRecoveryEthernet.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdRecoveryEthernet.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRecoveryEthernet.Location = New System.Drawing.Point(468, 157)
        Me.cmdRecoveryEthernet.Name = "cmdRecoveryEthernet"
        Me.cmdRecoveryEthernet.Size = New System.Drawing.Size(75, 23)
        Me.cmdRecoveryEthernet.TabIndex = 30
        Me.cmdRecoveryEthernet.Text = "Recovery"
        Me.cmdRecoveryEthernet.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.Controls.Add(Me.PictureBox2)
        Me.Panel1.Controls.Add(Me.Label10)
        Me.Panel1.Controls.Add(Me.Label9)
        Me.Panel1.Controls.Add(Me.PictureBox1)
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(903, 64)
        Me.Panel1.TabIndex = 29
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = My.Resources.Resources.PhoneImage2
        Me.PictureBox2.Location = New System.Drawing.Point(678, 7)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(51, 50)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox2.TabIndex = 3
        Me.PictureBox2.TabStop = False
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.Blue
        Me.Label10.Location = New System.Drawing.Point(734, 38)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(135, 13)
        Me.Label10.TabIndex = 2
        Me.Label10.Text = "support@helpdesk.example"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.DimGray
        Me.Label9.Location = New System.Drawing.Point(730, 13)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(148, 25)
        Me.Label9.TabIndex = 1
        Me.Label9.Text = "1.555.010.0100"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.Logo_Left_
        Me.PictureBox1.Location = New System.Drawing.Point(9, 7)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(284, 61)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(132, 164)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(290, 13)
        Me.Label2.TabIndex = 28
        Me.Label2.Text = "This test will check for ethernet connectivity to this PC. "
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(132, 148)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(119, 13)
        Me.Label1.TabIndex = 27
        Me.Label1.Text = "Ehternet Connectivity"
        '
        'lblStatus
        '
        Me.lblStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.Location = New System.Drawing.Point(12, 444)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(52, 13)
        Me.lblStatus.TabIndex = 26
        Me.lblStatus.Text = "lblStatus"
        '
        'cmdCNN
        '
        Me.cmdCNN.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.cmdCNN.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.cmdCNN.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Gainsboro
        Me.cmdCNN.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCNN.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCNN.Location = New System.Drawing.Point(12, 273)
        Me.cmdCNN.Name = "cmdCNN"
        Me.cmdCNN.Size = New System.Drawing.Size(116, 56)
        Me.cmdCNN.TabIndex = 25
        Me.cmdCNN.Text = "SQL Connectivity"
        Me.cmdCNN.UseVisualStyleBackColor = True
        '
        'cmdPort
        '
        Me.cmdPort.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.cmdPort.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.cmdPort.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Gainsboro
        Me.cmdPort.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdPort.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPort.Location = New System.Drawing.Point(12, 207)
        Me.cmdPort.Name = "cmdPort"
        Me.cmdPort.Size = New System.Drawing.Size(116, 56)
        Me.cmdPort.TabIndex = 24
        Me.cmdPort.Text = "TCP/IP Port"
        Me.cmdPort.UseVisualStyleBackColor = True
        '
        'lvLog
        '
        Me.lvLog.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lvLog.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.lvLog.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvLog.FullRowSelect = True
        Me.lvLog.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvLog.HideSelection = False
        Me.lvLog.Location = New System.Drawing.Point(555, 75)
        Me.lvLog.Name = "lvLog"
        Me.lvLog.Size = New System.Drawing.Size(336, 254)
        Me.lvLog.TabIndex = 23
        Me.lvLog.UseCompatibleStateImageBehavior = False
        Me.lvLog.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Item"
        Me.ColumnHeader1.Width = 249
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Status"
        Me.ColumnHeader2.Width = 85
        '
        'cmdRunAll
        '
        Me.cmdRunAll.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.cmdRunAll.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.cmdRunAll.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Gainsboro
        Me.cmdRunAll.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdRunAll.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRunAll.Location = New System.Drawing.Point(12, 75)
        Me.cmdRunAll.Name = "cmdRunAll"
        Me.cmdRunAll.Size = New System.Drawing.Size(116, 56)
        Me.cmdRunAll.TabIndex = 22
        Me.cmdRunAll.Text = "Run All Test"
        Me.cmdRunAll.UseVisualStyleBackColor = True
        '
        'cmdEthernet
        '
        Me.cmdEthernet.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.cmdEthernet.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.cmdEthernet.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Gainsboro
        Me.cmdEthernet.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdEthernet.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdEthernet.Location = New System.Drawing.Point(12, 140)
        Me.cmdEthernet.Name = "cmdEthernet"
        Me.cmdEthernet.Size = New System.Drawing.Size(116, 56)
        Me.cmdEthernet.TabIndex = 21
        Me.cmdEthernet.Text = "Ethernet Connectivity"
        Me.cmdEthernet.UseVisualStyleBackColor = True
        '
        'cmdConnections
        '
        Me.cmdConnections.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.cmdConnections.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.cmdConnections.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Gainsboro
        Me.cmdConnections.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdConnections.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdConnections.Image = My.Resources.Resources.Server
        Me.cmdConnections.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdConnections.Location = New System.Drawing.Point(579, 362)
        Me.cmdConnections.Name = "cmdConnections"
        Me.cmdConnections.Size = New System.Drawing.Size(145, 60)
        Me.cmdConnections.TabIndex = 43
        Me.cmdConnections.Text = "          Connections   "
        Me.cmdConnections.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdConnections.UseVisualStyleBackColor = True
        '
        'cmdCreateShortcut
        '
        Me.cmdCreateShortcut.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.cmdCreateShortcut.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.cmdCreateShortcut.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Gainsboro
        Me.cmdCreateShortcut.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCreateShortcut.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCreateShortcut.Image = My.Resources.Resources.Shortcut2
        Me.cmdCreateShortcut.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdCreateShortcut.Location = New System.Drawing.Point(379, 362)
        Me.cmdCreateShortcut.Name = "cmdCreateShortcut"
        Me.cmdCreateShortcut.Size = New System.Drawing.Size(145, 60)
        Me.cmdCreateShortcut.TabIndex = 42
        Me.cmdCreateShortcut.Text = "          Create Shortcut"
        Me.cmdCreateShortcut.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdCreateShortcut.UseVisualStyleBackColor = True
        '
        'cmdEndAll
        '
        Me.cmdEndAll.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.cmdEndAll.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.cmdEndAll.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Gainsboro
        Me.cmdEndAll.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdEndAll.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdEndAll.Image = My.Resources.Resources.GearBlue24x24
        Me.cmdEndAll.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdEndAll.Location = New System.Drawing.Point(179, 362)
        Me.cmdEndAll.Name = "cmdEndAll"
        Me.cmdEndAll.Size = New System.Drawing.Size(145, 60)
        Me.cmdEndAll.TabIndex = 41
        Me.cmdEndAll.Text = "         End All Navigators" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.cmdEndAll.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdEndAll.UseVisualStyleBackColor = True
        '
        'frmDiagnostic
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(903, 461)
        Me.Controls.Add(Me.cmdConnections)
        Me.Controls.Add(Me.cmdCreateShortcut)
        Me.Controls.Add(Me.cmdEndAll)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.cmdRecoverySQL)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.cmdRecoveryTCP)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cmdRecoveryEthernet)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.cmdCNN)
        Me.Controls.Add(Me.cmdPort)
        Me.Controls.Add(Me.lvLog)
        Me.Controls.Add(Me.cmdRunAll)
        Me.Controls.Add(Me.cmdEthernet)
        Me.Name = "frmDiagnostic"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Diagnostic"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cmdRecoverySQL As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cmdRecoveryTCP As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmdRecoveryEthernet As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents cmdCNN As System.Windows.Forms.Button
    Friend WithEvents cmdPort As System.Windows.Forms.Button
    Friend WithEvents lvLog As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmdRunAll As System.Windows.Forms.Button
    Friend WithEvents cmdEthernet As System.Windows.Forms.Button
    Friend WithEvents cmdEndAll As System.Windows.Forms.Button
    Friend WithEvents cmdCreateShortcut As System.Windows.Forms.Button
    Friend WithEvents cmdConnections As System.Windows.Forms.Button
End Class
