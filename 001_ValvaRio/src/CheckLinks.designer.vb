<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CheckLinks
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(CheckLinks))
        Me.BlendPanel1 = New VbPowerPack.BlendPanel
        Me.txtTimeout = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.pbInternal = New System.Windows.Forms.ProgressBar
        Me.labInternalFailed = New System.Windows.Forms.Label
        Me.labInternalChecked = New System.Windows.Forms.Label
        Me.cbCheckInternal = New System.Windows.Forms.CheckBox
        Me.btnHelp = New System.Windows.Forms.Button
        Me.pbWebLinks = New System.Windows.Forms.ProgressBar
        Me.pbDocLinks = New System.Windows.Forms.ProgressBar
        Me.txtEndAt = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtStartFrom = New System.Windows.Forms.TextBox
        Me.labProgress = New System.Windows.Forms.Label
        Me.labProgressText = New System.Windows.Forms.Label
        Me.labDocumentFailed = New System.Windows.Forms.Label
        Me.labDocumentChecked = New System.Windows.Forms.Label
        Me.labWebFailed = New System.Windows.Forms.Label
        Me.labWebChecked = New System.Windows.Forms.Label
        Me.cbCheckDocument = New System.Windows.Forms.CheckBox
        Me.cbCheckWeb = New System.Windows.Forms.CheckBox
        Me.btnStart = New System.Windows.Forms.Button
        Me.btnExit = New System.Windows.Forms.Button
        Me.HelpProvider = New System.Windows.Forms.HelpProvider
        Me.timerPreventSleep = New System.Windows.Forms.Timer(Me.components)
        Me.Label4 = New System.Windows.Forms.Label
        Me.BlendPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'BlendPanel1
        '
        Me.BlendPanel1.Blend = New VbPowerPack.BlendFill(VbPowerPack.BlendStyle.Vertical, System.Drawing.SystemColors.InactiveCaption, System.Drawing.SystemColors.Window)
        Me.BlendPanel1.Controls.Add(Me.Label4)
        Me.BlendPanel1.Controls.Add(Me.txtTimeout)
        Me.BlendPanel1.Controls.Add(Me.Label3)
        Me.BlendPanel1.Controls.Add(Me.pbInternal)
        Me.BlendPanel1.Controls.Add(Me.labInternalFailed)
        Me.BlendPanel1.Controls.Add(Me.labInternalChecked)
        Me.BlendPanel1.Controls.Add(Me.cbCheckInternal)
        Me.BlendPanel1.Controls.Add(Me.btnHelp)
        Me.BlendPanel1.Controls.Add(Me.pbWebLinks)
        Me.BlendPanel1.Controls.Add(Me.pbDocLinks)
        Me.BlendPanel1.Controls.Add(Me.txtEndAt)
        Me.BlendPanel1.Controls.Add(Me.Label2)
        Me.BlendPanel1.Controls.Add(Me.Label1)
        Me.BlendPanel1.Controls.Add(Me.txtStartFrom)
        Me.BlendPanel1.Controls.Add(Me.labProgress)
        Me.BlendPanel1.Controls.Add(Me.labProgressText)
        Me.BlendPanel1.Controls.Add(Me.labDocumentFailed)
        Me.BlendPanel1.Controls.Add(Me.labDocumentChecked)
        Me.BlendPanel1.Controls.Add(Me.labWebFailed)
        Me.BlendPanel1.Controls.Add(Me.labWebChecked)
        Me.BlendPanel1.Controls.Add(Me.cbCheckDocument)
        Me.BlendPanel1.Controls.Add(Me.cbCheckWeb)
        Me.BlendPanel1.Controls.Add(Me.btnStart)
        Me.BlendPanel1.Controls.Add(Me.btnExit)
        Me.BlendPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BlendPanel1.Location = New System.Drawing.Point(0, 0)
        Me.BlendPanel1.Name = "BlendPanel1"
        Me.BlendPanel1.Size = New System.Drawing.Size(400, 418)
        Me.BlendPanel1.TabIndex = 0
        '
        'txtTimeout
        '
        Me.txtTimeout.Location = New System.Drawing.Point(304, 64)
        Me.txtTimeout.Name = "txtTimeout"
        Me.txtTimeout.Size = New System.Drawing.Size(40, 20)
        Me.txtTimeout.TabIndex = 8
        Me.txtTimeout.Text = ""
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(200, 64)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(96, 16)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Web timeout:"
        '
        'pbInternal
        '
        Me.pbInternal.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbInternal.Location = New System.Drawing.Point(8, 296)
        Me.pbInternal.Name = "pbInternal"
        Me.pbInternal.Size = New System.Drawing.Size(376, 16)
        Me.pbInternal.TabIndex = 20
        Me.pbInternal.Visible = False
        '
        'labInternalFailed
        '
        Me.labInternalFailed.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.labInternalFailed.BackColor = System.Drawing.Color.Transparent
        Me.labInternalFailed.Location = New System.Drawing.Point(8, 280)
        Me.labInternalFailed.Name = "labInternalFailed"
        Me.labInternalFailed.Size = New System.Drawing.Size(368, 16)
        Me.labInternalFailed.TabIndex = 19
        Me.labInternalFailed.Text = "Internal links failed:"
        '
        'labInternalChecked
        '
        Me.labInternalChecked.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.labInternalChecked.BackColor = System.Drawing.Color.Transparent
        Me.labInternalChecked.Location = New System.Drawing.Point(8, 264)
        Me.labInternalChecked.Name = "labInternalChecked"
        Me.labInternalChecked.Size = New System.Drawing.Size(368, 16)
        Me.labInternalChecked.TabIndex = 18
        Me.labInternalChecked.Text = "Internal links checked:"
        '
        'cbCheckInternal
        '
        Me.cbCheckInternal.BackColor = System.Drawing.Color.Transparent
        Me.cbCheckInternal.Checked = True
        Me.cbCheckInternal.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbCheckInternal.Location = New System.Drawing.Point(16, 64)
        Me.cbCheckInternal.Name = "cbCheckInternal"
        Me.cbCheckInternal.Size = New System.Drawing.Size(136, 24)
        Me.cbCheckInternal.TabIndex = 2
        Me.cbCheckInternal.Text = "Check internal links"
        '
        'btnHelp
        '
        Me.btnHelp.BackColor = System.Drawing.Color.FromArgb(CType(216, Byte), CType(228, Byte), CType(248, Byte))
        Me.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHelp.Location = New System.Drawing.Point(272, 96)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(112, 40)
        Me.btnHelp.TabIndex = 11
        Me.btnHelp.Text = "H&elp"
        '
        'pbWebLinks
        '
        Me.pbWebLinks.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbWebLinks.Location = New System.Drawing.Point(8, 184)
        Me.pbWebLinks.Name = "pbWebLinks"
        Me.pbWebLinks.Size = New System.Drawing.Size(376, 16)
        Me.pbWebLinks.TabIndex = 14
        Me.pbWebLinks.Visible = False
        '
        'pbDocLinks
        '
        Me.pbDocLinks.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbDocLinks.Location = New System.Drawing.Point(8, 240)
        Me.pbDocLinks.Name = "pbDocLinks"
        Me.pbDocLinks.Size = New System.Drawing.Size(376, 16)
        Me.pbDocLinks.TabIndex = 17
        Me.pbDocLinks.Visible = False
        '
        'txtEndAt
        '
        Me.txtEndAt.Location = New System.Drawing.Point(304, 40)
        Me.txtEndAt.Name = "txtEndAt"
        Me.txtEndAt.Size = New System.Drawing.Size(80, 20)
        Me.txtEndAt.TabIndex = 7
        Me.txtEndAt.Text = ""
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(200, 42)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(96, 16)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Stop checking at:"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(200, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(96, 16)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Start checking at:"
        '
        'txtStartFrom
        '
        Me.txtStartFrom.Location = New System.Drawing.Point(304, 16)
        Me.txtStartFrom.Name = "txtStartFrom"
        Me.txtStartFrom.Size = New System.Drawing.Size(80, 20)
        Me.txtStartFrom.TabIndex = 6
        Me.txtStartFrom.Text = ""
        '
        'labProgress
        '
        Me.labProgress.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.labProgress.BackColor = System.Drawing.Color.Transparent
        Me.labProgress.Location = New System.Drawing.Point(16, 344)
        Me.labProgress.Name = "labProgress"
        Me.labProgress.Size = New System.Drawing.Size(368, 64)
        Me.labProgress.TabIndex = 22
        '
        'labProgressText
        '
        Me.labProgressText.BackColor = System.Drawing.Color.Transparent
        Me.labProgressText.Location = New System.Drawing.Point(8, 328)
        Me.labProgressText.Name = "labProgressText"
        Me.labProgressText.Size = New System.Drawing.Size(112, 16)
        Me.labProgressText.TabIndex = 21
        '
        'labDocumentFailed
        '
        Me.labDocumentFailed.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.labDocumentFailed.BackColor = System.Drawing.Color.Transparent
        Me.labDocumentFailed.Location = New System.Drawing.Point(8, 224)
        Me.labDocumentFailed.Name = "labDocumentFailed"
        Me.labDocumentFailed.Size = New System.Drawing.Size(368, 16)
        Me.labDocumentFailed.TabIndex = 16
        Me.labDocumentFailed.Text = "Document links failed:"
        '
        'labDocumentChecked
        '
        Me.labDocumentChecked.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.labDocumentChecked.BackColor = System.Drawing.Color.Transparent
        Me.labDocumentChecked.Location = New System.Drawing.Point(8, 208)
        Me.labDocumentChecked.Name = "labDocumentChecked"
        Me.labDocumentChecked.Size = New System.Drawing.Size(368, 16)
        Me.labDocumentChecked.TabIndex = 15
        Me.labDocumentChecked.Text = "Document links checked:"
        '
        'labWebFailed
        '
        Me.labWebFailed.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.labWebFailed.BackColor = System.Drawing.Color.Transparent
        Me.labWebFailed.Location = New System.Drawing.Point(8, 168)
        Me.labWebFailed.Name = "labWebFailed"
        Me.labWebFailed.Size = New System.Drawing.Size(368, 16)
        Me.labWebFailed.TabIndex = 13
        Me.labWebFailed.Text = "Web links failed:"
        '
        'labWebChecked
        '
        Me.labWebChecked.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.labWebChecked.BackColor = System.Drawing.Color.Transparent
        Me.labWebChecked.Location = New System.Drawing.Point(8, 152)
        Me.labWebChecked.Name = "labWebChecked"
        Me.labWebChecked.Size = New System.Drawing.Size(368, 16)
        Me.labWebChecked.TabIndex = 12
        Me.labWebChecked.Text = "Web links checked:"
        '
        'cbCheckDocument
        '
        Me.cbCheckDocument.BackColor = System.Drawing.Color.Transparent
        Me.cbCheckDocument.Checked = True
        Me.cbCheckDocument.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbCheckDocument.Location = New System.Drawing.Point(16, 38)
        Me.cbCheckDocument.Name = "cbCheckDocument"
        Me.cbCheckDocument.Size = New System.Drawing.Size(136, 24)
        Me.cbCheckDocument.TabIndex = 1
        Me.cbCheckDocument.Text = "Check document links"
        '
        'cbCheckWeb
        '
        Me.cbCheckWeb.BackColor = System.Drawing.Color.Transparent
        Me.cbCheckWeb.Checked = True
        Me.cbCheckWeb.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbCheckWeb.Location = New System.Drawing.Point(16, 14)
        Me.cbCheckWeb.Name = "cbCheckWeb"
        Me.cbCheckWeb.Size = New System.Drawing.Size(112, 24)
        Me.cbCheckWeb.TabIndex = 0
        Me.cbCheckWeb.Text = "Check web links"
        '
        'btnStart
        '
        Me.btnStart.BackColor = System.Drawing.Color.FromArgb(CType(216, Byte), CType(228, Byte), CType(248, Byte))
        Me.btnStart.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnStart.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnStart.Location = New System.Drawing.Point(32, 96)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(112, 40)
        Me.btnStart.TabIndex = 9
        Me.btnStart.Text = "&Start"
        '
        'btnExit
        '
        Me.btnExit.BackColor = System.Drawing.Color.FromArgb(CType(216, Byte), CType(228, Byte), CType(248, Byte))
        Me.btnExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnExit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnExit.Location = New System.Drawing.Point(152, 96)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(112, 40)
        Me.btnExit.TabIndex = 10
        Me.btnExit.Text = "E&xit"
        '
        'HelpProvider
        '
        Me.HelpProvider.HelpNamespace = "ValvaRio.chm"
        '
        'timerPreventSleep
        '
        Me.timerPreventSleep.Interval = 30000
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(352, 64)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(32, 16)
        Me.Label4.TabIndex = 23
        Me.Label4.Text = "secs"
        '
        'CheckLinks
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(400, 418)
        Me.Controls.Add(Me.BlendPanel1)
        Me.HelpProvider.SetHelpKeyword(Me, "Check.htm")
        Me.HelpProvider.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(416, 456)
        Me.Name = "CheckLinks"
        Me.HelpProvider.SetShowHelp(Me, True)
        Me.Text = "Check links"
        Me.BlendPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents BlendPanel1 As VbPowerPack.BlendPanel
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents cbCheckWeb As System.Windows.Forms.CheckBox
    Friend WithEvents cbCheckDocument As System.Windows.Forms.CheckBox
    Friend WithEvents labWebChecked As System.Windows.Forms.Label
    Friend WithEvents labWebFailed As System.Windows.Forms.Label
    Friend WithEvents labDocumentFailed As System.Windows.Forms.Label
    Friend WithEvents labDocumentChecked As System.Windows.Forms.Label
    Friend WithEvents labProgress As System.Windows.Forms.Label
    Friend WithEvents labProgressText As System.Windows.Forms.Label
    Friend WithEvents HelpProvider As System.Windows.Forms.HelpProvider
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtStartFrom As System.Windows.Forms.TextBox
    Friend WithEvents txtEndAt As System.Windows.Forms.TextBox
    Friend WithEvents pbDocLinks As System.Windows.Forms.ProgressBar
    Friend WithEvents pbWebLinks As System.Windows.Forms.ProgressBar
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents timerPreventSleep As System.Windows.Forms.Timer
    Friend WithEvents pbInternal As System.Windows.Forms.ProgressBar
    Friend WithEvents labInternalFailed As System.Windows.Forms.Label
    Friend WithEvents labInternalChecked As System.Windows.Forms.Label
    Friend WithEvents cbCheckInternal As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtTimeout As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
End Class
