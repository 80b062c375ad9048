Partial Public Class Main
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents pnlMaintain As VbPowerPack.BlendPanel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents gridUsers As System.Windows.Forms.DataGrid
    Friend WithEvents btnStop As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents labVersionNumber As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Main))
        Me.pnlMaintain = New VbPowerPack.BlendPanel
        Me.labVersionNumber = New System.Windows.Forms.Label
        Me.btnStop = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.gridUsers = New System.Windows.Forms.DataGrid
        Me.Label1 = New System.Windows.Forms.Label
        Me.pnlMaintain.SuspendLayout()
        CType(Me.gridUsers, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlMaintain
        '
        Me.pnlMaintain.Blend = New VbPowerPack.BlendFill(VbPowerPack.BlendStyle.BackwardDiagonal, System.Drawing.Color.CornflowerBlue, System.Drawing.SystemColors.Window)
        Me.pnlMaintain.Controls.Add(Me.labVersionNumber)
        Me.pnlMaintain.Controls.Add(Me.btnStop)
        Me.pnlMaintain.Controls.Add(Me.btnSave)
        Me.pnlMaintain.Controls.Add(Me.gridUsers)
        Me.pnlMaintain.Controls.Add(Me.Label1)
        Me.pnlMaintain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMaintain.Location = New System.Drawing.Point(0, 0)
        Me.pnlMaintain.Name = "pnlMaintain"
        Me.pnlMaintain.Size = New System.Drawing.Size(544, 293)
        Me.pnlMaintain.TabIndex = 0
        '
        'labVersionNumber
        '
        Me.labVersionNumber.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.labVersionNumber.BackColor = System.Drawing.Color.Transparent
        Me.labVersionNumber.Location = New System.Drawing.Point(8, 256)
        Me.labVersionNumber.Name = "labVersionNumber"
        Me.labVersionNumber.Size = New System.Drawing.Size(32, 24)
        Me.labVersionNumber.TabIndex = 4
        '
        'btnStop
        '
        Me.btnStop.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnStop.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.btnStop.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnStop.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnStop.ForeColor = System.Drawing.Color.Black
        Me.btnStop.Location = New System.Drawing.Point(384, 248)
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Size = New System.Drawing.Size(152, 32)
        Me.btnStop.TabIndex = 3
        Me.btnStop.Text = "Stop editing"
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSave.ForeColor = System.Drawing.Color.Black
        Me.btnSave.Location = New System.Drawing.Point(224, 248)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(152, 32)
        Me.btnSave.TabIndex = 2
        Me.btnSave.Text = "Save your changes"
        '
        'gridUsers
        '
        Me.gridUsers.AlternatingBackColor = System.Drawing.Color.LightSteelBlue
        Me.gridUsers.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gridUsers.BackgroundColor = System.Drawing.Color.LightCyan
        Me.gridUsers.CaptionBackColor = System.Drawing.Color.Blue
        Me.gridUsers.CaptionForeColor = System.Drawing.Color.White
        Me.gridUsers.DataMember = ""
        Me.gridUsers.FlatMode = True
        Me.gridUsers.ForeColor = System.Drawing.Color.Black
        Me.gridUsers.GridLineColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.gridUsers.HeaderBackColor = System.Drawing.Color.Blue
        Me.gridUsers.HeaderForeColor = System.Drawing.Color.White
        Me.gridUsers.Location = New System.Drawing.Point(8, 24)
        Me.gridUsers.Name = "gridUsers"
        Me.gridUsers.SelectionBackColor = System.Drawing.Color.Blue
        Me.gridUsers.SelectionForeColor = System.Drawing.Color.White
        Me.gridUsers.Size = New System.Drawing.Size(528, 208)
        Me.gridUsers.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(312, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Use this form to add, change and remove user ids..."
        '
        'Main
        '
        Me.AcceptButton = Me.btnSave
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnStop
        Me.ClientSize = New System.Drawing.Size(544, 293)
        Me.Controls.Add(Me.pnlMaintain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(368, 192)
        Me.Name = "Main"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Text = "Maintain Local Information System ids"
        Me.pnlMaintain.ResumeLayout(False)
        CType(Me.gridUsers, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
