Partial Class Main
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents btnSaveAs As System.Windows.Forms.Button
    Friend WithEvents txtNewLocation As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnCopyFrom As System.Windows.Forms.Button
    Friend WithEvents txtOldLocation As System.Windows.Forms.TextBox
    Friend WithEvents labExistingDB As System.Windows.Forms.Label
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents btnInstall As System.Windows.Forms.Button
    Friend WithEvents rbCreateExisting As System.Windows.Forms.RadioButton
    Friend WithEvents rbCreateBlank As System.Windows.Forms.RadioButton
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents labVersion As System.Windows.Forms.Label
    Friend WithEvents rbKeepDatabase As System.Windows.Forms.RadioButton
    Friend WithEvents HelpProvider As System.Windows.Forms.HelpProvider
    Friend WithEvents rbUpgrade As System.Windows.Forms.RadioButton
    Friend WithEvents grpSearchEngine As System.Windows.Forms.GroupBox
    Friend WithEvents txtSearchSuffix As System.Windows.Forms.TextBox
    Friend WithEvents txtSearchPrefix As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents rbOther As System.Windows.Forms.RadioButton
    Friend WithEvents rbMSN As System.Windows.Forms.RadioButton
    Friend WithEvents rbGoogle As System.Windows.Forms.RadioButton
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents txtBureauName As System.Windows.Forms.TextBox
    Friend WithEvents labBureauName As System.Windows.Forms.Label
    Friend WithEvents pnlRight As System.Windows.Forms.Panel
    Friend WithEvents grpSoftButtonA As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cbHideDocumentReferences As System.Windows.Forms.CheckBox
    Friend WithEvents rbSoftAUnused As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents rbSoftAIndex As System.Windows.Forms.RadioButton
    Friend WithEvents rbSoftAWeb As System.Windows.Forms.RadioButton
    Friend WithEvents txtSoftACaption As System.Windows.Forms.TextBox
    Friend WithEvents txtSoftATooltip As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtSoftAParameter As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents nupdSoftA As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtSoftBParameter As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtSoftBTooltip As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtSoftBCaption As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents rbSoftBWeb As System.Windows.Forms.RadioButton
    Friend WithEvents rbSoftBIndex As System.Windows.Forms.RadioButton
    Friend WithEvents rbSoftBUnused As System.Windows.Forms.RadioButton
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents pnlLeftAndRight As System.Windows.Forms.Panel
    Friend WithEvents pnlLeft As System.Windows.Forms.Panel
    Friend WithEvents grpSoftButtonB As System.Windows.Forms.GroupBox
    Friend WithEvents nupdSoftB As System.Windows.Forms.NumericUpDown
    Friend WithEvents rbNone As System.Windows.Forms.RadioButton
    Friend WithEvents txtDocumentURLTextToReplace As System.Windows.Forms.TextBox
    Friend WithEvents txtDocumentURLReplacingText As System.Windows.Forms.TextBox
    Friend WithEvents rbSoftBDocument As System.Windows.Forms.RadioButton
    Friend WithEvents rbSoftADocument As System.Windows.Forms.RadioButton
    Friend WithEvents labReplaceWith As System.Windows.Forms.Label
    Friend WithEvents labReplace As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Main))
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog
        Me.pnlTop = New System.Windows.Forms.Panel
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.rbUpgrade = New System.Windows.Forms.RadioButton
        Me.rbKeepDatabase = New System.Windows.Forms.RadioButton
        Me.rbCreateExisting = New System.Windows.Forms.RadioButton
        Me.rbCreateBlank = New System.Windows.Forms.RadioButton
        Me.btnSaveAs = New System.Windows.Forms.Button
        Me.txtNewLocation = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.pnlBottom = New System.Windows.Forms.Panel
        Me.labVersion = New System.Windows.Forms.Label
        Me.btnHelp = New System.Windows.Forms.Button
        Me.btnInstall = New System.Windows.Forms.Button
        Me.btnExit = New System.Windows.Forms.Button
        Me.btnCopyFrom = New System.Windows.Forms.Button
        Me.txtOldLocation = New System.Windows.Forms.TextBox
        Me.labExistingDB = New System.Windows.Forms.Label
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.HelpProvider = New System.Windows.Forms.HelpProvider
        Me.pnlLeftAndRight = New System.Windows.Forms.Panel
        Me.pnlRight = New System.Windows.Forms.Panel
        Me.txtDocumentURLReplacingText = New System.Windows.Forms.TextBox
        Me.labReplaceWith = New System.Windows.Forms.Label
        Me.txtDocumentURLTextToReplace = New System.Windows.Forms.TextBox
        Me.labReplace = New System.Windows.Forms.Label
        Me.grpSoftButtonB = New System.Windows.Forms.GroupBox
        Me.rbSoftBDocument = New System.Windows.Forms.RadioButton
        Me.nupdSoftB = New System.Windows.Forms.NumericUpDown
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtSoftBParameter = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtSoftBTooltip = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.txtSoftBCaption = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.rbSoftBWeb = New System.Windows.Forms.RadioButton
        Me.rbSoftBIndex = New System.Windows.Forms.RadioButton
        Me.rbSoftBUnused = New System.Windows.Forms.RadioButton
        Me.cbHideDocumentReferences = New System.Windows.Forms.CheckBox
        Me.labBureauName = New System.Windows.Forms.Label
        Me.txtBureauName = New System.Windows.Forms.TextBox
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.pnlLeft = New System.Windows.Forms.Panel
        Me.grpSoftButtonA = New System.Windows.Forms.GroupBox
        Me.rbSoftADocument = New System.Windows.Forms.RadioButton
        Me.nupdSoftA = New System.Windows.Forms.NumericUpDown
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtSoftAParameter = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtSoftATooltip = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtSoftACaption = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.rbSoftAWeb = New System.Windows.Forms.RadioButton
        Me.rbSoftAIndex = New System.Windows.Forms.RadioButton
        Me.rbSoftAUnused = New System.Windows.Forms.RadioButton
        Me.grpSearchEngine = New System.Windows.Forms.GroupBox
        Me.rbNone = New System.Windows.Forms.RadioButton
        Me.txtSearchSuffix = New System.Windows.Forms.TextBox
        Me.txtSearchPrefix = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.rbOther = New System.Windows.Forms.RadioButton
        Me.rbMSN = New System.Windows.Forms.RadioButton
        Me.rbGoogle = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.pnlTop.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        Me.pnlLeftAndRight.SuspendLayout()
        Me.pnlRight.SuspendLayout()
        Me.grpSoftButtonB.SuspendLayout()
        CType(Me.nupdSoftB, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlLeft.SuspendLayout()
        Me.grpSoftButtonA.SuspendLayout()
        CType(Me.nupdSoftA, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpSearchEngine.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlTop
        '
        Me.pnlTop.BackColor = System.Drawing.Color.FromArgb(CType(122, Byte), CType(150, Byte), CType(223, Byte))
        Me.pnlTop.Controls.Add(Me.GroupBox1)
        Me.pnlTop.Controls.Add(Me.btnSaveAs)
        Me.pnlTop.Controls.Add(Me.txtNewLocation)
        Me.pnlTop.Controls.Add(Me.Label1)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(764, 160)
        Me.pnlTop.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbUpgrade)
        Me.GroupBox1.Controls.Add(Me.rbKeepDatabase)
        Me.GroupBox1.Controls.Add(Me.rbCreateExisting)
        Me.GroupBox1.Controls.Add(Me.rbCreateBlank)
        Me.GroupBox1.ForeColor = System.Drawing.Color.White
        Me.GroupBox1.Location = New System.Drawing.Point(8, 56)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(416, 96)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Install type"
        '
        'rbUpgrade
        '
        Me.rbUpgrade.Location = New System.Drawing.Point(48, 72)
        Me.rbUpgrade.Name = "rbUpgrade"
        Me.rbUpgrade.Size = New System.Drawing.Size(336, 16)
        Me.rbUpgrade.TabIndex = 3
        Me.rbUpgrade.Text = "Upgrade a version 2 or 3 system"
        '
        'rbKeepDatabase
        '
        Me.rbKeepDatabase.Location = New System.Drawing.Point(48, 24)
        Me.rbKeepDatabase.Name = "rbKeepDatabase"
        Me.rbKeepDatabase.Size = New System.Drawing.Size(272, 16)
        Me.rbKeepDatabase.TabIndex = 0
        Me.rbKeepDatabase.Text = "Full install: keep the database at this location"
        '
        'rbCreateExisting
        '
        Me.rbCreateExisting.Location = New System.Drawing.Point(48, 56)
        Me.rbCreateExisting.Name = "rbCreateExisting"
        Me.rbCreateExisting.Size = New System.Drawing.Size(336, 16)
        Me.rbCreateExisting.TabIndex = 2
        Me.rbCreateExisting.Text = "Full install using an existing database from a different location"
        '
        'rbCreateBlank
        '
        Me.rbCreateBlank.Checked = True
        Me.rbCreateBlank.Location = New System.Drawing.Point(48, 40)
        Me.rbCreateBlank.Name = "rbCreateBlank"
        Me.rbCreateBlank.Size = New System.Drawing.Size(208, 16)
        Me.rbCreateBlank.TabIndex = 1
        Me.rbCreateBlank.TabStop = True
        Me.rbCreateBlank.Text = "Full install with a blank database"
        '
        'btnSaveAs
        '
        Me.btnSaveAs.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSaveAs.BackColor = System.Drawing.Color.FromArgb(CType(216, Byte), CType(228, Byte), CType(248, Byte))
        Me.btnSaveAs.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSaveAs.Location = New System.Drawing.Point(684, 16)
        Me.btnSaveAs.Name = "btnSaveAs"
        Me.btnSaveAs.Size = New System.Drawing.Size(72, 32)
        Me.btnSaveAs.TabIndex = 2
        Me.btnSaveAs.Text = "Browse"
        '
        'txtNewLocation
        '
        Me.txtNewLocation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNewLocation.Location = New System.Drawing.Point(8, 24)
        Me.txtNewLocation.Name = "txtNewLocation"
        Me.txtNewLocation.Size = New System.Drawing.Size(668, 20)
        Me.txtNewLocation.TabIndex = 1
        Me.txtNewLocation.Text = ""
        '
        'Label1
        '
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(144, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Location for the database:"
        '
        'pnlBottom
        '
        Me.pnlBottom.BackColor = System.Drawing.Color.FromArgb(CType(122, Byte), CType(150, Byte), CType(223, Byte))
        Me.pnlBottom.Controls.Add(Me.labVersion)
        Me.pnlBottom.Controls.Add(Me.btnHelp)
        Me.pnlBottom.Controls.Add(Me.btnInstall)
        Me.pnlBottom.Controls.Add(Me.btnExit)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 532)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(764, 48)
        Me.pnlBottom.TabIndex = 4
        '
        'labVersion
        '
        Me.labVersion.ForeColor = System.Drawing.Color.White
        Me.labVersion.Location = New System.Drawing.Point(8, 8)
        Me.labVersion.Name = "labVersion"
        Me.labVersion.Size = New System.Drawing.Size(96, 32)
        Me.labVersion.TabIndex = 0
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.BackColor = System.Drawing.Color.FromArgb(CType(216, Byte), CType(228, Byte), CType(248, Byte))
        Me.btnHelp.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHelp.Location = New System.Drawing.Point(444, 8)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(72, 32)
        Me.btnHelp.TabIndex = 1
        Me.btnHelp.Text = "Help"
        '
        'btnInstall
        '
        Me.btnInstall.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnInstall.BackColor = System.Drawing.Color.FromArgb(CType(216, Byte), CType(228, Byte), CType(248, Byte))
        Me.btnInstall.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnInstall.Location = New System.Drawing.Point(604, 8)
        Me.btnInstall.Name = "btnInstall"
        Me.btnInstall.Size = New System.Drawing.Size(152, 32)
        Me.btnInstall.TabIndex = 3
        Me.btnInstall.Text = "Install the database"
        '
        'btnExit
        '
        Me.btnExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExit.BackColor = System.Drawing.Color.FromArgb(CType(216, Byte), CType(228, Byte), CType(248, Byte))
        Me.btnExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnExit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnExit.Location = New System.Drawing.Point(524, 8)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(72, 32)
        Me.btnExit.TabIndex = 2
        Me.btnExit.Text = "Exit"
        '
        'btnCopyFrom
        '
        Me.btnCopyFrom.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCopyFrom.BackColor = System.Drawing.Color.FromArgb(CType(122, Byte), CType(150, Byte), CType(223, Byte))
        Me.btnCopyFrom.Enabled = False
        Me.btnCopyFrom.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCopyFrom.ForeColor = System.Drawing.Color.White
        Me.btnCopyFrom.Location = New System.Drawing.Point(684, 176)
        Me.btnCopyFrom.Name = "btnCopyFrom"
        Me.btnCopyFrom.Size = New System.Drawing.Size(72, 32)
        Me.btnCopyFrom.TabIndex = 3
        Me.btnCopyFrom.Text = "Browse"
        '
        'txtOldLocation
        '
        Me.txtOldLocation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtOldLocation.Enabled = False
        Me.txtOldLocation.Location = New System.Drawing.Point(8, 184)
        Me.txtOldLocation.Name = "txtOldLocation"
        Me.txtOldLocation.Size = New System.Drawing.Size(668, 20)
        Me.txtOldLocation.TabIndex = 2
        Me.txtOldLocation.Text = ""
        '
        'labExistingDB
        '
        Me.labExistingDB.Enabled = False
        Me.labExistingDB.ForeColor = System.Drawing.Color.Black
        Me.labExistingDB.Location = New System.Drawing.Point(8, 168)
        Me.labExistingDB.Name = "labExistingDB"
        Me.labExistingDB.Size = New System.Drawing.Size(336, 16)
        Me.labExistingDB.TabIndex = 1
        Me.labExistingDB.Text = "Location of existing database:"
        '
        'HelpProvider
        '
        Me.HelpProvider.HelpNamespace = "LannoNix.chm"
        '
        'pnlLeftAndRight
        '
        Me.pnlLeftAndRight.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlLeftAndRight.Controls.Add(Me.pnlRight)
        Me.pnlLeftAndRight.Controls.Add(Me.Splitter1)
        Me.pnlLeftAndRight.Controls.Add(Me.pnlLeft)
        Me.pnlLeftAndRight.Location = New System.Drawing.Point(8, 216)
        Me.pnlLeftAndRight.Name = "pnlLeftAndRight"
        Me.pnlLeftAndRight.Size = New System.Drawing.Size(752, 315)
        Me.pnlLeftAndRight.TabIndex = 4
        '
        'pnlRight
        '
        Me.pnlRight.BackColor = System.Drawing.Color.FromArgb(CType(216, Byte), CType(228, Byte), CType(248, Byte))
        Me.pnlRight.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlRight.Controls.Add(Me.txtDocumentURLReplacingText)
        Me.pnlRight.Controls.Add(Me.labReplaceWith)
        Me.pnlRight.Controls.Add(Me.txtDocumentURLTextToReplace)
        Me.pnlRight.Controls.Add(Me.labReplace)
        Me.pnlRight.Controls.Add(Me.grpSoftButtonB)
        Me.pnlRight.Controls.Add(Me.cbHideDocumentReferences)
        Me.pnlRight.Controls.Add(Me.labBureauName)
        Me.pnlRight.Controls.Add(Me.txtBureauName)
        Me.pnlRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlRight.Location = New System.Drawing.Point(373, 0)
        Me.pnlRight.Name = "pnlRight"
        Me.pnlRight.Size = New System.Drawing.Size(379, 315)
        Me.pnlRight.TabIndex = 1
        '
        'txtDocumentURLReplacingText
        '
        Me.txtDocumentURLReplacingText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDocumentURLReplacingText.Location = New System.Drawing.Point(192, 112)
        Me.txtDocumentURLReplacingText.Name = "txtDocumentURLReplacingText"
        Me.txtDocumentURLReplacingText.Size = New System.Drawing.Size(176, 20)
        Me.txtDocumentURLReplacingText.TabIndex = 6
        Me.txtDocumentURLReplacingText.Text = ""
        '
        'labReplaceWith
        '
        Me.labReplaceWith.Location = New System.Drawing.Point(16, 112)
        Me.labReplaceWith.Name = "labReplaceWith"
        Me.labReplaceWith.Size = New System.Drawing.Size(176, 16)
        Me.labReplaceWith.TabIndex = 5
        Me.labReplaceWith.Text = "with:"
        Me.labReplaceWith.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtDocumentURLTextToReplace
        '
        Me.txtDocumentURLTextToReplace.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDocumentURLTextToReplace.Location = New System.Drawing.Point(192, 88)
        Me.txtDocumentURLTextToReplace.Name = "txtDocumentURLTextToReplace"
        Me.txtDocumentURLTextToReplace.Size = New System.Drawing.Size(176, 20)
        Me.txtDocumentURLTextToReplace.TabIndex = 4
        Me.txtDocumentURLTextToReplace.Text = ""
        '
        'labReplace
        '
        Me.labReplace.Location = New System.Drawing.Point(16, 88)
        Me.labReplace.Name = "labReplace"
        Me.labReplace.Size = New System.Drawing.Size(176, 16)
        Me.labReplace.TabIndex = 3
        Me.labReplace.Text = "In document references, replace:"
        Me.labReplace.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'grpSoftButtonB
        '
        Me.grpSoftButtonB.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpSoftButtonB.Controls.Add(Me.rbSoftBDocument)
        Me.grpSoftButtonB.Controls.Add(Me.nupdSoftB)
        Me.grpSoftButtonB.Controls.Add(Me.Label8)
        Me.grpSoftButtonB.Controls.Add(Me.txtSoftBParameter)
        Me.grpSoftButtonB.Controls.Add(Me.Label9)
        Me.grpSoftButtonB.Controls.Add(Me.txtSoftBTooltip)
        Me.grpSoftButtonB.Controls.Add(Me.Label10)
        Me.grpSoftButtonB.Controls.Add(Me.txtSoftBCaption)
        Me.grpSoftButtonB.Controls.Add(Me.Label11)
        Me.grpSoftButtonB.Controls.Add(Me.rbSoftBWeb)
        Me.grpSoftButtonB.Controls.Add(Me.rbSoftBIndex)
        Me.grpSoftButtonB.Controls.Add(Me.rbSoftBUnused)
        Me.grpSoftButtonB.Location = New System.Drawing.Point(16, 144)
        Me.grpSoftButtonB.Name = "grpSoftButtonB"
        Me.grpSoftButtonB.Size = New System.Drawing.Size(356, 156)
        Me.grpSoftButtonB.TabIndex = 7
        Me.grpSoftButtonB.TabStop = False
        Me.grpSoftButtonB.Text = "Soft button B"
        '
        'rbSoftBDocument
        '
        Me.rbSoftBDocument.Location = New System.Drawing.Point(256, 24)
        Me.rbSoftBDocument.Name = "rbSoftBDocument"
        Me.rbSoftBDocument.Size = New System.Drawing.Size(80, 16)
        Me.rbSoftBDocument.TabIndex = 3
        Me.rbSoftBDocument.Text = "Document"
        '
        'nupdSoftB
        '
        Me.nupdSoftB.Enabled = False
        Me.nupdSoftB.Location = New System.Drawing.Point(176, 128)
        Me.nupdSoftB.Name = "nupdSoftB"
        Me.nupdSoftB.Size = New System.Drawing.Size(64, 20)
        Me.nupdSoftB.TabIndex = 11
        Me.nupdSoftB.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(8, 128)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(168, 16)
        Me.Label8.TabIndex = 10
        Me.Label8.Text = "Number of days for new items:"
        '
        'txtSoftBParameter
        '
        Me.txtSoftBParameter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSoftBParameter.Enabled = False
        Me.txtSoftBParameter.Location = New System.Drawing.Point(72, 96)
        Me.txtSoftBParameter.Name = "txtSoftBParameter"
        Me.txtSoftBParameter.Size = New System.Drawing.Size(276, 20)
        Me.txtSoftBParameter.TabIndex = 9
        Me.txtSoftBParameter.Text = ""
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(8, 96)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(64, 16)
        Me.Label9.TabIndex = 8
        Me.Label9.Text = "Parameter:"
        '
        'txtSoftBTooltip
        '
        Me.txtSoftBTooltip.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSoftBTooltip.Enabled = False
        Me.txtSoftBTooltip.Location = New System.Drawing.Point(72, 72)
        Me.txtSoftBTooltip.Name = "txtSoftBTooltip"
        Me.txtSoftBTooltip.Size = New System.Drawing.Size(276, 20)
        Me.txtSoftBTooltip.TabIndex = 7
        Me.txtSoftBTooltip.Text = ""
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(8, 72)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(48, 16)
        Me.Label10.TabIndex = 6
        Me.Label10.Text = "Tooltip:"
        '
        'txtSoftBCaption
        '
        Me.txtSoftBCaption.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSoftBCaption.Enabled = False
        Me.txtSoftBCaption.Location = New System.Drawing.Point(72, 48)
        Me.txtSoftBCaption.Name = "txtSoftBCaption"
        Me.txtSoftBCaption.Size = New System.Drawing.Size(276, 20)
        Me.txtSoftBCaption.TabIndex = 5
        Me.txtSoftBCaption.Text = ""
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(8, 48)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(48, 16)
        Me.Label11.TabIndex = 4
        Me.Label11.Text = "Caption:"
        '
        'rbSoftBWeb
        '
        Me.rbSoftBWeb.Location = New System.Drawing.Point(160, 24)
        Me.rbSoftBWeb.Name = "rbSoftBWeb"
        Me.rbSoftBWeb.Size = New System.Drawing.Size(96, 16)
        Me.rbSoftBWeb.TabIndex = 2
        Me.rbSoftBWeb.Text = "Web address"
        '
        'rbSoftBIndex
        '
        Me.rbSoftBIndex.Location = New System.Drawing.Point(72, 24)
        Me.rbSoftBIndex.Name = "rbSoftBIndex"
        Me.rbSoftBIndex.Size = New System.Drawing.Size(88, 16)
        Me.rbSoftBIndex.TabIndex = 1
        Me.rbSoftBIndex.Text = "Index search"
        '
        'rbSoftBUnused
        '
        Me.rbSoftBUnused.Checked = True
        Me.rbSoftBUnused.Location = New System.Drawing.Point(8, 24)
        Me.rbSoftBUnused.Name = "rbSoftBUnused"
        Me.rbSoftBUnused.Size = New System.Drawing.Size(64, 16)
        Me.rbSoftBUnused.TabIndex = 0
        Me.rbSoftBUnused.TabStop = True
        Me.rbSoftBUnused.Text = "Unused"
        '
        'cbHideDocumentReferences
        '
        Me.cbHideDocumentReferences.Location = New System.Drawing.Point(16, 56)
        Me.cbHideDocumentReferences.Name = "cbHideDocumentReferences"
        Me.cbHideDocumentReferences.Size = New System.Drawing.Size(176, 24)
        Me.cbHideDocumentReferences.TabIndex = 2
        Me.cbHideDocumentReferences.Text = "Hide document addresses"
        '
        'labBureauName
        '
        Me.labBureauName.Location = New System.Drawing.Point(16, 16)
        Me.labBureauName.Name = "labBureauName"
        Me.labBureauName.Size = New System.Drawing.Size(136, 16)
        Me.labBureauName.TabIndex = 0
        Me.labBureauName.Text = "Bureau name:"
        '
        'txtBureauName
        '
        Me.txtBureauName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBureauName.Location = New System.Drawing.Point(16, 32)
        Me.txtBureauName.Name = "txtBureauName"
        Me.txtBureauName.Size = New System.Drawing.Size(352, 20)
        Me.txtBureauName.TabIndex = 1
        Me.txtBureauName.Text = ""
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(370, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(3, 315)
        Me.Splitter1.TabIndex = 2
        Me.Splitter1.TabStop = False
        '
        'pnlLeft
        '
        Me.pnlLeft.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlLeft.Controls.Add(Me.grpSoftButtonA)
        Me.pnlLeft.Controls.Add(Me.grpSearchEngine)
        Me.pnlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLeft.Location = New System.Drawing.Point(0, 0)
        Me.pnlLeft.Name = "pnlLeft"
        Me.pnlLeft.Size = New System.Drawing.Size(370, 315)
        Me.pnlLeft.TabIndex = 0
        '
        'grpSoftButtonA
        '
        Me.grpSoftButtonA.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpSoftButtonA.Controls.Add(Me.rbSoftADocument)
        Me.grpSoftButtonA.Controls.Add(Me.nupdSoftA)
        Me.grpSoftButtonA.Controls.Add(Me.Label7)
        Me.grpSoftButtonA.Controls.Add(Me.txtSoftAParameter)
        Me.grpSoftButtonA.Controls.Add(Me.Label6)
        Me.grpSoftButtonA.Controls.Add(Me.txtSoftATooltip)
        Me.grpSoftButtonA.Controls.Add(Me.Label5)
        Me.grpSoftButtonA.Controls.Add(Me.txtSoftACaption)
        Me.grpSoftButtonA.Controls.Add(Me.Label2)
        Me.grpSoftButtonA.Controls.Add(Me.rbSoftAWeb)
        Me.grpSoftButtonA.Controls.Add(Me.rbSoftAIndex)
        Me.grpSoftButtonA.Controls.Add(Me.rbSoftAUnused)
        Me.grpSoftButtonA.Location = New System.Drawing.Point(8, 144)
        Me.grpSoftButtonA.Name = "grpSoftButtonA"
        Me.grpSoftButtonA.Size = New System.Drawing.Size(356, 156)
        Me.grpSoftButtonA.TabIndex = 1
        Me.grpSoftButtonA.TabStop = False
        Me.grpSoftButtonA.Text = "Soft button A"
        '
        'rbSoftADocument
        '
        Me.rbSoftADocument.Location = New System.Drawing.Point(256, 24)
        Me.rbSoftADocument.Name = "rbSoftADocument"
        Me.rbSoftADocument.Size = New System.Drawing.Size(80, 16)
        Me.rbSoftADocument.TabIndex = 3
        Me.rbSoftADocument.Text = "Document"
        '
        'nupdSoftA
        '
        Me.nupdSoftA.Enabled = False
        Me.nupdSoftA.Location = New System.Drawing.Point(176, 128)
        Me.nupdSoftA.Name = "nupdSoftA"
        Me.nupdSoftA.Size = New System.Drawing.Size(64, 20)
        Me.nupdSoftA.TabIndex = 11
        Me.nupdSoftA.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(8, 128)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(168, 16)
        Me.Label7.TabIndex = 10
        Me.Label7.Text = "Number of days for new items:"
        '
        'txtSoftAParameter
        '
        Me.txtSoftAParameter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSoftAParameter.Enabled = False
        Me.txtSoftAParameter.Location = New System.Drawing.Point(72, 96)
        Me.txtSoftAParameter.Name = "txtSoftAParameter"
        Me.txtSoftAParameter.Size = New System.Drawing.Size(276, 20)
        Me.txtSoftAParameter.TabIndex = 9
        Me.txtSoftAParameter.Text = ""
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(8, 96)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(64, 16)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "Parameter:"
        '
        'txtSoftATooltip
        '
        Me.txtSoftATooltip.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSoftATooltip.Enabled = False
        Me.txtSoftATooltip.Location = New System.Drawing.Point(72, 72)
        Me.txtSoftATooltip.Name = "txtSoftATooltip"
        Me.txtSoftATooltip.Size = New System.Drawing.Size(276, 20)
        Me.txtSoftATooltip.TabIndex = 7
        Me.txtSoftATooltip.Text = ""
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 72)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(48, 16)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Tooltip:"
        '
        'txtSoftACaption
        '
        Me.txtSoftACaption.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSoftACaption.Enabled = False
        Me.txtSoftACaption.Location = New System.Drawing.Point(72, 48)
        Me.txtSoftACaption.Name = "txtSoftACaption"
        Me.txtSoftACaption.Size = New System.Drawing.Size(276, 20)
        Me.txtSoftACaption.TabIndex = 5
        Me.txtSoftACaption.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(48, 16)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Caption:"
        '
        'rbSoftAWeb
        '
        Me.rbSoftAWeb.Location = New System.Drawing.Point(160, 24)
        Me.rbSoftAWeb.Name = "rbSoftAWeb"
        Me.rbSoftAWeb.Size = New System.Drawing.Size(96, 16)
        Me.rbSoftAWeb.TabIndex = 2
        Me.rbSoftAWeb.Text = "Web address"
        '
        'rbSoftAIndex
        '
        Me.rbSoftAIndex.Location = New System.Drawing.Point(72, 24)
        Me.rbSoftAIndex.Name = "rbSoftAIndex"
        Me.rbSoftAIndex.Size = New System.Drawing.Size(88, 16)
        Me.rbSoftAIndex.TabIndex = 1
        Me.rbSoftAIndex.Text = "Index search"
        '
        'rbSoftAUnused
        '
        Me.rbSoftAUnused.Checked = True
        Me.rbSoftAUnused.Location = New System.Drawing.Point(8, 24)
        Me.rbSoftAUnused.Name = "rbSoftAUnused"
        Me.rbSoftAUnused.Size = New System.Drawing.Size(64, 16)
        Me.rbSoftAUnused.TabIndex = 0
        Me.rbSoftAUnused.TabStop = True
        Me.rbSoftAUnused.Text = "Unused"
        '
        'grpSearchEngine
        '
        Me.grpSearchEngine.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpSearchEngine.Controls.Add(Me.rbNone)
        Me.grpSearchEngine.Controls.Add(Me.txtSearchSuffix)
        Me.grpSearchEngine.Controls.Add(Me.txtSearchPrefix)
        Me.grpSearchEngine.Controls.Add(Me.Label4)
        Me.grpSearchEngine.Controls.Add(Me.Label3)
        Me.grpSearchEngine.Controls.Add(Me.rbOther)
        Me.grpSearchEngine.Controls.Add(Me.rbMSN)
        Me.grpSearchEngine.Controls.Add(Me.rbGoogle)
        Me.grpSearchEngine.Location = New System.Drawing.Point(8, 8)
        Me.grpSearchEngine.Name = "grpSearchEngine"
        Me.grpSearchEngine.Size = New System.Drawing.Size(356, 104)
        Me.grpSearchEngine.TabIndex = 0
        Me.grpSearchEngine.TabStop = False
        Me.grpSearchEngine.Text = "Search engine"
        '
        'rbNone
        '
        Me.rbNone.Location = New System.Drawing.Point(224, 16)
        Me.rbNone.Name = "rbNone"
        Me.rbNone.Size = New System.Drawing.Size(56, 16)
        Me.rbNone.TabIndex = 3
        Me.rbNone.Text = "None"
        '
        'txtSearchSuffix
        '
        Me.txtSearchSuffix.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSearchSuffix.Enabled = False
        Me.txtSearchSuffix.Location = New System.Drawing.Point(48, 72)
        Me.txtSearchSuffix.Name = "txtSearchSuffix"
        Me.txtSearchSuffix.Size = New System.Drawing.Size(300, 20)
        Me.txtSearchSuffix.TabIndex = 7
        Me.txtSearchSuffix.Text = ""
        '
        'txtSearchPrefix
        '
        Me.txtSearchPrefix.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSearchPrefix.Enabled = False
        Me.txtSearchPrefix.Location = New System.Drawing.Point(48, 40)
        Me.txtSearchPrefix.Name = "txtSearchPrefix"
        Me.txtSearchPrefix.Size = New System.Drawing.Size(300, 20)
        Me.txtSearchPrefix.TabIndex = 5
        Me.txtSearchPrefix.Text = ""
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 72)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(40, 16)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Suffix:"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 40)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(40, 16)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Prefix:"
        '
        'rbOther
        '
        Me.rbOther.Location = New System.Drawing.Point(168, 16)
        Me.rbOther.Name = "rbOther"
        Me.rbOther.Size = New System.Drawing.Size(56, 16)
        Me.rbOther.TabIndex = 2
        Me.rbOther.Text = "Other"
        '
        'rbMSN
        '
        Me.rbMSN.Checked = True
        Me.rbMSN.Location = New System.Drawing.Point(112, 16)
        Me.rbMSN.Name = "rbMSN"
        Me.rbMSN.Size = New System.Drawing.Size(56, 16)
        Me.rbMSN.TabIndex = 1
        Me.rbMSN.TabStop = True
        Me.rbMSN.Text = "Bing"
        '
        'rbGoogle
        '
        Me.rbGoogle.Location = New System.Drawing.Point(48, 16)
        Me.rbGoogle.Name = "rbGoogle"
        Me.rbGoogle.Size = New System.Drawing.Size(64, 16)
        Me.rbGoogle.TabIndex = 0
        Me.rbGoogle.Text = "Google"
        '
        'GroupBox2
        '
        Me.GroupBox2.Location = New System.Drawing.Point(8, 112)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(320, 152)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        '
        'Main
        '
        Me.AcceptButton = Me.btnInstall
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(216, Byte), CType(228, Byte), CType(248, Byte))
        Me.CancelButton = Me.btnExit
        Me.ClientSize = New System.Drawing.Size(764, 580)
        Me.Controls.Add(Me.pnlLeftAndRight)
        Me.Controls.Add(Me.btnCopyFrom)
        Me.Controls.Add(Me.txtOldLocation)
        Me.Controls.Add(Me.labExistingDB)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.pnlTop)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(780, 616)
        Me.Name = "Main"
        Me.Text = "Install NORVOVEX LI Database on a server"
        Me.pnlTop.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlLeftAndRight.ResumeLayout(False)
        Me.pnlRight.ResumeLayout(False)
        Me.grpSoftButtonB.ResumeLayout(False)
        CType(Me.nupdSoftB, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlLeft.ResumeLayout(False)
        Me.grpSoftButtonA.ResumeLayout(False)
        CType(Me.nupdSoftA, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpSearchEngine.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
