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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Main))
        Me.pnlTop = New System.Windows.Forms.Panel
        Me.btnGetData = New System.Windows.Forms.Button
        Me.btnBrowse = New System.Windows.Forms.Button
        Me.txtDbFileName = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.pnlBottom = New System.Windows.Forms.Panel
        Me.labVersion = New System.Windows.Forms.Label
        Me.btnExit = New System.Windows.Forms.Button
        Me.btnHelp = New System.Windows.Forms.Button
        Me.btnUpdate = New System.Windows.Forms.Button
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.HelpProvider = New System.Windows.Forms.HelpProvider
        Me.pnlLeftAndRight = New System.Windows.Forms.Panel
        Me.pnlRight = New System.Windows.Forms.Panel
        Me.txtDocumentURLReplacingText = New System.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.txtDocumentURLTextToReplace = New System.Windows.Forms.TextBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.grpSoftButtonB = New System.Windows.Forms.GroupBox
        Me.rbSoftBDocument = New System.Windows.Forms.RadioButton
        Me.nupdSoftB = New System.Windows.Forms.NumericUpDown
        Me.Label10 = New System.Windows.Forms.Label
        Me.txtSoftBParameter = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.txtSoftBTooltip = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.txtSoftBCaption = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.rbSoftBWeb = New System.Windows.Forms.RadioButton
        Me.rbSoftBIndex = New System.Windows.Forms.RadioButton
        Me.rbSoftBUnused = New System.Windows.Forms.RadioButton
        Me.cbHideDocumentReferences = New System.Windows.Forms.CheckBox
        Me.txtBureauName = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtVersion = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.pnlLeft = New System.Windows.Forms.Panel
        Me.grpSoftButtonA = New System.Windows.Forms.GroupBox
        Me.rbSoftADocument = New System.Windows.Forms.RadioButton
        Me.nupdSoftA = New System.Windows.Forms.NumericUpDown
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtSoftAParameter = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtSoftATooltip = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtSoftACaption = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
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
        Me.pnlTop.SuspendLayout()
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
        Me.pnlTop.BackColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.pnlTop.Controls.Add(Me.btnGetData)
        Me.pnlTop.Controls.Add(Me.btnBrowse)
        Me.pnlTop.Controls.Add(Me.txtDbFileName)
        Me.pnlTop.Controls.Add(Me.Label1)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(772, 112)
        Me.pnlTop.TabIndex = 0
        '
        'btnGetData
        '
        Me.btnGetData.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnGetData.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.btnGetData.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnGetData.Location = New System.Drawing.Point(580, 72)
        Me.btnGetData.Name = "btnGetData"
        Me.btnGetData.Size = New System.Drawing.Size(184, 32)
        Me.btnGetData.TabIndex = 3
        Me.btnGetData.Text = "Get data from the system"
        '
        'btnBrowse
        '
        Me.btnBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBrowse.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.btnBrowse.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnBrowse.Location = New System.Drawing.Point(580, 32)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(184, 32)
        Me.btnBrowse.TabIndex = 2
        Me.btnBrowse.Text = "Browse to the database"
        '
        'txtDbFileName
        '
        Me.txtDbFileName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDbFileName.Location = New System.Drawing.Point(8, 32)
        Me.txtDbFileName.Name = "txtDbFileName"
        Me.txtDbFileName.Size = New System.Drawing.Size(552, 20)
        Me.txtDbFileName.TabIndex = 1
        Me.txtDbFileName.Text = ""
        '
        'Label1
        '
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(344, 32)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Specify the address of the Local Information System database:"
        '
        'pnlBottom
        '
        Me.pnlBottom.BackColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.pnlBottom.Controls.Add(Me.labVersion)
        Me.pnlBottom.Controls.Add(Me.btnExit)
        Me.pnlBottom.Controls.Add(Me.btnHelp)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 497)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(772, 48)
        Me.pnlBottom.TabIndex = 2
        '
        'labVersion
        '
        Me.labVersion.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.labVersion.ForeColor = System.Drawing.Color.White
        Me.labVersion.Location = New System.Drawing.Point(8, 24)
        Me.labVersion.Name = "labVersion"
        Me.labVersion.Size = New System.Drawing.Size(64, 16)
        Me.labVersion.TabIndex = 0
        '
        'btnExit
        '
        Me.btnExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExit.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.btnExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnExit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnExit.Location = New System.Drawing.Point(580, 8)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(184, 32)
        Me.btnExit.TabIndex = 2
        Me.btnExit.Text = "Cancel this change"
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHelp.Location = New System.Drawing.Point(384, 8)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(184, 32)
        Me.btnHelp.TabIndex = 1
        Me.btnHelp.Text = "Get help"
        '
        'btnUpdate
        '
        Me.btnUpdate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUpdate.BackColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.btnUpdate.Enabled = False
        Me.btnUpdate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnUpdate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnUpdate.ForeColor = System.Drawing.Color.White
        Me.btnUpdate.Location = New System.Drawing.Point(580, 456)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(184, 32)
        Me.btnUpdate.TabIndex = 1
        Me.btnUpdate.Text = "Update"
        '
        'OpenFileDialog
        '
        Me.OpenFileDialog.DefaultExt = "mdb"
        Me.OpenFileDialog.FileName = "LocalInformation.mdb"
        Me.OpenFileDialog.Filter = "Database files|*.mdb"
        Me.OpenFileDialog.Title = "Browse to LI Database"
        '
        'HelpProvider
        '
        Me.HelpProvider.HelpNamespace = "MelvaRio.chm"
        '
        'pnlLeftAndRight
        '
        Me.pnlLeftAndRight.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlLeftAndRight.Controls.Add(Me.pnlRight)
        Me.pnlLeftAndRight.Controls.Add(Me.Splitter1)
        Me.pnlLeftAndRight.Controls.Add(Me.pnlLeft)
        Me.pnlLeftAndRight.Location = New System.Drawing.Point(8, 128)
        Me.pnlLeftAndRight.Name = "pnlLeftAndRight"
        Me.pnlLeftAndRight.Size = New System.Drawing.Size(752, 320)
        Me.pnlLeftAndRight.TabIndex = 8
        '
        'pnlRight
        '
        Me.pnlRight.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlRight.Controls.Add(Me.txtDocumentURLReplacingText)
        Me.pnlRight.Controls.Add(Me.Label14)
        Me.pnlRight.Controls.Add(Me.txtDocumentURLTextToReplace)
        Me.pnlRight.Controls.Add(Me.Label15)
        Me.pnlRight.Controls.Add(Me.grpSoftButtonB)
        Me.pnlRight.Controls.Add(Me.cbHideDocumentReferences)
        Me.pnlRight.Controls.Add(Me.txtBureauName)
        Me.pnlRight.Controls.Add(Me.Label5)
        Me.pnlRight.Controls.Add(Me.txtVersion)
        Me.pnlRight.Controls.Add(Me.Label2)
        Me.pnlRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlRight.Location = New System.Drawing.Point(378, 0)
        Me.pnlRight.Name = "pnlRight"
        Me.pnlRight.Size = New System.Drawing.Size(374, 320)
        Me.pnlRight.TabIndex = 1
        '
        'txtDocumentURLReplacingText
        '
        Me.txtDocumentURLReplacingText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDocumentURLReplacingText.Location = New System.Drawing.Point(184, 120)
        Me.txtDocumentURLReplacingText.Name = "txtDocumentURLReplacingText"
        Me.txtDocumentURLReplacingText.Size = New System.Drawing.Size(176, 20)
        Me.txtDocumentURLReplacingText.TabIndex = 8
        Me.txtDocumentURLReplacingText.Text = ""
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(8, 120)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(176, 16)
        Me.Label14.TabIndex = 7
        Me.Label14.Text = "with:"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtDocumentURLTextToReplace
        '
        Me.txtDocumentURLTextToReplace.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDocumentURLTextToReplace.Location = New System.Drawing.Point(184, 96)
        Me.txtDocumentURLTextToReplace.Name = "txtDocumentURLTextToReplace"
        Me.txtDocumentURLTextToReplace.Size = New System.Drawing.Size(176, 20)
        Me.txtDocumentURLTextToReplace.TabIndex = 6
        Me.txtDocumentURLTextToReplace.Text = ""
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(8, 96)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(176, 16)
        Me.Label15.TabIndex = 5
        Me.Label15.Text = "In document references, replace:"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'grpSoftButtonB
        '
        Me.grpSoftButtonB.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpSoftButtonB.Controls.Add(Me.rbSoftBDocument)
        Me.grpSoftButtonB.Controls.Add(Me.nupdSoftB)
        Me.grpSoftButtonB.Controls.Add(Me.Label10)
        Me.grpSoftButtonB.Controls.Add(Me.txtSoftBParameter)
        Me.grpSoftButtonB.Controls.Add(Me.Label11)
        Me.grpSoftButtonB.Controls.Add(Me.txtSoftBTooltip)
        Me.grpSoftButtonB.Controls.Add(Me.Label12)
        Me.grpSoftButtonB.Controls.Add(Me.txtSoftBCaption)
        Me.grpSoftButtonB.Controls.Add(Me.Label13)
        Me.grpSoftButtonB.Controls.Add(Me.rbSoftBWeb)
        Me.grpSoftButtonB.Controls.Add(Me.rbSoftBIndex)
        Me.grpSoftButtonB.Controls.Add(Me.rbSoftBUnused)
        Me.grpSoftButtonB.Location = New System.Drawing.Point(8, 152)
        Me.grpSoftButtonB.Name = "grpSoftButtonB"
        Me.grpSoftButtonB.Size = New System.Drawing.Size(353, 152)
        Me.grpSoftButtonB.TabIndex = 9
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
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(8, 128)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(168, 16)
        Me.Label10.TabIndex = 10
        Me.Label10.Text = "Number of days for new items:"
        '
        'txtSoftBParameter
        '
        Me.txtSoftBParameter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSoftBParameter.Enabled = False
        Me.txtSoftBParameter.Location = New System.Drawing.Point(72, 96)
        Me.txtSoftBParameter.Name = "txtSoftBParameter"
        Me.txtSoftBParameter.Size = New System.Drawing.Size(273, 20)
        Me.txtSoftBParameter.TabIndex = 9
        Me.txtSoftBParameter.Text = ""
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(8, 96)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(64, 16)
        Me.Label11.TabIndex = 8
        Me.Label11.Text = "Parameter:"
        '
        'txtSoftBTooltip
        '
        Me.txtSoftBTooltip.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSoftBTooltip.Enabled = False
        Me.txtSoftBTooltip.Location = New System.Drawing.Point(72, 72)
        Me.txtSoftBTooltip.Name = "txtSoftBTooltip"
        Me.txtSoftBTooltip.Size = New System.Drawing.Size(273, 20)
        Me.txtSoftBTooltip.TabIndex = 7
        Me.txtSoftBTooltip.Text = ""
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(8, 72)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(48, 16)
        Me.Label12.TabIndex = 6
        Me.Label12.Text = "Tooltip:"
        '
        'txtSoftBCaption
        '
        Me.txtSoftBCaption.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSoftBCaption.Enabled = False
        Me.txtSoftBCaption.Location = New System.Drawing.Point(72, 48)
        Me.txtSoftBCaption.Name = "txtSoftBCaption"
        Me.txtSoftBCaption.Size = New System.Drawing.Size(273, 20)
        Me.txtSoftBCaption.TabIndex = 5
        Me.txtSoftBCaption.Text = ""
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(8, 48)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(48, 16)
        Me.Label13.TabIndex = 4
        Me.Label13.Text = "Caption:"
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
        Me.cbHideDocumentReferences.Location = New System.Drawing.Point(96, 64)
        Me.cbHideDocumentReferences.Name = "cbHideDocumentReferences"
        Me.cbHideDocumentReferences.Size = New System.Drawing.Size(176, 24)
        Me.cbHideDocumentReferences.TabIndex = 4
        Me.cbHideDocumentReferences.Text = "Hide document addresses"
        '
        'txtBureauName
        '
        Me.txtBureauName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBureauName.Enabled = False
        Me.txtBureauName.Location = New System.Drawing.Point(96, 40)
        Me.txtBureauName.Name = "txtBureauName"
        Me.txtBureauName.Size = New System.Drawing.Size(264, 20)
        Me.txtBureauName.TabIndex = 3
        Me.txtBureauName.Text = ""
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 40)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(80, 16)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Bureau name:"
        '
        'txtVersion
        '
        Me.txtVersion.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtVersion.Enabled = False
        Me.txtVersion.Location = New System.Drawing.Point(96, 16)
        Me.txtVersion.Name = "txtVersion"
        Me.txtVersion.Size = New System.Drawing.Size(177, 20)
        Me.txtVersion.TabIndex = 1
        Me.txtVersion.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 16)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Current version:"
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(375, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(3, 320)
        Me.Splitter1.TabIndex = 1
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
        Me.pnlLeft.Size = New System.Drawing.Size(375, 320)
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
        Me.grpSoftButtonA.Controls.Add(Me.Label8)
        Me.grpSoftButtonA.Controls.Add(Me.txtSoftACaption)
        Me.grpSoftButtonA.Controls.Add(Me.Label9)
        Me.grpSoftButtonA.Controls.Add(Me.rbSoftAWeb)
        Me.grpSoftButtonA.Controls.Add(Me.rbSoftAIndex)
        Me.grpSoftButtonA.Controls.Add(Me.rbSoftAUnused)
        Me.grpSoftButtonA.Location = New System.Drawing.Point(8, 152)
        Me.grpSoftButtonA.Name = "grpSoftButtonA"
        Me.grpSoftButtonA.Size = New System.Drawing.Size(359, 152)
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
        Me.txtSoftAParameter.Size = New System.Drawing.Size(279, 20)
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
        Me.txtSoftATooltip.Size = New System.Drawing.Size(279, 20)
        Me.txtSoftATooltip.TabIndex = 7
        Me.txtSoftATooltip.Text = ""
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(8, 72)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(48, 16)
        Me.Label8.TabIndex = 6
        Me.Label8.Text = "Tooltip:"
        '
        'txtSoftACaption
        '
        Me.txtSoftACaption.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSoftACaption.Enabled = False
        Me.txtSoftACaption.Location = New System.Drawing.Point(72, 48)
        Me.txtSoftACaption.Name = "txtSoftACaption"
        Me.txtSoftACaption.Size = New System.Drawing.Size(279, 20)
        Me.txtSoftACaption.TabIndex = 5
        Me.txtSoftACaption.Text = ""
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(8, 48)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(48, 16)
        Me.Label9.TabIndex = 4
        Me.Label9.Text = "Caption:"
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
        Me.grpSearchEngine.Enabled = False
        Me.grpSearchEngine.Location = New System.Drawing.Point(8, 8)
        Me.grpSearchEngine.Name = "grpSearchEngine"
        Me.grpSearchEngine.Size = New System.Drawing.Size(359, 112)
        Me.grpSearchEngine.TabIndex = 0
        Me.grpSearchEngine.TabStop = False
        Me.grpSearchEngine.Text = "Search engine"
        '
        'rbNone
        '
        Me.rbNone.Checked = True
        Me.rbNone.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbNone.Location = New System.Drawing.Point(192, 24)
        Me.rbNone.Name = "rbNone"
        Me.rbNone.Size = New System.Drawing.Size(56, 16)
        Me.rbNone.TabIndex = 3
        Me.rbNone.TabStop = True
        Me.rbNone.Text = "None"
        '
        'txtSearchSuffix
        '
        Me.txtSearchSuffix.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSearchSuffix.Location = New System.Drawing.Point(64, 80)
        Me.txtSearchSuffix.Name = "txtSearchSuffix"
        Me.txtSearchSuffix.Size = New System.Drawing.Size(279, 20)
        Me.txtSearchSuffix.TabIndex = 7
        Me.txtSearchSuffix.Text = ""
        '
        'txtSearchPrefix
        '
        Me.txtSearchPrefix.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSearchPrefix.Location = New System.Drawing.Point(64, 48)
        Me.txtSearchPrefix.Name = "txtSearchPrefix"
        Me.txtSearchPrefix.Size = New System.Drawing.Size(279, 20)
        Me.txtSearchPrefix.TabIndex = 5
        Me.txtSearchPrefix.Text = ""
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(24, 80)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(40, 16)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Suffix:"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(24, 48)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(40, 16)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Prefix:"
        '
        'rbOther
        '
        Me.rbOther.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbOther.Location = New System.Drawing.Point(136, 24)
        Me.rbOther.Name = "rbOther"
        Me.rbOther.Size = New System.Drawing.Size(56, 16)
        Me.rbOther.TabIndex = 2
        Me.rbOther.Text = "Other"
        '
        'rbMSN
        '
        Me.rbMSN.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbMSN.Location = New System.Drawing.Point(88, 24)
        Me.rbMSN.Name = "rbMSN"
        Me.rbMSN.Size = New System.Drawing.Size(48, 16)
        Me.rbMSN.TabIndex = 1
        Me.rbMSN.Text = "Bing"
        '
        'rbGoogle
        '
        Me.rbGoogle.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbGoogle.Location = New System.Drawing.Point(24, 24)
        Me.rbGoogle.Name = "rbGoogle"
        Me.rbGoogle.Size = New System.Drawing.Size(64, 16)
        Me.rbGoogle.TabIndex = 0
        Me.rbGoogle.Text = "Google"
        '
        'Main
        '
        Me.AcceptButton = Me.btnUpdate
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.CancelButton = Me.btnExit
        Me.ClientSize = New System.Drawing.Size(772, 545)
        Me.Controls.Add(Me.pnlLeftAndRight)
        Me.Controls.Add(Me.btnUpdate)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.pnlTop)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(780, 580)
        Me.Name = "Main"
        Me.Text = "Update the Local  Information System"
        Me.pnlTop.ResumeLayout(False)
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
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnGetData As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents labVersion As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents txtDbFileName As System.Windows.Forms.TextBox
    Friend WithEvents HelpProvider As System.Windows.Forms.HelpProvider
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents pnlLeftAndRight As System.Windows.Forms.Panel
    Friend WithEvents pnlLeft As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents pnlRight As System.Windows.Forms.Panel
    Friend WithEvents txtVersion As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtBureauName As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents grpSearchEngine As System.Windows.Forms.GroupBox
    Friend WithEvents rbNone As System.Windows.Forms.RadioButton
    Friend WithEvents txtSearchSuffix As System.Windows.Forms.TextBox
    Friend WithEvents txtSearchPrefix As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents rbOther As System.Windows.Forms.RadioButton
    Friend WithEvents rbMSN As System.Windows.Forms.RadioButton
    Friend WithEvents rbGoogle As System.Windows.Forms.RadioButton
    Friend WithEvents grpSoftButtonA As System.Windows.Forms.GroupBox
    Friend WithEvents nupdSoftA As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtSoftAParameter As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtSoftATooltip As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtSoftACaption As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents rbSoftAWeb As System.Windows.Forms.RadioButton
    Friend WithEvents rbSoftBDocument As System.Windows.Forms.RadioButton
    Friend WithEvents rbSoftAIndex As System.Windows.Forms.RadioButton
    Friend WithEvents rbSoftAUnused As System.Windows.Forms.RadioButton
    Friend WithEvents cbHideDocumentReferences As System.Windows.Forms.CheckBox
    Friend WithEvents grpSoftButtonB As System.Windows.Forms.GroupBox
    Friend WithEvents nupdSoftB As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents rbSoftADocument As System.Windows.Forms.RadioButton
    Friend WithEvents txtSoftBParameter As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtSoftBTooltip As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtSoftBCaption As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents rbSoftBWeb As System.Windows.Forms.RadioButton
    Friend WithEvents rbSoftBIndex As System.Windows.Forms.RadioButton
    Friend WithEvents rbSoftBUnused As System.Windows.Forms.RadioButton
    Friend WithEvents txtDocumentURLReplacingText As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtDocumentURLTextToReplace As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
End Class
