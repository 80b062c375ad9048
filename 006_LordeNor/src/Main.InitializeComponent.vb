Option Strict Off
Option Explicit On 
Imports VB = Microsoft.VisualBasic
Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports AxSHDocVw

Partial Public Class Main
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Main))
        Me.tbImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.panelBrowser = New System.Windows.Forms.Panel
        Me.txtAddress = New System.Windows.Forms.TextBox
        Me.Browser = New AxSHDocVw.AxWebBrowser
        Me.ToolBar = New System.Windows.Forms.ToolBar
        Me.Sep2 = New System.Windows.Forms.ToolBarButton
        Me.tbBack = New System.Windows.Forms.ToolBarButton
        Me.tbForward = New System.Windows.Forms.ToolBarButton
        Me.tbRefresh = New System.Windows.Forms.ToolBarButton
        Me.tbStop = New System.Windows.Forms.ToolBarButton
        Me.Sep4 = New System.Windows.Forms.ToolBarButton
        Me.tbExp = New System.Windows.Forms.ToolBarButton
        Me.tbNewWindow = New System.Windows.Forms.ToolBarButton
        Me.Sep10 = New System.Windows.Forms.ToolBarButton
        Me.tbSize = New System.Windows.Forms.ToolBarButton
        Me.tbSizemnu = New System.Windows.Forms.ContextMenu
        Me.tbSize4 = New System.Windows.Forms.MenuItem
        Me.tbSize3 = New System.Windows.Forms.MenuItem
        Me.tbSize2 = New System.Windows.Forms.MenuItem
        Me.tbSize1 = New System.Windows.Forms.MenuItem
        Me.tbSize0 = New System.Windows.Forms.MenuItem
        Me.tbZoom = New System.Windows.Forms.ToolBarButton
        Me.tbZoommnu = New System.Windows.Forms.ContextMenu
        Me.tbZoom50 = New System.Windows.Forms.MenuItem
        Me.tbZoom70 = New System.Windows.Forms.MenuItem
        Me.tbZoom80 = New System.Windows.Forms.MenuItem
        Me.tbZoom100 = New System.Windows.Forms.MenuItem
        Me.tbZoom110 = New System.Windows.Forms.MenuItem
        Me.tbZoom120 = New System.Windows.Forms.MenuItem
        Me.tbZoom130 = New System.Windows.Forms.MenuItem
        Me.tbZoom140 = New System.Windows.Forms.MenuItem
        Me.tbZoom150 = New System.Windows.Forms.MenuItem
        Me.tbZoom160 = New System.Windows.Forms.MenuItem
        Me.tbZoom170 = New System.Windows.Forms.MenuItem
        Me.tbZoom180 = New System.Windows.Forms.MenuItem
        Me.tbZoom190 = New System.Windows.Forms.MenuItem
        Me.tbZoom200 = New System.Windows.Forms.MenuItem
        Me.Sep12 = New System.Windows.Forms.ToolBarButton
        Me.Sep13 = New System.Windows.Forms.ToolBarButton
        Me.tbGo = New System.Windows.Forms.ToolBarButton
        Me.labHelp = New System.Windows.Forms.Label
        Me.btnAZ = New System.Windows.Forms.Button
        Me.btnSearch = New System.Windows.Forms.Button
        Me.txtSearch = New System.Windows.Forms.TextBox
        Me.panelSearch = New System.Windows.Forms.Panel
        Me.btnPinned = New VbPowerPack.ImageButton
        Me.btnScale = New VbPowerPack.ImageButton
        Me.btnSoft3 = New System.Windows.Forms.Button
        Me.btnSoft2 = New System.Windows.Forms.Button
        Me.btnSoft1 = New System.Windows.Forms.Button
        Me.btnHelp = New System.Windows.Forms.Button
        Me.labVersion = New System.Windows.Forms.Label
        Me.Splitter = New System.Windows.Forms.Splitter
        Me.StatusBar = New System.Windows.Forms.StatusBar
        Me.screenTimer = New System.Windows.Forms.Timer(Me.components)
        Me.pinnedImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.FlashWindowTimer = New System.Windows.Forms.Timer(Me.components)
        Me.HelpProvider = New System.Windows.Forms.HelpProvider
        Me.FlashButtonTimer = New System.Windows.Forms.Timer(Me.components)
        Me.Sep14 = New System.Windows.Forms.ToolBarButton
        Me.tbResultSort = New System.Windows.Forms.ToolBarButton
        Me.panelBrowser.SuspendLayout()
        CType(Me.Browser, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelSearch.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbImageList
        '
        Me.tbImageList.ImageSize = New System.Drawing.Size(20, 20)
        Me.tbImageList.ImageStream = CType(resources.GetObject("tbImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.tbImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'panelBrowser
        '
        Me.panelBrowser.Controls.Add(Me.txtAddress)
        Me.panelBrowser.Controls.Add(Me.Browser)
        Me.panelBrowser.Controls.Add(Me.ToolBar)
        Me.panelBrowser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider.SetHelpKeyword(Me.panelBrowser, "Toolbar.htm")
        Me.HelpProvider.SetHelpNavigator(Me.panelBrowser, System.Windows.Forms.HelpNavigator.Topic)
        Me.panelBrowser.Location = New System.Drawing.Point(155, 0)
        Me.panelBrowser.Name = "panelBrowser"
        Me.HelpProvider.SetShowHelp(Me.panelBrowser, True)
        Me.panelBrowser.Size = New System.Drawing.Size(789, 540)
        Me.panelBrowser.TabIndex = 8
        '
        'txtAddress
        '
        Me.txtAddress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtAddress.Location = New System.Drawing.Point(320, 6)
        Me.txtAddress.Name = "txtAddress"
        Me.txtAddress.Size = New System.Drawing.Size(456, 20)
        Me.txtAddress.TabIndex = 1
        Me.txtAddress.Text = ""
        '
        'Browser
        '
        Me.Browser.ContainingControl = Me
        Me.Browser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Browser.Enabled = True
        Me.HelpProvider.SetHelpKeyword(Me.Browser, "")
        Me.Browser.Location = New System.Drawing.Point(0, 30)
        Me.Browser.OcxState = CType(resources.GetObject("Browser.OcxState"), System.Windows.Forms.AxHost.State)
        Me.HelpProvider.SetShowHelp(Me.Browser, True)
        Me.Browser.Size = New System.Drawing.Size(789, 510)
        Me.Browser.TabIndex = 2
        '
        'ToolBar
        '
        Me.ToolBar.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.Sep2, Me.tbBack, Me.tbForward, Me.tbRefresh, Me.tbStop, Me.Sep4, Me.tbExp, Me.tbNewWindow, Me.Sep10, Me.tbSize, Me.tbZoom, Me.Sep14, Me.tbResultSort, Me.Sep12, Me.Sep13, Me.tbGo})
        Me.ToolBar.ButtonSize = New System.Drawing.Size(23, 22)
        Me.ToolBar.Divider = False
        Me.ToolBar.DropDownArrows = True
        Me.HelpProvider.SetHelpKeyword(Me.ToolBar, "Toolbar.htm")
        Me.HelpProvider.SetHelpNavigator(Me.ToolBar, System.Windows.Forms.HelpNavigator.Topic)
        Me.ToolBar.ImageList = Me.tbImageList
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.HelpProvider.SetShowHelp(Me.ToolBar, True)
        Me.ToolBar.ShowToolTips = True
        Me.ToolBar.Size = New System.Drawing.Size(789, 30)
        Me.ToolBar.TabIndex = 0
        '
        'Sep2
        '
        Me.Sep2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbBack
        '
        Me.tbBack.ImageIndex = 0
        Me.tbBack.Text = "Back"
        Me.tbBack.ToolTipText = "Back"
        '
        'tbForward
        '
        Me.tbForward.ImageIndex = 1
        Me.tbForward.Text = "Forward"
        Me.tbForward.ToolTipText = "Forward"
        '
        'tbRefresh
        '
        Me.tbRefresh.ImageIndex = 2
        Me.tbRefresh.Text = "Refresh"
        Me.tbRefresh.ToolTipText = "Refresh"
        '
        'tbStop
        '
        Me.tbStop.ImageIndex = 3
        Me.tbStop.Text = "Stop"
        Me.tbStop.ToolTipText = "Stop"
        '
        'Sep4
        '
        Me.Sep4.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbExp
        '
        Me.tbExp.ImageIndex = 6
        Me.tbExp.Text = "Browser"
        Me.tbExp.ToolTipText = "Open in browser"
        '
        'tbNewWindow
        '
        Me.tbNewWindow.ImageIndex = 7
        Me.tbNewWindow.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.tbNewWindow.Text = "NewWindow"
        Me.tbNewWindow.ToolTipText = "New window allowed"
        '
        'Sep10
        '
        Me.Sep10.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbSize
        '
        Me.tbSize.DropDownMenu = Me.tbSizemnu
        Me.tbSize.ImageIndex = 4
        Me.tbSize.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.tbSize.Text = "Size"
        Me.tbSize.ToolTipText = "Text size"
        Me.tbSize.Visible = False
        '
        'tbSizemnu
        '
        Me.tbSizemnu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.tbSize4, Me.tbSize3, Me.tbSize2, Me.tbSize1, Me.tbSize0})
        '
        'tbSize4
        '
        Me.tbSize4.Index = 0
        Me.tbSize4.Text = "Largest"
        '
        'tbSize3
        '
        Me.tbSize3.Index = 1
        Me.tbSize3.Text = "Larger"
        '
        'tbSize2
        '
        Me.tbSize2.Index = 2
        Me.tbSize2.Text = "Medium"
        '
        'tbSize1
        '
        Me.tbSize1.Index = 3
        Me.tbSize1.Text = "Smaller"
        '
        'tbSize0
        '
        Me.tbSize0.Index = 4
        Me.tbSize0.Text = "Smallest"
        '
        'tbZoom
        '
        Me.tbZoom.DropDownMenu = Me.tbZoommnu
        Me.tbZoom.ImageIndex = 9
        Me.tbZoom.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.tbZoom.Text = "Zoom"
        Me.tbZoom.ToolTipText = "Zoom displayed pages"
        '
        'tbZoommnu
        '
        Me.tbZoommnu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.tbZoom50, Me.tbZoom70, Me.tbZoom80, Me.tbZoom100, Me.tbZoom110, Me.tbZoom120, Me.tbZoom130, Me.tbZoom140, Me.tbZoom150, Me.tbZoom160, Me.tbZoom170, Me.tbZoom180, Me.tbZoom190, Me.tbZoom200})
        '
        'tbZoom50
        '
        Me.tbZoom50.Index = 0
        Me.tbZoom50.Text = "50%"
        '
        'tbZoom70
        '
        Me.tbZoom70.Index = 1
        Me.tbZoom70.Text = "70%"
        '
        'tbZoom80
        '
        Me.tbZoom80.Index = 2
        Me.tbZoom80.Text = "80%"
        '
        'tbZoom100
        '
        Me.tbZoom100.Index = 3
        Me.tbZoom100.Text = "Normal"
        '
        'tbZoom110
        '
        Me.tbZoom110.Index = 4
        Me.tbZoom110.Text = "110%"
        '
        'tbZoom120
        '
        Me.tbZoom120.Index = 5
        Me.tbZoom120.Text = "120%"
        '
        'tbZoom130
        '
        Me.tbZoom130.Index = 6
        Me.tbZoom130.Text = "130%"
        '
        'tbZoom140
        '
        Me.tbZoom140.Index = 7
        Me.tbZoom140.Text = "140%"
        '
        'tbZoom150
        '
        Me.tbZoom150.Index = 8
        Me.tbZoom150.Text = "150%"
        '
        'tbZoom160
        '
        Me.tbZoom160.Index = 9
        Me.tbZoom160.Text = "160%"
        '
        'tbZoom170
        '
        Me.tbZoom170.Index = 10
        Me.tbZoom170.Text = "170%"
        '
        'tbZoom180
        '
        Me.tbZoom180.Index = 11
        Me.tbZoom180.Text = "180%"
        '
        'tbZoom190
        '
        Me.tbZoom190.Index = 12
        Me.tbZoom190.Text = "190%"
        '
        'tbZoom200
        '
        Me.tbZoom200.Index = 13
        Me.tbZoom200.Text = "200%"
        '
        'Sep12
        '
        Me.Sep12.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'Sep13
        '
        Me.Sep13.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbGo
        '
        Me.tbGo.ImageIndex = 5
        Me.tbGo.Text = "Go"
        Me.tbGo.ToolTipText = "Go"
        '
        'labHelp
        '
        Me.labHelp.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.labHelp.BackColor = System.Drawing.Color.FromArgb(CType(122, Byte), CType(150, Byte), CType(223, Byte))
        Me.labHelp.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labHelp.ForeColor = System.Drawing.Color.White
        Me.labHelp.Location = New System.Drawing.Point(8, 208)
        Me.labHelp.Name = "labHelp"
        Me.labHelp.Size = New System.Drawing.Size(136, 320)
        Me.labHelp.TabIndex = 6
        '
        'btnAZ
        '
        Me.btnAZ.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAZ.BackColor = System.Drawing.Color.FromArgb(CType(216, Byte), CType(228, Byte), CType(248, Byte))
        Me.btnAZ.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAZ.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAZ.ForeColor = System.Drawing.Color.Black
        Me.HelpProvider.SetHelpKeyword(Me.btnAZ, "Alpha.htm")
        Me.HelpProvider.SetHelpNavigator(Me.btnAZ, System.Windows.Forms.HelpNavigator.Topic)
        Me.btnAZ.Location = New System.Drawing.Point(88, 40)
        Me.btnAZ.Name = "btnAZ"
        Me.HelpProvider.SetShowHelp(Me.btnAZ, True)
        Me.btnAZ.Size = New System.Drawing.Size(56, 32)
        Me.btnAZ.TabIndex = 2
        Me.btnAZ.Text = "&A-Z"
        Me.ToolTip.SetToolTip(Me.btnAZ, "Click to look up index entries starting with text")
        '
        'btnSearch
        '
        Me.btnSearch.BackColor = System.Drawing.Color.FromArgb(CType(216, Byte), CType(228, Byte), CType(248, Byte))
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
        Me.HelpProvider.SetHelpKeyword(Me.txtSearch, "Overview.htm")
        Me.HelpProvider.SetHelpNavigator(Me.txtSearch, System.Windows.Forms.HelpNavigator.Topic)
        Me.txtSearch.Location = New System.Drawing.Point(8, 8)
        Me.txtSearch.Name = "txtSearch"
        Me.HelpProvider.SetShowHelp(Me.txtSearch, True)
        Me.txtSearch.Size = New System.Drawing.Size(136, 26)
        Me.txtSearch.TabIndex = 0
        Me.txtSearch.Text = ""
        Me.ToolTip.SetToolTip(Me.txtSearch, "Enter the text you are looking for here")
        '
        'panelSearch
        '
        Me.panelSearch.BackColor = System.Drawing.Color.FromArgb(CType(122, Byte), CType(150, Byte), CType(223, Byte))
        Me.panelSearch.Controls.Add(Me.btnPinned)
        Me.panelSearch.Controls.Add(Me.btnScale)
        Me.panelSearch.Controls.Add(Me.btnSoft3)
        Me.panelSearch.Controls.Add(Me.btnSoft2)
        Me.panelSearch.Controls.Add(Me.btnSoft1)
        Me.panelSearch.Controls.Add(Me.btnHelp)
        Me.panelSearch.Controls.Add(Me.labHelp)
        Me.panelSearch.Controls.Add(Me.btnAZ)
        Me.panelSearch.Controls.Add(Me.btnSearch)
        Me.panelSearch.Controls.Add(Me.txtSearch)
        Me.panelSearch.Controls.Add(Me.labVersion)
        Me.panelSearch.Dock = System.Windows.Forms.DockStyle.Left
        Me.panelSearch.Location = New System.Drawing.Point(0, 0)
        Me.panelSearch.Name = "panelSearch"
        Me.panelSearch.Size = New System.Drawing.Size(152, 562)
        Me.panelSearch.TabIndex = 0
        '
        'btnPinned
        '
        Me.btnPinned.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPinned.BackColor = System.Drawing.Color.Transparent
        Me.btnPinned.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.HelpProvider.SetHelpKeyword(Me.btnPinned, "AutoHide.htm")
        Me.HelpProvider.SetHelpNavigator(Me.btnPinned, System.Windows.Forms.HelpNavigator.Topic)
        Me.btnPinned.Location = New System.Drawing.Point(128, 536)
        Me.btnPinned.Name = "btnPinned"
        Me.btnPinned.NormalImage = CType(resources.GetObject("btnPinned.NormalImage"), System.Drawing.Image)
        Me.HelpProvider.SetShowHelp(Me.btnPinned, True)
        Me.btnPinned.Size = New System.Drawing.Size(19, 19)
        Me.btnPinned.SizeMode = VbPowerPack.ImageButtonSizeMode.ClipImage
        Me.btnPinned.TabIndex = 10
        Me.btnPinned.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip.SetToolTip(Me.btnPinned, "Hide the search pane when not in use")
        '
        'btnScale
        '
        Me.btnScale.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnScale.BackColor = System.Drawing.Color.Transparent
        Me.btnScale.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnScale.DisabledImage = CType(resources.GetObject("btnScale.DisabledImage"), System.Drawing.Image)
        Me.HelpProvider.SetHelpKeyword(Me.btnScale, "ScaleSearchPane.htm")
        Me.HelpProvider.SetHelpNavigator(Me.btnScale, System.Windows.Forms.HelpNavigator.Topic)
        Me.btnScale.HoverImage = CType(resources.GetObject("btnScale.HoverImage"), System.Drawing.Image)
        Me.btnScale.Location = New System.Drawing.Point(104, 536)
        Me.btnScale.Name = "btnScale"
        Me.btnScale.NormalImage = CType(resources.GetObject("btnScale.NormalImage"), System.Drawing.Image)
        Me.btnScale.PressedImage = CType(resources.GetObject("btnScale.PressedImage"), System.Drawing.Image)
        Me.HelpProvider.SetShowHelp(Me.btnScale, True)
        Me.btnScale.Size = New System.Drawing.Size(19, 19)
        Me.btnScale.SizeMode = VbPowerPack.ImageButtonSizeMode.ClipImage
        Me.btnScale.TabIndex = 9
        Me.btnScale.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip.SetToolTip(Me.btnScale, "Resize buttons and text")
        '
        'btnSoft3
        '
        Me.btnSoft3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSoft3.BackColor = System.Drawing.Color.FromArgb(CType(216, Byte), CType(228, Byte), CType(248, Byte))
        Me.btnSoft3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSoft3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSoft3.ForeColor = System.Drawing.Color.Black
        Me.HelpProvider.SetHelpKeyword(Me.btnSoft3, "")
        Me.HelpProvider.SetHelpNavigator(Me.btnSoft3, System.Windows.Forms.HelpNavigator.Topic)
        Me.btnSoft3.Location = New System.Drawing.Point(8, 160)
        Me.btnSoft3.Name = "btnSoft3"
        Me.HelpProvider.SetShowHelp(Me.btnSoft3, True)
        Me.btnSoft3.Size = New System.Drawing.Size(136, 38)
        Me.btnSoft3.TabIndex = 5
        Me.btnSoft3.Text = "Soft Button 3 two line caption"
        '
        'btnSoft2
        '
        Me.btnSoft2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSoft2.BackColor = System.Drawing.Color.FromArgb(CType(216, Byte), CType(228, Byte), CType(248, Byte))
        Me.btnSoft2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSoft2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSoft2.ForeColor = System.Drawing.Color.Black
        Me.HelpProvider.SetHelpKeyword(Me.btnSoft2, "")
        Me.HelpProvider.SetHelpNavigator(Me.btnSoft2, System.Windows.Forms.HelpNavigator.Topic)
        Me.btnSoft2.Location = New System.Drawing.Point(8, 120)
        Me.btnSoft2.Name = "btnSoft2"
        Me.HelpProvider.SetShowHelp(Me.btnSoft2, True)
        Me.btnSoft2.Size = New System.Drawing.Size(136, 38)
        Me.btnSoft2.TabIndex = 4
        Me.btnSoft2.Text = "Soft Button 2"
        '
        'btnSoft1
        '
        Me.btnSoft1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSoft1.BackColor = System.Drawing.Color.FromArgb(CType(216, Byte), CType(228, Byte), CType(248, Byte))
        Me.btnSoft1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSoft1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSoft1.ForeColor = System.Drawing.Color.Black
        Me.HelpProvider.SetHelpKeyword(Me.btnSoft1, "")
        Me.HelpProvider.SetHelpNavigator(Me.btnSoft1, System.Windows.Forms.HelpNavigator.Topic)
        Me.btnSoft1.Location = New System.Drawing.Point(8, 80)
        Me.btnSoft1.Name = "btnSoft1"
        Me.HelpProvider.SetShowHelp(Me.btnSoft1, True)
        Me.btnSoft1.Size = New System.Drawing.Size(136, 38)
        Me.btnSoft1.TabIndex = 3
        Me.btnSoft1.Text = "Soft Button 1"
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.BackColor = System.Drawing.Color.FromArgb(CType(216, Byte), CType(228, Byte), CType(248, Byte))
        Me.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHelp.ForeColor = System.Drawing.Color.Black
        Me.btnHelp.Location = New System.Drawing.Point(40, 536)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(56, 24)
        Me.btnHelp.TabIndex = 8
        Me.btnHelp.Text = "&Help"
        Me.ToolTip.SetToolTip(Me.btnHelp, "Click for help on using the local information database")
        '
        'labVersion
        '
        Me.labVersion.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.labVersion.ForeColor = System.Drawing.Color.White
        Me.labVersion.Location = New System.Drawing.Point(8, 540)
        Me.labVersion.Name = "labVersion"
        Me.labVersion.Size = New System.Drawing.Size(32, 16)
        Me.labVersion.TabIndex = 7
        '
        'Splitter
        '
        Me.Splitter.BackColor = System.Drawing.SystemColors.ControlDark
        Me.Splitter.Location = New System.Drawing.Point(152, 0)
        Me.Splitter.MinSize = 152
        Me.Splitter.Name = "Splitter"
        Me.Splitter.Size = New System.Drawing.Size(3, 562)
        Me.Splitter.TabIndex = 9
        Me.Splitter.TabStop = False
        '
        'StatusBar
        '
        Me.StatusBar.Location = New System.Drawing.Point(155, 540)
        Me.StatusBar.Name = "StatusBar"
        Me.StatusBar.Size = New System.Drawing.Size(789, 22)
        Me.StatusBar.TabIndex = 1
        '
        'screenTimer
        '
        Me.screenTimer.Interval = 500
        '
        'pinnedImageList
        '
        Me.pinnedImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.pinnedImageList.ImageSize = New System.Drawing.Size(19, 19)
        Me.pinnedImageList.ImageStream = CType(resources.GetObject("pinnedImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.pinnedImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'FlashWindowTimer
        '
        Me.FlashWindowTimer.Interval = 300
        '
        'HelpProvider
        '
        Me.HelpProvider.HelpNamespace = "LordeNor.chm"
        '
        'FlashButtonTimer
        '
        Me.FlashButtonTimer.Interval = 500
        '
        'Sep14
        '
        Me.Sep14.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbResultSort
        '
        Me.tbResultSort.ImageIndex = 10
        Me.tbResultSort.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.tbResultSort.Text = "ResultSort"
        Me.tbResultSort.ToolTipText = "Results shown most recent first"
        '
        'Main
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(944, 562)
        Me.Controls.Add(Me.panelBrowser)
        Me.Controls.Add(Me.StatusBar)
        Me.Controls.Add(Me.Splitter)
        Me.Controls.Add(Me.panelSearch)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(600, 420)
        Me.Name = "Main"
        Me.Text = "Northfield Advice Local Information"
        Me.panelBrowser.ResumeLayout(False)
        CType(Me.Browser, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelSearch.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
