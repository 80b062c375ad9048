Partial Class FormScaler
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
    Friend WithEvents BlendPanel1 As VbPowerPack.BlendPanel

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents btnReset As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents HelpProvider As System.Windows.Forms.HelpProvider
    Friend WithEvents tbarScale As System.Windows.Forms.TrackBar
    Friend WithEvents labPercentage As System.Windows.Forms.Label
    Friend WithEvents labRubric As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FormScaler))
        Me.BlendPanel1 = New VbPowerPack.BlendPanel
        Me.btnHelp = New System.Windows.Forms.Button
        Me.btnReset = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.btnExit = New System.Windows.Forms.Button
        Me.labPercentage = New System.Windows.Forms.Label
        Me.labRubric = New System.Windows.Forms.Label
        Me.tbarScale = New System.Windows.Forms.TrackBar
        Me.HelpProvider = New System.Windows.Forms.HelpProvider
        Me.BlendPanel1.SuspendLayout()
        CType(Me.tbarScale, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BlendPanel1
        '
        Me.BlendPanel1.Blend = New VbPowerPack.BlendFill(VbPowerPack.BlendStyle.Vertical, System.Drawing.SystemColors.InactiveCaption, System.Drawing.SystemColors.Window)
        Me.BlendPanel1.Controls.Add(Me.btnHelp)
        Me.BlendPanel1.Controls.Add(Me.btnReset)
        Me.BlendPanel1.Controls.Add(Me.btnSave)
        Me.BlendPanel1.Controls.Add(Me.btnExit)
        Me.BlendPanel1.Controls.Add(Me.labPercentage)
        Me.BlendPanel1.Controls.Add(Me.labRubric)
        Me.BlendPanel1.Controls.Add(Me.tbarScale)
        Me.BlendPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BlendPanel1.Location = New System.Drawing.Point(0, 0)
        Me.BlendPanel1.Name = "BlendPanel1"
        Me.BlendPanel1.Size = New System.Drawing.Size(472, 284)
        Me.BlendPanel1.TabIndex = 0
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHelp.Location = New System.Drawing.Point(304, 232)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(120, 32)
        Me.btnHelp.TabIndex = 6
        Me.btnHelp.Text = "&Help"
        '
        'btnReset
        '
        Me.btnReset.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnReset.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.btnReset.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnReset.Location = New System.Drawing.Point(304, 176)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.Size = New System.Drawing.Size(120, 48)
        Me.btnReset.TabIndex = 5
        Me.btnReset.Text = "Change zoom to original setting"
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSave.Location = New System.Drawing.Point(40, 176)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(112, 48)
        Me.btnSave.TabIndex = 3
        Me.btnSave.Text = "&Save this setting"
        '
        'btnExit
        '
        Me.btnExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExit.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.btnExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnExit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnExit.Location = New System.Drawing.Point(168, 176)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(120, 48)
        Me.btnExit.TabIndex = 4
        Me.btnExit.Text = "E&xit without change"
        '
        'labPercentage
        '
        Me.labPercentage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.labPercentage.BackColor = System.Drawing.Color.Transparent
        Me.labPercentage.Location = New System.Drawing.Point(48, 144)
        Me.labPercentage.Name = "labPercentage"
        Me.labPercentage.Size = New System.Drawing.Size(376, 24)
        Me.labPercentage.TabIndex = 2
        '
        'labRubric
        '
        Me.labRubric.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.labRubric.BackColor = System.Drawing.Color.Transparent
        Me.labRubric.Location = New System.Drawing.Point(8, 8)
        Me.labRubric.Name = "labRubric"
        Me.labRubric.Size = New System.Drawing.Size(456, 72)
        Me.labRubric.TabIndex = 0
        Me.labRubric.Text = "Drag the slider to see the effect on the main maintenance form.  The program will" & _
            " ensure the window does not exceed the available space on the screen.  You will " & _
            "probably want to drag the dividers between the three main sections of the form s" & _
            "o each section makes good use of the available space."
        '
        'tbarScale
        '
        Me.tbarScale.Anchor = CType(((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbarScale.BackColor = System.Drawing.Color.White
        Me.tbarScale.LargeChange = 1
        Me.tbarScale.Location = New System.Drawing.Point(40, 88)
        Me.tbarScale.Maximum = 60
        Me.tbarScale.Name = "tbarScale"
        Me.tbarScale.Size = New System.Drawing.Size(384, 45)
        Me.tbarScale.TabIndex = 1
        '
        'HelpProvider
        '
        Me.HelpProvider.HelpNamespace = "ValvaRio.chm"
        '
        'FormScaler
        '
        Me.AcceptButton = Me.btnSave
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnExit
        Me.ClientSize = New System.Drawing.Size(472, 284)
        Me.Controls.Add(Me.BlendPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(488, 320)
        Me.Name = "FormScaler"
        Me.Text = "Scale maintenance forms"
        Me.BlendPanel1.ResumeLayout(False)
        CType(Me.tbarScale, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
