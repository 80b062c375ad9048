Option Strict Off
Option Explicit On 

Imports Microsoft.Win32
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.Data.OleDb


Partial Public Class Main
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Main))
        Me.panelMain = New System.Windows.Forms.Panel()
        Me.grpSortOrder = New System.Windows.Forms.GroupBox()
        Me.rbAlphabetic = New System.Windows.Forms.RadioButton()
        Me.rbLatestFirst = New System.Windows.Forms.RadioButton()
        Me.btnScale = New VbPowerPack.ImageButton()
        Me.btnExport = New System.Windows.Forms.Button()
        Me.btnRecent = New System.Windows.Forms.Button()
        Me.labVersion = New System.Windows.Forms.Label()
        Me.btnLIRef = New System.Windows.Forms.Button()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.btnDBId = New System.Windows.Forms.Button()
        Me.btnRepair = New System.Windows.Forms.Button()
        Me.btnCheck = New System.Windows.Forms.Button()
        Me.btnReview = New System.Windows.Forms.Button()
        Me.btnChange = New System.Windows.Forms.Button()
        Me.btnAZ = New System.Windows.Forms.Button()
        Me.btnSearch = New System.Windows.Forms.Button()
        Me.txtSearch = New System.Windows.Forms.TextBox()
        Me.btnNew = New System.Windows.Forms.Button()
        Me.splitterMain = New System.Windows.Forms.Splitter()
        Me.tpanelExtras = New VbPowerPack.TaskPane()
        Me.tframeAltIndexes = New VbPowerPack.TaskFrame()
        Me.gridAltIndexes = New System.Windows.Forms.DataGrid()
        Me.tframeWebLinks = New VbPowerPack.TaskFrame()
        Me.gridWebLinks = New System.Windows.Forms.DataGrid()
        Me.tframeDocLinks = New VbPowerPack.TaskFrame()
        Me.gridDocumentLinks = New System.Windows.Forms.DataGrid()
        Me.splitterExtras = New System.Windows.Forms.Splitter()
        Me.panelItem = New System.Windows.Forms.Panel()
        Me.btnIndex = New System.Windows.Forms.Button()
        Me.rbObscurePopularity = New System.Windows.Forms.RadioButton()
        Me.rbNormalPopularity = New System.Windows.Forms.RadioButton()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.rbHighPopularity = New System.Windows.Forms.RadioButton()
        Me.btnUpdated = New VbPowerPack.ImageButton()
        Me.txtSearchTerms = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtItemText = New System.Windows.Forms.TextBox()
        Me.ibPrev = New VbPowerPack.ImageButton()
        Me.ibNext = New VbPowerPack.ImageButton()
        Me.labPosition = New System.Windows.Forms.Label()
        Me.txtItemRef = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.txtWhenLastChanged = New System.Windows.Forms.TextBox()
        Me.txtWhenAdded = New System.Windows.Forms.TextBox()
        Me.txtReviewDate = New System.Windows.Forms.TextBox()
        Me.txtItemTitle = New System.Windows.Forms.TextBox()
        Me.txtItemId = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.HelpProvider = New System.Windows.Forms.HelpProvider()
        Me.timerPreventSleep = New System.Windows.Forms.Timer(Me.components)
        Me.panelMain.SuspendLayout()
        Me.grpSortOrder.SuspendLayout()
        Me.tpanelExtras.SuspendLayout()
        Me.tframeAltIndexes.SuspendLayout()
        CType(Me.gridAltIndexes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tframeWebLinks.SuspendLayout()
        CType(Me.gridWebLinks, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tframeDocLinks.SuspendLayout()
        CType(Me.gridDocumentLinks, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelItem.SuspendLayout()
        Me.SuspendLayout()
        '
        'panelMain
        '
        Me.panelMain.BackColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.panelMain.Controls.Add(Me.grpSortOrder)
        Me.panelMain.Controls.Add(Me.btnScale)
        Me.panelMain.Controls.Add(Me.btnExport)
        Me.panelMain.Controls.Add(Me.btnRecent)
        Me.panelMain.Controls.Add(Me.labVersion)
        Me.panelMain.Controls.Add(Me.btnLIRef)
        Me.panelMain.Controls.Add(Me.btnHelp)
        Me.panelMain.Controls.Add(Me.btnDBId)
        Me.panelMain.Controls.Add(Me.btnRepair)
        Me.panelMain.Controls.Add(Me.btnCheck)
        Me.panelMain.Controls.Add(Me.btnReview)
        Me.panelMain.Controls.Add(Me.btnChange)
        Me.panelMain.Controls.Add(Me.btnAZ)
        Me.panelMain.Controls.Add(Me.btnSearch)
        Me.panelMain.Controls.Add(Me.txtSearch)
        Me.panelMain.Controls.Add(Me.btnNew)
        Me.panelMain.Dock = System.Windows.Forms.DockStyle.Left
        Me.panelMain.Location = New System.Drawing.Point(0, 0)
        Me.panelMain.Name = "panelMain"
        Me.panelMain.Size = New System.Drawing.Size(152, 564)
        Me.panelMain.TabIndex = 0
        '
        'grpSortOrder
        '
        Me.grpSortOrder.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpSortOrder.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.grpSortOrder.Controls.Add(Me.rbAlphabetic)
        Me.grpSortOrder.Controls.Add(Me.rbLatestFirst)
        Me.grpSortOrder.ForeColor = System.Drawing.Color.Black
        Me.grpSortOrder.Location = New System.Drawing.Point(8, 392)
        Me.grpSortOrder.Name = "grpSortOrder"
        Me.grpSortOrder.Size = New System.Drawing.Size(136, 72)
        Me.grpSortOrder.TabIndex = 12
        Me.grpSortOrder.TabStop = False
        Me.grpSortOrder.Text = "Search result order"
        '
        'rbAlphabetic
        '
        Me.rbAlphabetic.ForeColor = System.Drawing.Color.Black
        Me.rbAlphabetic.Location = New System.Drawing.Point(8, 40)
        Me.rbAlphabetic.Name = "rbAlphabetic"
        Me.rbAlphabetic.Size = New System.Drawing.Size(120, 24)
        Me.rbAlphabetic.TabIndex = 1
        Me.rbAlphabetic.Text = "Alphabetic"
        '
        'rbLatestFirst
        '
        Me.rbLatestFirst.Checked = True
        Me.rbLatestFirst.ForeColor = System.Drawing.Color.Black
        Me.rbLatestFirst.Location = New System.Drawing.Point(8, 16)
        Me.rbLatestFirst.Name = "rbLatestFirst"
        Me.rbLatestFirst.Size = New System.Drawing.Size(120, 24)
        Me.rbLatestFirst.TabIndex = 0
        Me.rbLatestFirst.TabStop = True
        Me.rbLatestFirst.Text = "Latest first"
        '
        'btnScale
        '
        Me.btnScale.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnScale.BackColor = System.Drawing.Color.Transparent
        Me.btnScale.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnScale.DisabledImage = CType(resources.GetObject("btnScale.DisabledImage"), System.Drawing.Image)
        Me.HelpProvider.SetHelpKeyword(Me.btnScale, "Scale.htm")
        Me.HelpProvider.SetHelpNavigator(Me.btnScale, System.Windows.Forms.HelpNavigator.Topic)
        Me.HelpProvider.SetHelpString(Me.btnScale, "")
        Me.btnScale.HoverImage = CType(resources.GetObject("btnScale.HoverImage"), System.Drawing.Image)
        Me.btnScale.Location = New System.Drawing.Point(56, 528)
        Me.btnScale.Name = "btnScale"
        Me.btnScale.NormalImage = CType(resources.GetObject("btnScale.NormalImage"), System.Drawing.Image)
        Me.btnScale.PressedImage = CType(resources.GetObject("btnScale.PressedImage"), System.Drawing.Image)
        Me.HelpProvider.SetShowHelp(Me.btnScale, True)
        Me.btnScale.Size = New System.Drawing.Size(19, 19)
        Me.btnScale.SizeMode = VbPowerPack.ImageButtonSizeMode.StretchImage
        Me.btnScale.TabIndex = 14
        Me.btnScale.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip.SetToolTip(Me.btnScale, "Resize buttons and text")
        '
        'btnExport
        '
        Me.btnExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExport.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.btnExport.Enabled = False
        Me.btnExport.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnExport.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExport.ForeColor = System.Drawing.Color.Black
        Me.HelpProvider.SetHelpKeyword(Me.btnExport, "Export.htm")
        Me.HelpProvider.SetHelpNavigator(Me.btnExport, System.Windows.Forms.HelpNavigator.Topic)
        Me.btnExport.Location = New System.Drawing.Point(8, 200)
        Me.btnExport.Name = "btnExport"
        Me.HelpProvider.SetShowHelp(Me.btnExport, True)
        Me.btnExport.Size = New System.Drawing.Size(136, 48)
        Me.btnExport.TabIndex = 8
        Me.btnExport.Text = "&Export selected to Excel"
        Me.ToolTip.SetToolTip(Me.btnExport, "Click to export the selected item(s) to Excel")
        '
        'btnRecent
        '
        Me.btnRecent.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRecent.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.btnRecent.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRecent.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRecent.ForeColor = System.Drawing.Color.Black
        Me.HelpProvider.SetHelpKeyword(Me.btnRecent, "Changes.htm")
        Me.HelpProvider.SetHelpNavigator(Me.btnRecent, System.Windows.Forms.HelpNavigator.Topic)
        Me.btnRecent.Location = New System.Drawing.Point(8, 120)
        Me.btnRecent.Name = "btnRecent"
        Me.HelpProvider.SetShowHelp(Me.btnRecent, True)
        Me.btnRecent.Size = New System.Drawing.Size(64, 32)
        Me.btnRecent.TabIndex = 5
        Me.btnRecent.Text = "Recen&t"
        Me.ToolTip.SetToolTip(Me.btnRecent, "Click to look for entries changed since a given date")
        '
        'labVersion
        '
        Me.labVersion.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.labVersion.ForeColor = System.Drawing.Color.White
        Me.labVersion.Location = New System.Drawing.Point(8, 530)
        Me.labVersion.Name = "labVersion"
        Me.labVersion.Size = New System.Drawing.Size(32, 16)
        Me.labVersion.TabIndex = 13
        '
        'btnLIRef
        '
        Me.btnLIRef.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLIRef.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.btnLIRef.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLIRef.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLIRef.ForeColor = System.Drawing.Color.Black
        Me.HelpProvider.SetHelpKeyword(Me.btnLIRef, "LIId.htm")
        Me.HelpProvider.SetHelpNavigator(Me.btnLIRef, System.Windows.Forms.HelpNavigator.Topic)
        Me.btnLIRef.Location = New System.Drawing.Point(80, 160)
        Me.btnLIRef.Name = "btnLIRef"
        Me.HelpProvider.SetShowHelp(Me.btnLIRef, True)
        Me.btnLIRef.Size = New System.Drawing.Size(64, 32)
        Me.btnLIRef.TabIndex = 7
        Me.btnLIRef.Text = "&LI ref"
        Me.ToolTip.SetToolTip(Me.btnLIRef, "Click to find entries that carry a given local index reference starting with...")
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHelp.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnHelp.ForeColor = System.Drawing.Color.Black
        Me.HelpProvider.SetHelpKeyword(Me.btnHelp, "Overview.htm")
        Me.HelpProvider.SetHelpNavigator(Me.btnHelp, System.Windows.Forms.HelpNavigator.Topic)
        Me.btnHelp.Location = New System.Drawing.Point(88, 522)
        Me.btnHelp.Name = "btnHelp"
        Me.HelpProvider.SetShowHelp(Me.btnHelp, True)
        Me.btnHelp.Size = New System.Drawing.Size(56, 32)
        Me.btnHelp.TabIndex = 15
        Me.btnHelp.Text = "&Help"
        Me.ToolTip.SetToolTip(Me.btnHelp, "Click for help with maintaining the local information database")
        '
        'btnDBId
        '
        Me.btnDBId.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDBId.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.btnDBId.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDBId.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDBId.ForeColor = System.Drawing.Color.Black
        Me.HelpProvider.SetHelpKeyword(Me.btnDBId, "DBId.htm")
        Me.HelpProvider.SetHelpNavigator(Me.btnDBId, System.Windows.Forms.HelpNavigator.Topic)
        Me.btnDBId.Location = New System.Drawing.Point(8, 160)
        Me.btnDBId.Name = "btnDBId"
        Me.HelpProvider.SetShowHelp(Me.btnDBId, True)
        Me.btnDBId.Size = New System.Drawing.Size(64, 32)
        Me.btnDBId.TabIndex = 6
        Me.btnDBId.Text = "&DB id"
        Me.ToolTip.SetToolTip(Me.btnDBId, "Click to retrieve an entry by its database id")
        '
        'btnRepair
        '
        Me.btnRepair.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRepair.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.btnRepair.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRepair.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRepair.ForeColor = System.Drawing.Color.Black
        Me.HelpProvider.SetHelpKeyword(Me.btnRepair, "Repair.htm")
        Me.HelpProvider.SetHelpNavigator(Me.btnRepair, System.Windows.Forms.HelpNavigator.Topic)
        Me.btnRepair.Location = New System.Drawing.Point(8, 336)
        Me.btnRepair.Name = "btnRepair"
        Me.HelpProvider.SetShowHelp(Me.btnRepair, True)
        Me.btnRepair.Size = New System.Drawing.Size(136, 48)
        Me.btnRepair.TabIndex = 11
        Me.btnRepair.Text = "Re&pair and compact"
        Me.ToolTip.SetToolTip(Me.btnRepair, "Click to repair and compact the database (requires exclusive access)")
        '
        'btnCheck
        '
        Me.btnCheck.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCheck.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.btnCheck.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCheck.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCheck.ForeColor = System.Drawing.Color.Black
        Me.HelpProvider.SetHelpKeyword(Me.btnCheck, "Check.htm")
        Me.HelpProvider.SetHelpNavigator(Me.btnCheck, System.Windows.Forms.HelpNavigator.Topic)
        Me.btnCheck.Location = New System.Drawing.Point(8, 296)
        Me.btnCheck.Name = "btnCheck"
        Me.HelpProvider.SetShowHelp(Me.btnCheck, True)
        Me.btnCheck.Size = New System.Drawing.Size(136, 32)
        Me.btnCheck.TabIndex = 10
        Me.btnCheck.Text = "Chec&k links"
        Me.ToolTip.SetToolTip(Me.btnCheck, "Click to check links in the database are valid")
        '
        'btnReview
        '
        Me.btnReview.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnReview.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.btnReview.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnReview.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnReview.ForeColor = System.Drawing.Color.Black
        Me.HelpProvider.SetHelpKeyword(Me.btnReview, "Review.htm")
        Me.HelpProvider.SetHelpNavigator(Me.btnReview, System.Windows.Forms.HelpNavigator.Topic)
        Me.btnReview.Location = New System.Drawing.Point(80, 80)
        Me.btnReview.Name = "btnReview"
        Me.HelpProvider.SetShowHelp(Me.btnReview, True)
        Me.btnReview.Size = New System.Drawing.Size(64, 32)
        Me.btnReview.TabIndex = 4
        Me.btnReview.Text = "&Review"
        Me.ToolTip.SetToolTip(Me.btnReview, "Click to look for entries due for review on or before a given date")
        '
        'btnChange
        '
        Me.btnChange.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnChange.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.btnChange.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnChange.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnChange.ForeColor = System.Drawing.Color.Black
        Me.HelpProvider.SetHelpKeyword(Me.btnChange, "Changes.htm")
        Me.HelpProvider.SetHelpNavigator(Me.btnChange, System.Windows.Forms.HelpNavigator.Topic)
        Me.btnChange.Location = New System.Drawing.Point(8, 80)
        Me.btnChange.Name = "btnChange"
        Me.HelpProvider.SetShowHelp(Me.btnChange, True)
        Me.btnChange.Size = New System.Drawing.Size(64, 32)
        Me.btnChange.TabIndex = 3
        Me.btnChange.Text = "&Change"
        Me.ToolTip.SetToolTip(Me.btnChange, "Click to look for entries not changed since a given date")
        '
        'btnAZ
        '
        Me.btnAZ.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAZ.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.btnAZ.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAZ.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAZ.ForeColor = System.Drawing.Color.Black
        Me.HelpProvider.SetHelpKeyword(Me.btnAZ, "Alpha.htm")
        Me.HelpProvider.SetHelpNavigator(Me.btnAZ, System.Windows.Forms.HelpNavigator.Topic)
        Me.btnAZ.Location = New System.Drawing.Point(80, 40)
        Me.btnAZ.Name = "btnAZ"
        Me.HelpProvider.SetShowHelp(Me.btnAZ, True)
        Me.btnAZ.Size = New System.Drawing.Size(64, 32)
        Me.btnAZ.TabIndex = 2
        Me.btnAZ.Text = "&A-Z"
        Me.ToolTip.SetToolTip(Me.btnAZ, "Click to look up index entries starting with text")
        '
        'btnSearch
        '
        Me.btnSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSearch.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.btnSearch.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSearch.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSearch.ForeColor = System.Drawing.Color.Black
        Me.HelpProvider.SetHelpKeyword(Me.btnSearch, "Search.htm")
        Me.HelpProvider.SetHelpNavigator(Me.btnSearch, System.Windows.Forms.HelpNavigator.Topic)
        Me.btnSearch.Location = New System.Drawing.Point(8, 40)
        Me.btnSearch.Name = "btnSearch"
        Me.HelpProvider.SetShowHelp(Me.btnSearch, True)
        Me.btnSearch.Size = New System.Drawing.Size(64, 32)
        Me.btnSearch.TabIndex = 1
        Me.btnSearch.Text = "&Search"
        Me.ToolTip.SetToolTip(Me.btnSearch, "Click to search for text anywhere in the index")
        '
        'txtSearch
        '
        Me.txtSearch.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSearch.BackColor = System.Drawing.Color.White
        Me.txtSearch.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSearch.ForeColor = System.Drawing.Color.Black
        Me.HelpProvider.SetHelpKeyword(Me.txtSearch, "FindOverview.htm")
        Me.HelpProvider.SetHelpNavigator(Me.txtSearch, System.Windows.Forms.HelpNavigator.Topic)
        Me.txtSearch.Location = New System.Drawing.Point(8, 8)
        Me.txtSearch.Name = "txtSearch"
        Me.HelpProvider.SetShowHelp(Me.txtSearch, True)
        Me.txtSearch.Size = New System.Drawing.Size(136, 26)
        Me.txtSearch.TabIndex = 0
        Me.txtSearch.Text = ""
        Me.ToolTip.SetToolTip(Me.txtSearch, "Enter the text you are looking for here")
        '
        'btnNew
        '
        Me.btnNew.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNew.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.btnNew.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnNew.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNew.ForeColor = System.Drawing.Color.Black
        Me.HelpProvider.SetHelpKeyword(Me.btnNew, "Add.htm")
        Me.HelpProvider.SetHelpNavigator(Me.btnNew, System.Windows.Forms.HelpNavigator.Topic)
        Me.btnNew.Location = New System.Drawing.Point(8, 256)
        Me.btnNew.Name = "btnNew"
        Me.HelpProvider.SetShowHelp(Me.btnNew, True)
        Me.btnNew.Size = New System.Drawing.Size(136, 32)
        Me.btnNew.TabIndex = 9
        Me.btnNew.Text = "Add a &new item"
        Me.ToolTip.SetToolTip(Me.btnNew, "Click to add a new item to the local information database")
        '
        'splitterMain
        '
        Me.splitterMain.BackColor = System.Drawing.Color.Gray
        Me.splitterMain.Location = New System.Drawing.Point(152, 0)
        Me.splitterMain.MinSize = 152
        Me.splitterMain.Name = "splitterMain"
        Me.splitterMain.Size = New System.Drawing.Size(3, 564)
        Me.splitterMain.TabIndex = 1
        Me.splitterMain.TabStop = False
        '
        'tpanelExtras
        '
        Me.tpanelExtras.AutoScroll = True
        Me.tpanelExtras.BackColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.tpanelExtras.Controls.Add(Me.tframeAltIndexes)
        Me.tpanelExtras.Controls.Add(Me.tframeWebLinks)
        Me.tpanelExtras.Controls.Add(Me.tframeDocLinks)
        Me.tpanelExtras.CornerStyle = VbPowerPack.TaskFrameCornerStyle.Swoop
        Me.tpanelExtras.Dock = System.Windows.Forms.DockStyle.Right
        Me.HelpProvider.SetHelpKeyword(Me.tpanelExtras, "Overview.htm")
        Me.HelpProvider.SetHelpNavigator(Me.tpanelExtras, System.Windows.Forms.HelpNavigator.Topic)
        Me.tpanelExtras.Location = New System.Drawing.Point(632, 0)
        Me.tpanelExtras.Name = "tpanelExtras"
        Me.HelpProvider.SetShowHelp(Me.tpanelExtras, True)
        Me.tpanelExtras.Size = New System.Drawing.Size(264, 564)
        Me.tpanelExtras.TabIndex = 4
        '
        'tframeAltIndexes
        '
        Me.tframeAltIndexes.AllowDrop = True
        Me.tframeAltIndexes.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.tframeAltIndexes.CaptionBlend = New VbPowerPack.BlendFill(VbPowerPack.BlendStyle.Horizontal, System.Drawing.Color.White, System.Drawing.Color.FromArgb(CType(CType(152, Byte), Integer), CType(CType(188, Byte), Integer), CType(CType(255, Byte), Integer)))
        Me.tframeAltIndexes.CaptionHighlightColor = System.Drawing.Color.Black
        Me.tframeAltIndexes.Controls.Add(Me.gridAltIndexes)
        Me.tframeAltIndexes.ForeColor = System.Drawing.Color.RoyalBlue
        Me.tframeAltIndexes.Location = New System.Drawing.Point(12, 33)
        Me.tframeAltIndexes.Name = "tframeAltIndexes"
        Me.tframeAltIndexes.Size = New System.Drawing.Size(240, 150)
        Me.tframeAltIndexes.TabIndex = 1
        Me.tframeAltIndexes.Text = "Alternate indexes"
        Me.tframeAltIndexes.Visible = False
        '
        'gridAltIndexes
        '
        Me.gridAltIndexes.AlternatingBackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.gridAltIndexes.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.gridAltIndexes.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.gridAltIndexes.CaptionBackColor = System.Drawing.Color.RoyalBlue
        Me.gridAltIndexes.CaptionForeColor = System.Drawing.Color.White
        Me.gridAltIndexes.CaptionVisible = False
        Me.gridAltIndexes.ColumnHeadersVisible = False
        Me.gridAltIndexes.DataMember = ""
        Me.gridAltIndexes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridAltIndexes.ForeColor = System.Drawing.Color.Black
        Me.gridAltIndexes.GridLineColor = System.Drawing.Color.Silver
        Me.gridAltIndexes.HeaderBackColor = System.Drawing.Color.White
        Me.gridAltIndexes.HeaderForeColor = System.Drawing.Color.Black
        Me.gridAltIndexes.Location = New System.Drawing.Point(0, 0)
        Me.gridAltIndexes.Name = "gridAltIndexes"
        Me.gridAltIndexes.ParentRowsBackColor = System.Drawing.Color.White
        Me.gridAltIndexes.ParentRowsForeColor = System.Drawing.Color.Black
        Me.gridAltIndexes.SelectionBackColor = System.Drawing.Color.RoyalBlue
        Me.gridAltIndexes.SelectionForeColor = System.Drawing.Color.White
        Me.gridAltIndexes.Size = New System.Drawing.Size(240, 150)
        Me.gridAltIndexes.TabIndex = 0
        '
        'tframeWebLinks
        '
        Me.tframeWebLinks.AllowDrop = True
        Me.tframeWebLinks.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.tframeWebLinks.CaptionBlend = New VbPowerPack.BlendFill(VbPowerPack.BlendStyle.Horizontal, System.Drawing.Color.White, System.Drawing.Color.FromArgb(CType(CType(152, Byte), Integer), CType(CType(188, Byte), Integer), CType(CType(255, Byte), Integer)))
        Me.tframeWebLinks.CaptionHighlightColor = System.Drawing.Color.Black
        Me.tframeWebLinks.Controls.Add(Me.gridWebLinks)
        Me.tframeWebLinks.ForeColor = System.Drawing.Color.RoyalBlue
        Me.tframeWebLinks.Location = New System.Drawing.Point(12, 216)
        Me.tframeWebLinks.Name = "tframeWebLinks"
        Me.tframeWebLinks.Size = New System.Drawing.Size(240, 150)
        Me.tframeWebLinks.TabIndex = 3
        Me.tframeWebLinks.Text = "Web links"
        Me.tframeWebLinks.Visible = False
        '
        'gridWebLinks
        '
        Me.gridWebLinks.AllowDrop = True
        Me.gridWebLinks.AlternatingBackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.gridWebLinks.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.gridWebLinks.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.gridWebLinks.CaptionBackColor = System.Drawing.Color.RoyalBlue
        Me.gridWebLinks.CaptionForeColor = System.Drawing.Color.White
        Me.gridWebLinks.CaptionVisible = False
        Me.gridWebLinks.DataMember = ""
        Me.gridWebLinks.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridWebLinks.ForeColor = System.Drawing.Color.Black
        Me.gridWebLinks.GridLineColor = System.Drawing.Color.Silver
        Me.gridWebLinks.HeaderBackColor = System.Drawing.Color.White
        Me.gridWebLinks.HeaderForeColor = System.Drawing.Color.Black
        Me.gridWebLinks.Location = New System.Drawing.Point(0, 0)
        Me.gridWebLinks.Name = "gridWebLinks"
        Me.gridWebLinks.ParentRowsBackColor = System.Drawing.Color.White
        Me.gridWebLinks.ParentRowsForeColor = System.Drawing.Color.Black
        Me.gridWebLinks.SelectionBackColor = System.Drawing.Color.RoyalBlue
        Me.gridWebLinks.SelectionForeColor = System.Drawing.Color.White
        Me.gridWebLinks.Size = New System.Drawing.Size(240, 150)
        Me.gridWebLinks.TabIndex = 0
        '
        'tframeDocLinks
        '
        Me.tframeDocLinks.AllowDrop = True
        Me.tframeDocLinks.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.tframeDocLinks.CaptionBlend = New VbPowerPack.BlendFill(VbPowerPack.BlendStyle.Horizontal, System.Drawing.Color.White, System.Drawing.Color.FromArgb(CType(CType(152, Byte), Integer), CType(CType(188, Byte), Integer), CType(CType(255, Byte), Integer)))
        Me.tframeDocLinks.CaptionHighlightColor = System.Drawing.Color.Black
        Me.tframeDocLinks.Controls.Add(Me.gridDocumentLinks)
        Me.tframeDocLinks.ForeColor = System.Drawing.Color.RoyalBlue
        Me.tframeDocLinks.Location = New System.Drawing.Point(12, 399)
        Me.tframeDocLinks.Name = "tframeDocLinks"
        Me.tframeDocLinks.Size = New System.Drawing.Size(240, 150)
        Me.tframeDocLinks.TabIndex = 5
        Me.tframeDocLinks.Text = "Document links"
        Me.tframeDocLinks.Visible = False
        '
        'gridDocumentLinks
        '
        Me.gridDocumentLinks.AllowDrop = True
        Me.gridDocumentLinks.AlternatingBackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.gridDocumentLinks.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.gridDocumentLinks.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.gridDocumentLinks.CaptionBackColor = System.Drawing.Color.RoyalBlue
        Me.gridDocumentLinks.CaptionForeColor = System.Drawing.Color.White
        Me.gridDocumentLinks.CaptionVisible = False
        Me.gridDocumentLinks.DataMember = ""
        Me.gridDocumentLinks.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridDocumentLinks.ForeColor = System.Drawing.Color.Black
        Me.gridDocumentLinks.GridLineColor = System.Drawing.Color.Silver
        Me.gridDocumentLinks.HeaderBackColor = System.Drawing.Color.White
        Me.gridDocumentLinks.HeaderForeColor = System.Drawing.Color.Black
        Me.gridDocumentLinks.Location = New System.Drawing.Point(0, 0)
        Me.gridDocumentLinks.Name = "gridDocumentLinks"
        Me.gridDocumentLinks.ParentRowsBackColor = System.Drawing.Color.White
        Me.gridDocumentLinks.ParentRowsForeColor = System.Drawing.Color.Black
        Me.gridDocumentLinks.SelectionBackColor = System.Drawing.Color.RoyalBlue
        Me.gridDocumentLinks.SelectionForeColor = System.Drawing.Color.White
        Me.gridDocumentLinks.Size = New System.Drawing.Size(240, 150)
        Me.gridDocumentLinks.TabIndex = 0
        '
        'splitterExtras
        '
        Me.splitterExtras.BackColor = System.Drawing.Color.Gray
        Me.splitterExtras.Dock = System.Windows.Forms.DockStyle.Right
        Me.splitterExtras.Location = New System.Drawing.Point(629, 0)
        Me.splitterExtras.MinSize = 264
        Me.splitterExtras.Name = "splitterExtras"
        Me.splitterExtras.Size = New System.Drawing.Size(3, 564)
        Me.splitterExtras.TabIndex = 3
        Me.splitterExtras.TabStop = False
        '
        'panelItem
        '
        Me.panelItem.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.panelItem.Controls.Add(Me.btnIndex)
        Me.panelItem.Controls.Add(Me.rbObscurePopularity)
        Me.panelItem.Controls.Add(Me.rbNormalPopularity)
        Me.panelItem.Controls.Add(Me.Label9)
        Me.panelItem.Controls.Add(Me.rbHighPopularity)
        Me.panelItem.Controls.Add(Me.btnUpdated)
        Me.panelItem.Controls.Add(Me.txtSearchTerms)
        Me.panelItem.Controls.Add(Me.Label8)
        Me.panelItem.Controls.Add(Me.txtItemText)
        Me.panelItem.Controls.Add(Me.ibPrev)
        Me.panelItem.Controls.Add(Me.ibNext)
        Me.panelItem.Controls.Add(Me.labPosition)
        Me.panelItem.Controls.Add(Me.txtItemRef)
        Me.panelItem.Controls.Add(Me.Label7)
        Me.panelItem.Controls.Add(Me.btnDelete)
        Me.panelItem.Controls.Add(Me.btnSave)
        Me.panelItem.Controls.Add(Me.btnCancel)
        Me.panelItem.Controls.Add(Me.txtWhenLastChanged)
        Me.panelItem.Controls.Add(Me.txtWhenAdded)
        Me.panelItem.Controls.Add(Me.txtReviewDate)
        Me.panelItem.Controls.Add(Me.txtItemTitle)
        Me.panelItem.Controls.Add(Me.txtItemId)
        Me.panelItem.Controls.Add(Me.Label6)
        Me.panelItem.Controls.Add(Me.Label5)
        Me.panelItem.Controls.Add(Me.Label4)
        Me.panelItem.Controls.Add(Me.Label3)
        Me.panelItem.Controls.Add(Me.Label2)
        Me.panelItem.Controls.Add(Me.Label1)
        Me.panelItem.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider.SetHelpKeyword(Me.panelItem, "Details.htm")
        Me.HelpProvider.SetHelpNavigator(Me.panelItem, System.Windows.Forms.HelpNavigator.Topic)
        Me.panelItem.Location = New System.Drawing.Point(155, 0)
        Me.panelItem.Name = "panelItem"
        Me.HelpProvider.SetShowHelp(Me.panelItem, True)
        Me.panelItem.Size = New System.Drawing.Size(474, 564)
        Me.panelItem.TabIndex = 2
        Me.panelItem.Visible = False
        '
        'btnIndex
        '
        Me.btnIndex.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnIndex.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.btnIndex.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnIndex.ForeColor = System.Drawing.Color.Black
        Me.btnIndex.Location = New System.Drawing.Point(96, 522)
        Me.btnIndex.Name = "btnIndex"
        Me.btnIndex.Size = New System.Drawing.Size(72, 32)
        Me.btnIndex.TabIndex = 24
        Me.btnIndex.Text = "Index"
        Me.ToolTip.SetToolTip(Me.btnIndex, "Suggest alternate index entries from the text")
        '
        'rbObscurePopularity
        '
        Me.rbObscurePopularity.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.rbObscurePopularity.ForeColor = System.Drawing.Color.Black
        Me.rbObscurePopularity.Location = New System.Drawing.Point(232, 428)
        Me.rbObscurePopularity.Name = "rbObscurePopularity"
        Me.rbObscurePopularity.Size = New System.Drawing.Size(80, 20)
        Me.rbObscurePopularity.TabIndex = 19
        Me.rbObscurePopularity.Text = "Obscure"
        '
        'rbNormalPopularity
        '
        Me.rbNormalPopularity.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.rbNormalPopularity.ForeColor = System.Drawing.Color.Black
        Me.rbNormalPopularity.Location = New System.Drawing.Point(160, 428)
        Me.rbNormalPopularity.Name = "rbNormalPopularity"
        Me.rbNormalPopularity.Size = New System.Drawing.Size(64, 20)
        Me.rbNormalPopularity.TabIndex = 18
        Me.rbNormalPopularity.Text = "Normal"
        '
        'Label9
        '
        Me.Label9.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label9.ForeColor = System.Drawing.Color.Black
        Me.Label9.Location = New System.Drawing.Point(16, 430)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(72, 20)
        Me.Label9.TabIndex = 16
        Me.Label9.Text = "Popularity:"
        '
        'rbHighPopularity
        '
        Me.rbHighPopularity.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.rbHighPopularity.ForeColor = System.Drawing.Color.Black
        Me.rbHighPopularity.Location = New System.Drawing.Point(96, 428)
        Me.rbHighPopularity.Name = "rbHighPopularity"
        Me.rbHighPopularity.Size = New System.Drawing.Size(56, 20)
        Me.rbHighPopularity.TabIndex = 17
        Me.rbHighPopularity.Text = "High"
        '
        'btnUpdated
        '
        Me.btnUpdated.BackColor = System.Drawing.Color.Transparent
        Me.btnUpdated.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnUpdated.DisabledImage = CType(resources.GetObject("btnUpdated.DisabledImage"), System.Drawing.Image)
        Me.btnUpdated.HoverImage = CType(resources.GetObject("btnUpdated.HoverImage"), System.Drawing.Image)
        Me.btnUpdated.Location = New System.Drawing.Point(112, 12)
        Me.btnUpdated.Name = "btnUpdated"
        Me.btnUpdated.NormalImage = CType(resources.GetObject("btnUpdated.NormalImage"), System.Drawing.Image)
        Me.btnUpdated.PressedImage = CType(resources.GetObject("btnUpdated.PressedImage"), System.Drawing.Image)
        Me.btnUpdated.Size = New System.Drawing.Size(11, 11)
        Me.btnUpdated.SizeMode = VbPowerPack.ImageButtonSizeMode.StretchImage
        Me.btnUpdated.TabIndex = 2
        Me.btnUpdated.TabStop = False
        Me.btnUpdated.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip.SetToolTip(Me.btnUpdated, "Go to the previous matching entry")
        '
        'txtSearchTerms
        '
        Me.txtSearchTerms.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSearchTerms.BackColor = System.Drawing.Color.White
        Me.txtSearchTerms.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSearchTerms.ForeColor = System.Drawing.Color.Black
        Me.txtSearchTerms.Location = New System.Drawing.Point(96, 344)
        Me.txtSearchTerms.Multiline = True
        Me.txtSearchTerms.Name = "txtSearchTerms"
        Me.txtSearchTerms.ReadOnly = True
        Me.txtSearchTerms.Size = New System.Drawing.Size(352, 48)
        Me.txtSearchTerms.TabIndex = 13
        Me.txtSearchTerms.TabStop = False
        Me.txtSearchTerms.Text = ""
        Me.ToolTip.SetToolTip(Me.txtSearchTerms, "Terms available to use with the search function")
        '
        'Label8
        '
        Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label8.ForeColor = System.Drawing.Color.Black
        Me.Label8.Location = New System.Drawing.Point(16, 352)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(64, 38)
        Me.Label8.TabIndex = 12
        Me.Label8.Text = "Search terms:"
        '
        'txtItemText
        '
        Me.txtItemText.Anchor = (((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right)
        Me.txtItemText.BackColor = System.Drawing.Color.White
        Me.txtItemText.ForeColor = System.Drawing.Color.Black
        Me.txtItemText.Location = New System.Drawing.Point(40, 104)
        Me.txtItemText.Multiline = True
        Me.txtItemText.Name = "txtItemText"
        Me.txtItemText.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtItemText.Size = New System.Drawing.Size(408, 232)
        Me.txtItemText.TabIndex = 11
        Me.txtItemText.Text = ""
        '
        'ibPrev
        '
        Me.ibPrev.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ibPrev.BackColor = System.Drawing.Color.Transparent
        Me.ibPrev.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ibPrev.DisabledImage = CType(resources.GetObject("ibPrev.DisabledImage"), System.Drawing.Image)
        Me.ibPrev.HoverImage = CType(resources.GetObject("ibPrev.HoverImage"), System.Drawing.Image)
        Me.ibPrev.Location = New System.Drawing.Point(328, 6)
        Me.ibPrev.Name = "ibPrev"
        Me.ibPrev.NormalImage = CType(resources.GetObject("ibPrev.NormalImage"), System.Drawing.Image)
        Me.ibPrev.PressedImage = CType(resources.GetObject("ibPrev.PressedImage"), System.Drawing.Image)
        Me.ibPrev.Size = New System.Drawing.Size(30, 30)
        Me.ibPrev.SizeMode = VbPowerPack.ImageButtonSizeMode.StretchImage
        Me.ibPrev.TabIndex = 3
        Me.ibPrev.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip.SetToolTip(Me.ibPrev, "Go to the previous matching entry")
        '
        'ibNext
        '
        Me.ibNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ibNext.BackColor = System.Drawing.Color.Transparent
        Me.ibNext.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ibNext.DisabledImage = CType(resources.GetObject("ibNext.DisabledImage"), System.Drawing.Image)
        Me.ibNext.HoverImage = CType(resources.GetObject("ibNext.HoverImage"), System.Drawing.Image)
        Me.ErrorProvider.SetIconAlignment(Me.ibNext, System.Windows.Forms.ErrorIconAlignment.TopLeft)
        Me.ibNext.Location = New System.Drawing.Point(416, 6)
        Me.ibNext.Name = "ibNext"
        Me.ibNext.NormalImage = CType(resources.GetObject("ibNext.NormalImage"), System.Drawing.Image)
        Me.ibNext.PressedImage = CType(resources.GetObject("ibNext.PressedImage"), System.Drawing.Image)
        Me.ibNext.ShowFocusRect = False
        Me.ibNext.Size = New System.Drawing.Size(30, 30)
        Me.ibNext.SizeMode = VbPowerPack.ImageButtonSizeMode.StretchImage
        Me.ibNext.TabIndex = 5
        Me.ibNext.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip.SetToolTip(Me.ibNext, "Go to the next matching entry")
        '
        'labPosition
        '
        Me.labPosition.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.labPosition.ForeColor = System.Drawing.Color.Black
        Me.labPosition.Location = New System.Drawing.Point(360, 9)
        Me.labPosition.Name = "labPosition"
        Me.labPosition.Size = New System.Drawing.Size(56, 24)
        Me.labPosition.TabIndex = 4
        Me.labPosition.Text = "xxx"
        Me.labPosition.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtItemRef
        '
        Me.txtItemRef.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtItemRef.BackColor = System.Drawing.Color.White
        Me.txtItemRef.ForeColor = System.Drawing.Color.Black
        Me.txtItemRef.Location = New System.Drawing.Point(40, 72)
        Me.txtItemRef.MaxLength = 30
        Me.txtItemRef.Name = "txtItemRef"
        Me.txtItemRef.Size = New System.Drawing.Size(408, 20)
        Me.txtItemRef.TabIndex = 9
        Me.txtItemRef.Text = ""
        Me.ToolTip.SetToolTip(Me.txtItemRef, "Optionally, the paper file reference for this entry")
        '
        'Label7
        '
        Me.Label7.ForeColor = System.Drawing.Color.Black
        Me.Label7.Location = New System.Drawing.Point(8, 72)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(32, 24)
        Me.Label7.TabIndex = 8
        Me.Label7.Text = "Ref:"
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDelete.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.btnDelete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDelete.ForeColor = System.Drawing.Color.Black
        Me.btnDelete.Location = New System.Drawing.Point(296, 522)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(72, 32)
        Me.btnDelete.TabIndex = 26
        Me.btnDelete.Text = "Delete"
        Me.ToolTip.SetToolTip(Me.btnDelete, "Click to delete an entry from the index")
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSave.ForeColor = System.Drawing.Color.Black
        Me.btnSave.Location = New System.Drawing.Point(376, 522)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(72, 32)
        Me.btnSave.TabIndex = 27
        Me.btnSave.Text = "Save"
        Me.ToolTip.SetToolTip(Me.btnSave, "Click to save this entry to the database")
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancel.ForeColor = System.Drawing.Color.Black
        Me.btnCancel.Location = New System.Drawing.Point(176, 522)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(112, 32)
        Me.btnCancel.TabIndex = 25
        Me.btnCancel.Text = "Cancel this change"
        Me.ToolTip.SetToolTip(Me.btnCancel, "Click to cancel a change in progress")
        '
        'txtWhenLastChanged
        '
        Me.txtWhenLastChanged.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtWhenLastChanged.BackColor = System.Drawing.Color.White
        Me.txtWhenLastChanged.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtWhenLastChanged.ForeColor = System.Drawing.Color.Black
        Me.txtWhenLastChanged.Location = New System.Drawing.Point(96, 490)
        Me.txtWhenLastChanged.Name = "txtWhenLastChanged"
        Me.txtWhenLastChanged.ReadOnly = True
        Me.txtWhenLastChanged.Size = New System.Drawing.Size(352, 20)
        Me.txtWhenLastChanged.TabIndex = 23
        Me.txtWhenLastChanged.TabStop = False
        Me.txtWhenLastChanged.Text = ""
        Me.ToolTip.SetToolTip(Me.txtWhenLastChanged, "Date when this entry was last changed")
        '
        'txtWhenAdded
        '
        Me.txtWhenAdded.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtWhenAdded.BackColor = System.Drawing.Color.White
        Me.txtWhenAdded.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtWhenAdded.ForeColor = System.Drawing.Color.Black
        Me.txtWhenAdded.Location = New System.Drawing.Point(96, 458)
        Me.txtWhenAdded.Name = "txtWhenAdded"
        Me.txtWhenAdded.ReadOnly = True
        Me.txtWhenAdded.Size = New System.Drawing.Size(352, 20)
        Me.txtWhenAdded.TabIndex = 21
        Me.txtWhenAdded.TabStop = False
        Me.txtWhenAdded.Text = ""
        Me.ToolTip.SetToolTip(Me.txtWhenAdded, "Date when this entry was added to the database")
        '
        'txtReviewDate
        '
        Me.txtReviewDate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtReviewDate.BackColor = System.Drawing.Color.White
        Me.txtReviewDate.ForeColor = System.Drawing.Color.Black
        Me.txtReviewDate.Location = New System.Drawing.Point(96, 400)
        Me.txtReviewDate.Name = "txtReviewDate"
        Me.txtReviewDate.Size = New System.Drawing.Size(304, 20)
        Me.txtReviewDate.TabIndex = 15
        Me.txtReviewDate.Text = ""
        Me.ToolTip.SetToolTip(Me.txtReviewDate, "Optionally, the date when this entry is due for review")
        '
        'txtItemTitle
        '
        Me.txtItemTitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtItemTitle.BackColor = System.Drawing.Color.White
        Me.txtItemTitle.ForeColor = System.Drawing.Color.Black
        Me.txtItemTitle.Location = New System.Drawing.Point(40, 40)
        Me.txtItemTitle.MaxLength = 150
        Me.txtItemTitle.Name = "txtItemTitle"
        Me.txtItemTitle.Size = New System.Drawing.Size(408, 20)
        Me.txtItemTitle.TabIndex = 7
        Me.txtItemTitle.Text = ""
        Me.ToolTip.SetToolTip(Me.txtItemTitle, "The entry's title - should summarise the entry")
        '
        'txtItemId
        '
        Me.txtItemId.BackColor = System.Drawing.Color.White
        Me.txtItemId.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtItemId.ForeColor = System.Drawing.Color.Black
        Me.txtItemId.Location = New System.Drawing.Point(40, 8)
        Me.txtItemId.Name = "txtItemId"
        Me.txtItemId.ReadOnly = True
        Me.txtItemId.Size = New System.Drawing.Size(56, 20)
        Me.txtItemId.TabIndex = 1
        Me.txtItemId.TabStop = False
        Me.txtItemId.Text = ""
        Me.ToolTip.SetToolTip(Me.txtItemId, "The entry's database id (0 if adding)")
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label6.ForeColor = System.Drawing.Color.Black
        Me.Label6.Location = New System.Drawing.Point(16, 400)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(72, 16)
        Me.Label6.TabIndex = 14
        Me.Label6.Text = "Review date:"
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label5.ForeColor = System.Drawing.Color.Black
        Me.Label5.Location = New System.Drawing.Point(16, 490)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(64, 16)
        Me.Label5.TabIndex = 22
        Me.Label5.Text = "Changed:"
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.ForeColor = System.Drawing.Color.Black
        Me.Label4.Location = New System.Drawing.Point(16, 458)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(64, 16)
        Me.Label4.TabIndex = 20
        Me.Label4.Text = "Added:"
        '
        'Label3
        '
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(8, 104)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(32, 24)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Text:"
        '
        'Label2
        '
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(8, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(32, 24)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Title:"
        '
        'Label1
        '
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(24, 24)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Id:"
        '
        'ErrorProvider
        '
        Me.ErrorProvider.ContainerControl = Me
        '
        'HelpProvider
        '
        Me.HelpProvider.HelpNamespace = "ValvaRio.chm"
        '
        'timerPreventSleep
        '
        Me.timerPreventSleep.Interval = 30000
        '
        'Main
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.ClientSize = New System.Drawing.Size(896, 564)
        Me.Controls.Add(Me.panelItem)
        Me.Controls.Add(Me.splitterExtras)
        Me.Controls.Add(Me.tpanelExtras)
        Me.Controls.Add(Me.splitterMain)
        Me.Controls.Add(Me.panelMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "Main"
        Me.Text = "NORVOVEX Local Information Maintenance"
        Me.panelMain.ResumeLayout(False)
        Me.grpSortOrder.ResumeLayout(False)
        Me.tpanelExtras.ResumeLayout(False)
        Me.tframeAltIndexes.ResumeLayout(False)
        CType(Me.gridAltIndexes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tframeWebLinks.ResumeLayout(False)
        CType(Me.gridWebLinks, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tframeDocLinks.ResumeLayout(False)
        CType(Me.gridDocumentLinks, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelItem.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
