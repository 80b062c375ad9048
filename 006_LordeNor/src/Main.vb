' Defines the program's main window, a form that hosts an ActiveX web browser in a panel alongside
' a toolbar, zoom and size context menus, a search panel, three soft buttons, a status bar and
' three timers. The WithEvents fields let handlers elsewhere in this partial class bind to these
' controls and to the browser's HTML window and document. Private fields hold state shared across
' those parts, and user32 imports support a mouse hook and key polling.
Imports System.Runtime.InteropServices

Partial Public Class Main
    Inherits System.Windows.Forms.Form

    Friend WithEvents txtAddress As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Declared WithEvents with the mshtml COM types, so handlers can receive events from the
    ''' page's window and document once these fields are assigned.
    ''' </summary>
    Friend WithEvents objWind As mshtml.HTMLWindow2
    Friend WithEvents objDoc As mshtml.HTMLDocument
    Friend WithEvents tbResultSort As System.Windows.Forms.ToolBarButton
    Friend WithEvents Sep10 As System.Windows.Forms.ToolBarButton
    Friend WithEvents Sep14 As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnPinned As VbPowerPack.ImageButton
    Friend WithEvents btnScale As VbPowerPack.ImageButton
    Friend WithEvents tbZoom100 As System.Windows.Forms.MenuItem
    Friend WithEvents tbZoom80 As System.Windows.Forms.MenuItem
    Friend WithEvents tbZoom70 As System.Windows.Forms.MenuItem
    Friend WithEvents tbZoom50 As System.Windows.Forms.MenuItem
    Friend WithEvents tbExp As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbZoom190 As System.Windows.Forms.MenuItem
    Friend WithEvents tbSize As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbZoom110 As System.Windows.Forms.MenuItem
    Friend WithEvents Sep12 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbZoom200 As System.Windows.Forms.MenuItem
    Friend WithEvents tbZoom180 As System.Windows.Forms.MenuItem
    Friend WithEvents tbImageList As System.Windows.Forms.ImageList
    Friend WithEvents tbZoom170 As System.Windows.Forms.MenuItem
    Friend WithEvents panelBrowser As System.Windows.Forms.Panel
    Friend WithEvents tbZoom160 As System.Windows.Forms.MenuItem
    Friend WithEvents ToolBar As System.Windows.Forms.ToolBar
    Friend WithEvents tbZoom150 As System.Windows.Forms.MenuItem
    Friend WithEvents tbZoom140 As System.Windows.Forms.MenuItem
    Friend WithEvents Sep2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbZoom130 As System.Windows.Forms.MenuItem
    Friend WithEvents tbBack As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbZoom120 As System.Windows.Forms.MenuItem
    Friend WithEvents tbZoommnu As System.Windows.Forms.ContextMenu
    Friend WithEvents tbForward As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbZoom As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbRefresh As System.Windows.Forms.ToolBarButton
    Friend WithEvents FlashButtonTimer As System.Windows.Forms.Timer
    Friend WithEvents btnSoft3 As System.Windows.Forms.Button
    Friend WithEvents HelpProvider As System.Windows.Forms.HelpProvider
    Friend WithEvents tbStop As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSoft2 As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents Sep13 As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSoft1 As System.Windows.Forms.Button
    Friend WithEvents tbGo As System.Windows.Forms.ToolBarButton
    Friend WithEvents labVersion As System.Windows.Forms.Label
    Friend WithEvents tbSize0 As System.Windows.Forms.MenuItem
    Friend WithEvents tbSize1 As System.Windows.Forms.MenuItem
    Friend WithEvents tbSize2 As System.Windows.Forms.MenuItem
    Friend WithEvents tbSize3 As System.Windows.Forms.MenuItem
    Friend WithEvents Browser As AxSHDocVw.AxWebBrowser
    Friend WithEvents tbSize4 As System.Windows.Forms.MenuItem
    Friend WithEvents panelSearch As System.Windows.Forms.Panel
    Friend WithEvents labHelp As System.Windows.Forms.Label
    Friend WithEvents tbNewWindow As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnAZ As System.Windows.Forms.Button
    Friend WithEvents tbSizemnu As System.Windows.Forms.ContextMenu
    Friend WithEvents StatusBar As System.Windows.Forms.StatusBar
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents FlashWindowTimer As System.Windows.Forms.Timer
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents Sep4 As System.Windows.Forms.ToolBarButton
    Friend WithEvents pinnedImageList As System.Windows.Forms.ImageList
    Friend WithEvents screenTimer As System.Windows.Forms.Timer
    Friend WithEvents Splitter As System.Windows.Forms.Splitter
    Friend WithEvents txtSearch As System.Windows.Forms.TextBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Private autoHide As Boolean = False
    Private panelHidden As Boolean = True
    ''' <summary>
    ''' Fixed tick totals, each declared beside a mutable counter (intTicksToHide, flashStopWindow,
    ''' flashButton) that holds the running count.
    ''' </summary>
    Private Const ticksBeforeHiding As Integer = 3
    Private intTicksToHide As Integer
    Private Const ticksToFlashStopWindow As Integer = 11
    Private flashStopWindow As Integer
    Private xmlControlData As System.Xml.XmlDocument
    Private xmlMaintenanceControlData As System.Xml.XmlDocument
    Private xmlUserControlData As System.Xml.XmlDocument
    Private userDirectory As String
    Private Database As liDB
    Private Database2 As liDB
    Private Const versionNumber As String = "5.0"
    ''' <summary>
    ''' Declared without bounds, so the array stays Nothing until it is sized. Its count starts at 0
    ''' and is tracked separately from the array length, and stopList and DocumentFrames follow the
    ''' same pattern.
    ''' </summary>
    Private OpenResultEntries() As String
    Private numberOfOpenResultEntries As Integer = 0
    Private searchPrefix As String = ""
    Private searchSuffix As String = ""
    Private stopList() As String
    Private numberOfStopListItems As Integer = 0
    ''' <summary>
    ''' A VB upper bound of 2 gives three elements, indices 0 to 2, the same number as the btnSoft1
    ''' to btnSoft3 controls.
    ''' </summary>
    Private softButtons(2) As SoftButton
    Private firstActivation As Boolean = True
    Private Const ticksToFlashbuttons As Integer = 21
    Private flashButton As Integer
    Private documentURLTextToReplace As String = ""
    Private documentURLReplacingText As String = ""
    Private currentZoomLevel As String = ""
    Private DocumentFrames() As DocumentFrame
    Private numberOfDocumentFrames As Integer = 0
    Private lastBrowserLocation As String

    ''' <summary>
    ''' Win32 hook type 7 is WH_MOUSE, which receives mouse messages for the thread it is attached
    ''' to.
    ''' </summary>
    Private Const WH_MOUSE As Integer = 7
    ''' <summary>
    ''' The delegate passed to SetWindowsHookEx must stay referenced while the hook is installed.
    ''' Keeping it in a field stops the garbage collector from freeing it while native code still
    ''' calls it.
    ''' </summary>
    Private hookproc As CallBack

    ''' <summary>
    ''' Returns the hook handle, or zero on failure. The fourth argument, named wParam here, is the
    ''' thread id that Win32 attaches the hook to.
    ''' </summary>
    <DllImport("User32.dll", EntryPoint:="SetWindowsHookEx", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.StdCall)>
    Public Shared Function SetWindowsHookEx(ByVal idHook As Integer, ByVal HookProc As CallBack, ByVal hInstance As IntPtr, ByVal wParam As Integer) As Integer
    End Function

    ''' <summary>
    ''' A hook procedure calls this to pass the message along the hook chain, and it returns the
    ''' result to the system.
    ''' </summary>
    <DllImport("User32.dll", EntryPoint:="CallNextHookEx", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.StdCall)>
    Public Shared Function CallNextHookEx(ByVal idHook As Integer, ByVal nCode As Integer, ByVal wParam As Integer, ByVal lParam As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' Takes the handle SetWindowsHookEx returned and returns True once the hook is removed.
    ''' </summary>
    <DllImport("User32.dll", EntryPoint:="UnhookWindowsHookEx", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.StdCall)>
    Public Shared Function UnhookWindowsHookEx(ByVal idHook As Integer) As Boolean
    End Function

    ''' <summary>
    ''' Reads the key's state directly rather than through the message queue. The high-order bit is
    ''' set while the key is down.
    ''' </summary>
    Private Declare Function GetAsyncKeyState Lib "user32" (ByVal vKey As Integer) As Integer

    ''' <summary>
    ''' Windows Forms and the ActiveX WebBrowser rely on COM, which needs a single-threaded
    ''' apartment on the UI thread.
    ''' </summary>
    <STAThread()>
    Public Shared Sub Main()
        ' Runs the message loop on this thread and returns only after the form closes.
        Application.Run(New Main())
    End Sub

    ''' <summary>
    ''' Shared, so the process holds one hook handle. A value of 0 means no hook is installed, which
    ''' matches the failure result of SetWindowsHookEx.
    ''' </summary>
    Private Shared hHook As Integer = 0

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is True only when the call comes through Dispose rather than the finalizer,
        ' and only then may the managed components container be disposed.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base call runs in both cases so the form always releases its own window resources.
        MyBase.Dispose(disposing)
    End Sub
End Class
