<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConnections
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
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents lvwCNN As System.Windows.Forms.ListView
    Friend WithEvents Server As System.Windows.Forms.ColumnHeader
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents cmdEdit As System.Windows.Forms.Button
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents chkStart As System.Windows.Forms.CheckBox
    Friend WithEvents chkAllow As System.Windows.Forms.CheckBox
    Friend WithEvents cmdShort As System.Windows.Forms.Button
    Friend WithEvents cmdConfig As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConnections))
        Me.lvwCNN = New System.Windows.Forms.ListView()
        Me.Server = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.cmdEdit = New System.Windows.Forms.Button()
        Me.cmdDelete = New System.Windows.Forms.Button()
        Me.cmdAdd = New System.Windows.Forms.Button()
        Me.chkStart = New System.Windows.Forms.CheckBox()
        Me.chkAllow = New System.Windows.Forms.CheckBox()
        Me.cmdConfig = New System.Windows.Forms.Button()
        Me.cmdShort = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lvwCNN
        '
        Me.lvwCNN.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lvwCNN.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Server})
        Me.lvwCNN.HideSelection = False
        Me.lvwCNN.Location = New System.Drawing.Point(135, 10)
        Me.lvwCNN.Name = "lvwCNN"
        Me.lvwCNN.Size = New System.Drawing.Size(320, 244)
        Me.lvwCNN.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvwCNN.TabIndex = 5
        Me.lvwCNN.UseCompatibleStateImageBehavior = False
        Me.lvwCNN.View = System.Windows.Forms.View.Details
        '
        'Server
        '
        Me.Server.Text = "Server"
        Me.Server.Width = 292
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.cmdEdit)
        Me.Panel1.Controls.Add(Me.cmdDelete)
        Me.Panel1.Controls.Add(Me.cmdAdd)
        Me.Panel1.Location = New System.Drawing.Point(10, 10)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(116, 244)
        Me.Panel1.TabIndex = 4
        '
        'cmdEdit
        '
        Me.cmdEdit.Image = My.Resources.Resources.Edit
        Me.cmdEdit.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdEdit.Location = New System.Drawing.Point(20, 167)
        Me.cmdEdit.Name = "cmdEdit"
        Me.cmdEdit.Size = New System.Drawing.Size(76, 60)
        Me.cmdEdit.TabIndex = 2
        Me.cmdEdit.Text = "Edit"
        Me.cmdEdit.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'cmdDelete
        '
        Me.cmdDelete.Image = My.Resources.Resources.Delete2
        Me.cmdDelete.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdDelete.Location = New System.Drawing.Point(20, 95)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(76, 56)
        Me.cmdDelete.TabIndex = 1
        Me.cmdDelete.Text = "Delete"
        Me.cmdDelete.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'cmdAdd
        '
        Me.cmdAdd.Image = My.Resources.Resources.ServerCnn_40x40
        Me.cmdAdd.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdAdd.Location = New System.Drawing.Point(20, 15)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(76, 64)
        Me.cmdAdd.TabIndex = 0
        Me.cmdAdd.Text = "Add"
        Me.cmdAdd.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'chkStart
        '
        Me.chkStart.Checked = True
        Me.chkStart.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkStart.Location = New System.Drawing.Point(9, 264)
        Me.chkStart.Name = "chkStart"
        Me.chkStart.Size = New System.Drawing.Size(104, 24)
        Me.chkStart.TabIndex = 8
        Me.chkStart.Text = "Start Navigator"
        '
        'chkAllow
        '
        Me.chkAllow.Location = New System.Drawing.Point(8, 290)
        Me.chkAllow.Name = "chkAllow"
        Me.chkAllow.Size = New System.Drawing.Size(120, 22)
        Me.chkAllow.TabIndex = 9
        Me.chkAllow.Text = "Allow Multisession"
        '
        'cmdConfig
        '
        Me.cmdConfig.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdConfig.Image = My.Resources.Resources.Config
        Me.cmdConfig.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdConfig.Location = New System.Drawing.Point(352, 264)
        Me.cmdConfig.Name = "cmdConfig"
        Me.cmdConfig.Size = New System.Drawing.Size(76, 48)
        Me.cmdConfig.TabIndex = 11
        Me.cmdConfig.Text = "Config"
        Me.cmdConfig.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'cmdShort
        '
        Me.cmdShort.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdShort.Image = My.Resources.Resources.Shortcut2
        Me.cmdShort.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdShort.Location = New System.Drawing.Point(256, 264)
        Me.cmdShort.Name = "cmdShort"
        Me.cmdShort.Size = New System.Drawing.Size(76, 48)
        Me.cmdShort.TabIndex = 10
        Me.cmdShort.Text = "Desktop >"
        Me.cmdShort.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Image = My.Resources.Resources.OK2
        Me.cmdOK.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdOK.Location = New System.Drawing.Point(160, 264)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(76, 48)
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "OK"
        Me.cmdOK.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'frmConnections
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(462, 326)
        Me.Controls.Add(Me.cmdConfig)
        Me.Controls.Add(Me.cmdShort)
        Me.Controls.Add(Me.chkAllow)
        Me.Controls.Add(Me.chkStart)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.lvwCNN)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmConnections"
        Me.Text = "MELLAFEN Server Connections 3"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
