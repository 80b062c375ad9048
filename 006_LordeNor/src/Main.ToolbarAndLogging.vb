' Drives the form's toolbar and menus, the embedded browser's navigation, pop-up blocking, text
' size and optical zoom, the mouse side buttons, and error and activity logging. Toolbar clicks
' and menu picks act on the browser through navigation calls and ExecWB commands. Zoom and the
' Zoom drop-down share currentZoomLevel, so the menu ticks the level last applied rather than
' asking the browser. Pop-up blocking is kept as the presence of a StopNewWindow element in
' xmlControlData; the toolbar toggle writes it, and the NewWindow2 handler reads it and starts
' FlashWindowTimer. Unhandled exceptions go to ErrorHandler, which appends a report, tells the
' user and exits, while LogAction appends one CSV row per call to a monthly file.
Imports System.IO
Imports System.Xml
Imports System.Reflection
Imports System.Security.Permissions
Imports mshtml
Imports SHDocVw

Partial Public Class Main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Replaces at most one case-insensitive match, testing the start, then the end, then anywhere,
    ''' so an end match is chosen over an earlier middle one: "cabab" with "ab"→"X" gives "cabX",
    ''' not "cXab", while "abcab" gives "Xcab". An empty Text2BeReplaced matches at the start and
    ''' just prepends Text2Replace.
    ''' </summary>
    Private Function ReplaceAnyCase( _
                    ByVal Text2Search As String, _
                    ByVal Text2BeReplaced As String, _
                    ByVal Text2Replace As String) As String

        If Text2Search.ToLower.StartsWith(Text2BeReplaced.ToLower) Then
            ' The cut uses the length of the original search text, which assumes lower-casing does
            ' not change the string's length.
            Return Text2Replace & Text2Search.Substring(Text2BeReplaced.Length)
        ElseIf Text2Search.ToLower.EndsWith(Text2BeReplaced.ToLower) Then
            Return Text2Search.Substring(0, Text2Search.Length - Text2BeReplaced.Length) & Text2Replace
        Else
            ' Only reached when the match is neither a prefix nor a suffix; IndexOf returns the
            ' first such match or -1.
            Dim iStart As Integer = Text2Search.ToLower.IndexOf(Text2BeReplaced.ToLower)
            If iStart >= 0 Then
                Return Text2Search.Substring(0, iStart) _
                & Text2Replace _
                & Text2Search.Substring(iStart + Text2BeReplaced.Length)
            End If
            ' nothing changed if the text to be replaced was not found.
            Return Text2Search
        End If

    End Function


    ''Changes the appearance of the ToolBar when the PushPin button is selected
    ''    Makes the Search Pane appear re-appear

    Private Sub btnPinned_Click() Handles btnPinned.Click

        ' autoHide true means the pane is unpinned, so this click pins it: the pane is shown and
        ' stays shown. Image 0 of pinnedImageList marks pinned and image 1 unpinned.
        If autoHide Then
            screenTimer.Enabled = False
            panelSearch.Show()
            panelHidden = False
            autoHide = False
            btnPinned.NormalImage = Me.pinnedImageList.Images(0)
            Me.ToolTip.SetToolTip(btnPinned, "Hide the search pane when not in use")
        Else

            ' Unpinning hides the pane at once and sets panelHidden to match, so the flag and the
            ' panel's visibility agree. Both branches disable screenTimer.
            screenTimer.Enabled = False
            btnPinned.NormalImage = Me.pinnedImageList.Images(1)
            panelSearch.Hide()
            panelHidden = True
            autoHide = True
            Me.ToolTip.SetToolTip(btnPinned, "Pin the search pane so it is always visible")

        End If

    End Sub

    ''Handles the toolbar buttons clicks

    Private Sub ToolBar_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar.ButtonClick

        ' Any exception from these branches, such as a failed browser call or XML change, is
        ' swallowed, so a toolbar action that fails does nothing.
        Try

            Dim NewNode As XmlNode

            ' Actions are chosen by the button's caption text, so renaming a caption silently
            ' disconnects its action.
            Select Case e.Button.Text
                Case "Back"
                    Browser.GoBack()
                Case "Forward"
                    Browser.GoForward()
                Case "Stop"
                    Browser.Stop()
                Case "Refresh"
                    ' Refresh level 3 asks for a complete refresh rather than one that may use
                    ' cached content.
                    Browser.Refresh2(3)
                Case "Browser"
                    If Browser.LocationURL <> "" Then
                        ' Hands the current address to the shell, which opens it in the default
                        ' external program; skipped when no page is loaded.
                        System.Diagnostics.Process.Start(Browser.LocationURL)
                    End If
                Case "Go"
                    If txtAddress.Text <> "" Then
                        Browser.Navigate(txtAddress.Text)
                    End If
                Case "NewWindow"
                    ' Stops any pop-up flash in progress so its ticks cannot overwrite the image
                    ' set below.
                    FlashWindowTimer.Enabled = False
                    ' The StopNewWindow element's presence is the blocking flag. Clicking adds it,
                    ' switching to image 8 and the pushed look, or removes it, switching back to
                    ' image 7. The button is addressed by its fixed position 7 in the toolbar.
                    If xmlControlData.DocumentElement.SelectSingleNode("StopNewWindow") Is Nothing Then
                        ToolBar.Buttons(7).ImageIndex = 8
                        ToolBar.Buttons(7).Pushed = True
                        ToolBar.Buttons(7).ToolTipText = "Allow new browser windows"
                        NewNode = xmlControlData.CreateElement("StopNewWindow")
                        xmlControlData.DocumentElement.AppendChild(NewNode)
                    Else
                        ToolBar.Buttons(7).ImageIndex = 7
                        ToolBar.Buttons(7).Pushed = False
                        ToolBar.Buttons(7).ToolTipText = "Disallow new browser windows"
                        xmlControlData.DocumentElement.RemoveChild(xmlControlData.DocumentElement.SelectSingleNode("StopNewWindow"))
                    End If

                Case "ResultSort"
                    ' The image index is the only sort state kept here: 11 means alphabetical and
                    ' 10 most recent first, and each click flips between them.
                    If tbResultSort.ImageIndex = 11 Then
                        tbResultSort.ImageIndex = 10
                        tbResultSort.ToolTipText = "Results shown most recent first"
                    Else
                        tbResultSort.ImageIndex = 11
                        tbResultSort.ToolTipText = "Results shown alphabetically"
                    End If

            End Select

        Catch
            'do nothing if there is an unknown toolbar button
        End Try

    End Sub

    ''' <summary>
    ''' Alternates the button image and counts flashStopWindow down, stopping once it drops below
    ''' zero. Starting at 11 gives twelve ticks (11 down to 0), which always end on image 8, the same
    ''' image the toggle shows while blocking is on.
    ''' </summary>
    Private Sub FlashWindowTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles FlashWindowTimer.Tick

        If flashStopWindow Mod 2 = 0 Then
            ToolBar.Buttons(7).ImageIndex = 8
        Else
            ToolBar.Buttons(7).ImageIndex = 7
        End If
        flashStopWindow -= 1
        If flashStopWindow < 0 Then FlashWindowTimer.Enabled = False

    End Sub

    ''' <summary>
    ''' Flashes the soft buttons marked to flash by swapping their colours, counting flashButton down
    ''' and stopping once it drops below zero. Starting at 21 gives 22 ticks that end swapped, and
    ''' the button stays so until DoSoftButtonAction restores it on its first click.
    ''' </summary>
    Private Sub FlashButtonTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles FlashButtonTimer.Tick

        ' Index i pairs softButtons(i) with the i-th on-screen soft button, so softButtons must
        ' hold at least three entries in this order.
        Dim sButtons() As Button = {btnSoft1, btnSoft2, btnSoft3}
        For i As Integer = 0 To 2
            If softButtons(i).Flashes Then
                ' Even counts invert the colours using btnSearch's palette, and odd counts restore
                ' it, giving a blink against the search button's normal look.
                If flashButton Mod 2 = 0 Then
                    sButtons(i).ForeColor = btnSearch.BackColor
                    sButtons(i).BackColor = btnSearch.ForeColor
                Else
                    sButtons(i).ForeColor = btnSearch.ForeColor
                    sButtons(i).BackColor = btnSearch.BackColor
                End If
            End If
        Next
        flashButton -= 1
        If flashButton < 0 Then FlashButtonTimer.Enabled = False

    End Sub


    ''Handles mouse.  Used to allow mouse forward and backwards buttons

    Private Function MouseHookProc(ByVal nCode As Integer, ByVal wParam As Integer, ByVal lParam As IntPtr) As Integer

        ' 0x20C is the Windows message for pressing one of the extra mouse buttons.
        Dim WM_XBUTTONDOWN As Integer = &H20C

        ' A negative code must be passed on untouched without any processing, as the hook chain
        ' requires.
        If (nCode < 0) Then Return CallNextHookEx(hHook, nCode, wParam, lParam)

        If wParam = WM_XBUTTONDOWN Then
            ' The message alone does not say which extra button was pressed, so the key state of
            ' virtual keys 5 (first extra button, back) and 6 (second, forward) is checked; a
            ' nonzero result counts as pressed.
            If GetAsyncKeyState(&H5) Then

                ' A failed back or forward, such as one with no history in that direction, is
                ' ignored.
                Try
                    Browser.GoBack()
                Catch ex As Exception
                    ' nothing
                End Try
            ElseIf GetAsyncKeyState(&H6) Then
                Try
                    Browser.GoForward()
                Catch ex As Exception
                    ' nothing
                End Try
            End If

        End If

        ' Every message, handled or not, is still passed along, so other hooks and the target
        ' window also receive the click.
        Return CallNextHookEx(hHook, nCode, wParam, lParam)

    End Function

    ''Stops popups when a popup control file is used

    Private Sub Browser_NewWindow2(ByVal sender As Object, ByVal e As AxSHDocVw.DWebBrowserEvents2_NewWindow2Event) Handles Browser.NewWindow2

        ' Holding any modifier key lets the new window open even while blocking is on; with no
        ' modifier and no StopNewWindow element, the window opens as normal.
        If Control.ModifierKeys <> 0 Then
            e.cancel = False
        ElseIf Not xmlControlData.DocumentElement.SelectSingleNode("StopNewWindow") Is Nothing Then
            ' Cancelling stops the window from opening; the beep and toolbar flash are the only
            ' sign to the user that it was blocked.
            e.cancel = True
            Beep()
            ' Reloading the counter means a second blocked window restarts the full flash sequence
            ' instead of continuing the old one.
            flashStopWindow = ticksToFlashStopWindow
            FlashWindowTimer.Enabled = True
        End If


    End Sub

    ''Goes to the address in the 'Address' text box in the toolbar 
    ''when if 'Enter' or 'Return' is pressed

    Private Sub txtAddress_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAddress.KeyPress

        ' Enter arrives as a carriage return; the line-feed test also covers Ctrl+Enter. An empty
        ' address is ignored, but the key is still marked handled so the text box does not process
        ' it further.
        If e.KeyChar = ControlChars.Cr Or e.KeyChar = ControlChars.Lf Then
            If txtAddress.Text <> "" Then
                Browser.Navigate(txtAddress.Text)
            End If
            e.Handled = True
        Else
            e.Handled = False
        End If

    End Sub

    ''Handles javascript errors - mainly focus errors

    Private Sub objWind_OnError(ByVal description As String, ByVal URL As String, ByVal line As Integer)

        Dim objDocFrame As DocumentFrame

        ' Setting returnValue to True on the frame's current window event marks the script error
        ' as handled, so the browser shows no error dialog. Frames are matched by URL, so every
        ' stored frame with that URL is set.
        For Each objDocFrame In DocumentFrames
            If URL = objDocFrame.URL Then
                objDocFrame.Window.event.returnValue = True
            End If
        Next objDocFrame

        ' The error is reported in the status bar instead, with its description, URL and line.
        StatusBar.Text = "Handled: " & description & " in " & URL & " at line: " & CStr(line)

    End Sub

    ''Shows the browser's status text in the status bar
    ''Now used when PDF documents are displayed

    Private Sub Browser_StatusTextChange(ByVal sender As System.Object, ByVal e As AxSHDocVw.DWebBrowserEvents2_StatusTextChangeEvent) Handles Browser.StatusTextChange

        StatusBar.Text = e.text

    End Sub

    ''Toolbar change font to size 0.
    ''Note: These should work on PDF, but they are not

    Private Sub tbSize0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbSize0.Click

        ' Text size values run from 0 (smallest) to 4 (largest). The menu ticks change only after
        ' ExecWB returns, so if the command throws, the ticks stay as they were and the error is
        ' ignored. The handlers for sizes 1 to 4 follow the same pattern.
        Try
            Browser.ExecWB(OLECMDID.OLECMDID_ZOOM, OLECMDEXECOPT.OLECMDEXECOPT_DONTPROMPTUSER, 0, System.DBNull.Value)
            tbSize0.Checked = True
            tbSize1.Checked = False
            tbSize2.Checked = False
            tbSize3.Checked = False
            tbSize4.Checked = False
        Catch ex As Exception
        End Try

    End Sub


    ''Toolbar change font to size 1

    Private Sub tbSize1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbSize1.Click

        Try
            Browser.ExecWB(OLECMDID.OLECMDID_ZOOM, OLECMDEXECOPT.OLECMDEXECOPT_DONTPROMPTUSER, 1, System.DBNull.Value)
            tbSize0.Checked = False
            tbSize1.Checked = True
            tbSize2.Checked = False
            tbSize3.Checked = False
            tbSize4.Checked = False
        Catch ex As Exception
        End Try

    End Sub

    ''Toolbar change font to size 2

    Private Sub tbSize2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbSize2.Click

        Try
            Browser.ExecWB(OLECMDID.OLECMDID_ZOOM, OLECMDEXECOPT.OLECMDEXECOPT_DONTPROMPTUSER, 2, System.DBNull.Value)
            tbSize0.Checked = False
            tbSize1.Checked = False
            tbSize2.Checked = True
            tbSize3.Checked = False
            tbSize4.Checked = False
        Catch ex As Exception
        End Try

    End Sub

    ''Toolbar change font to size 3

    Private Sub tbSize3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbSize3.Click

        Try
            Browser.ExecWB(OLECMDID.OLECMDID_ZOOM, OLECMDEXECOPT.OLECMDEXECOPT_DONTPROMPTUSER, 3, System.DBNull.Value)
            tbSize0.Checked = False
            tbSize1.Checked = False
            tbSize2.Checked = False
            tbSize3.Checked = True
            tbSize4.Checked = False
        Catch ex As Exception
        End Try

    End Sub

    ''Toolbar change font to size 4

    Private Sub tbSize4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbSize4.Click

        Try
            Browser.ExecWB(OLECMDID.OLECMDID_ZOOM, OLECMDEXECOPT.OLECMDEXECOPT_DONTPROMPTUSER, 4, System.DBNull.Value)
            tbSize0.Checked = False
            tbSize1.Checked = False
            tbSize2.Checked = False
            tbSize3.Checked = False
            tbSize4.Checked = True
        Catch ex As Exception
        End Try

    End Sub

    ''Handles zooming when dragon is used.  Call the 
    ''actual zoom function

    Private Sub tbZoom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbZoom120.Click, tbZoom130.Click, tbZoom140.Click, tbZoom150.Click, tbZoom160.Click, tbZoom170.Click, tbZoom180.Click, tbZoom200.Click, tbZoom110.Click, tbZoom190.Click, tbZoom50.Click, tbZoom70.Click, tbZoom80.Click, tbZoom100.Click

        Dim ZoomString As String
        ' Menu captions are read as percentages with one trailing character, such as "150%"
        ' becoming "150"; "Normal" stands for 100. Any other caption shape reaches Zoom as text
        ' that may not parse.
        ZoomString = CType(sender, MenuItem).Text
        If ZoomString = "Normal" Then
            ZoomString = "100"
        Else
            ZoomString = ZoomString.Substring(0, ZoomString.Length - 1)
        End If
        Try
            ' Errors from the zoom command are ignored, so a failed zoom leaves the page as it
            ' was.
            Zoom(ZoomString)
        Catch ex As Exception
            ' do nothing
        End Try

    End Sub

    ''actual zoom function

    Private Sub Zoom(ByVal zoomLevel As String)

        Dim zoomSize As Integer

        ' Text that will not convert to an integer falls back to 100%.
        Try
            zoomSize = CInt(zoomLevel)
        Catch ex As Exception
            zoomSize = 100
        End Try

        ' Cases are tested in order, so a value snaps to a fixed step: below 70 gives 50, 70–79
        ' gives 70, 80–99 gives 80, 101–110 gives 110, and so on in tens up to above 190 giving
        ' 200. Exactly 100 falls to Case Else. For example, 125 fails every test down to "> 120"
        ' and becomes 130, and 105 becomes 110.
        Select Case zoomSize
            Case Is < 70
                ' Optical zoom takes a percentage. currentZoomLevel records the step actually
                ' applied, as text matching the Zoom drop-down's Select Case.
                Browser.ExecWB(OLECMDID.OLECMDID_OPTICAL_ZOOM, OLECMDEXECOPT.OLECMDEXECOPT_DONTPROMPTUSER, 50, System.DBNull.Value)
                currentZoomLevel = "50"
            Case Is < 80
                Browser.ExecWB(OLECMDID.OLECMDID_OPTICAL_ZOOM, OLECMDEXECOPT.OLECMDEXECOPT_DONTPROMPTUSER, 70, System.DBNull.Value)
                currentZoomLevel = "70"
            Case Is < 100
                Browser.ExecWB(OLECMDID.OLECMDID_OPTICAL_ZOOM, OLECMDEXECOPT.OLECMDEXECOPT_DONTPROMPTUSER, 80, System.DBNull.Value)
                currentZoomLevel = "80"
            Case Is > 190
                Browser.ExecWB(OLECMDID.OLECMDID_OPTICAL_ZOOM, OLECMDEXECOPT.OLECMDEXECOPT_DONTPROMPTUSER, 200, System.DBNull.Value)
                currentZoomLevel = "200"
            Case Is > 180
                Browser.ExecWB(OLECMDID.OLECMDID_OPTICAL_ZOOM, OLECMDEXECOPT.OLECMDEXECOPT_DONTPROMPTUSER, 190, System.DBNull.Value)
                currentZoomLevel = "190"
            Case Is > 170
                Browser.ExecWB(OLECMDID.OLECMDID_OPTICAL_ZOOM, OLECMDEXECOPT.OLECMDEXECOPT_DONTPROMPTUSER, 180, System.DBNull.Value)
                currentZoomLevel = "180"
            Case Is > 160
                Browser.ExecWB(OLECMDID.OLECMDID_OPTICAL_ZOOM, OLECMDEXECOPT.OLECMDEXECOPT_DONTPROMPTUSER, 170, System.DBNull.Value)
                currentZoomLevel = "170"
            Case Is > 150
                Browser.ExecWB(OLECMDID.OLECMDID_OPTICAL_ZOOM, OLECMDEXECOPT.OLECMDEXECOPT_DONTPROMPTUSER, 160, System.DBNull.Value)
                currentZoomLevel = "160"
            Case Is > 140
                Browser.ExecWB(OLECMDID.OLECMDID_OPTICAL_ZOOM, OLECMDEXECOPT.OLECMDEXECOPT_DONTPROMPTUSER, 150, System.DBNull.Value)
                currentZoomLevel = "150"
            Case Is > 130
                Browser.ExecWB(OLECMDID.OLECMDID_OPTICAL_ZOOM, OLECMDEXECOPT.OLECMDEXECOPT_DONTPROMPTUSER, 140, System.DBNull.Value)
                currentZoomLevel = "140"
            Case Is > 120
                Browser.ExecWB(OLECMDID.OLECMDID_OPTICAL_ZOOM, OLECMDEXECOPT.OLECMDEXECOPT_DONTPROMPTUSER, 130, System.DBNull.Value)
                currentZoomLevel = "130"
            Case Is > 110
                Browser.ExecWB(OLECMDID.OLECMDID_OPTICAL_ZOOM, OLECMDEXECOPT.OLECMDEXECOPT_DONTPROMPTUSER, 120, System.DBNull.Value)
                currentZoomLevel = "120"
            Case Is > 100
                Browser.ExecWB(OLECMDID.OLECMDID_OPTICAL_ZOOM, OLECMDEXECOPT.OLECMDEXECOPT_DONTPROMPTUSER, 110, System.DBNull.Value)
                currentZoomLevel = "110"
            Case Else
                Browser.ExecWB(OLECMDID.OLECMDID_OPTICAL_ZOOM, OLECMDEXECOPT.OLECMDEXECOPT_DONTPROMPTUSER, 100, System.DBNull.Value)
                currentZoomLevel = "100"
        End Select

    End Sub

    ''Set up toolbar menu options for use with dragon

    Private Sub ToolBar_ButtonDropDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar.ButtonDropDown

        ' The Size and Zoom drop-downs refresh their ticks each time they open, so they reflect
        ' the current state rather than the last click alone.
        Dim intFontSize As Integer

        Select Case e.Button.Text

            Case "Size"
                Try
                    intFontSize = 0
                    ' Asks the browser for the current text size and returns it through
                    ' intFontSize. Starting at 0 means size 0 gets ticked if no value comes back.
                    ' All ticks are cleared first, so at most one ends up ticked.
                    Browser.ExecWB(OLECMDID.OLECMDID_ZOOM, OLECMDEXECOPT.OLECMDEXECOPT_DONTPROMPTUSER, System.DBNull.Value, intFontSize)
                    tbSize0.Checked = False
                    tbSize1.Checked = False
                    tbSize2.Checked = False
                    tbSize3.Checked = False
                    tbSize4.Checked = False

                    Select Case intFontSize
                        Case 0
                            tbSize0.Checked = True
                        Case 1
                            tbSize1.Checked = True
                        Case 2
                            tbSize2.Checked = True
                        Case 3
                            tbSize3.Checked = True
                        Case 4
                            tbSize4.Checked = True
                    End Select

                Catch
                    'may not be available
                End Try
            Case "Zoom"

                ' Zoom ticks come from currentZoomLevel, not from the browser, so they show the
                ' step last set by Zoom. A value matching none of the cases leaves every item
                ' unticked.
                tbZoom50.Checked = False
                tbZoom70.Checked = False
                tbZoom80.Checked = False
                tbZoom100.Checked = False
                tbZoom110.Checked = False
                tbZoom120.Checked = False
                tbZoom130.Checked = False
                tbZoom140.Checked = False
                tbZoom150.Checked = False
                tbZoom160.Checked = False
                tbZoom170.Checked = False
                tbZoom180.Checked = False
                tbZoom190.Checked = False
                tbZoom200.Checked = False

                Select Case currentZoomLevel
                    Case "50"
                        tbZoom50.Checked = True
                    Case "70"
                        tbZoom70.Checked = True
                    Case "80"
                        tbZoom80.Checked = True
                    Case "100"
                        tbZoom100.Checked = True
                    Case "110"
                        tbZoom110.Checked = True
                    Case "120"
                        tbZoom120.Checked = True
                    Case "130"
                        tbZoom130.Checked = True
                    Case "140"
                        tbZoom140.Checked = True
                    Case "150"
                        tbZoom150.Checked = True
                    Case "160"
                        tbZoom160.Checked = True
                    Case "170"
                        tbZoom170.Checked = True
                    Case "180"
                        tbZoom180.Checked = True
                    Case "190"
                        tbZoom190.Checked = True
                    Case "200"
                        tbZoom200.Checked = True
                End Select

        End Select

    End Sub

    ''Handles errors during runtime.

    Private Sub HandleThreadException(ByVal Sender As Object, ByVal e As System.Threading.ThreadExceptionEventArgs)
        ' Both unhandled-exception routes, UI-thread and app-domain, end in the same ErrorHandler,
        ' so every such crash is logged and then closes the application.
        ErrorHandler(e.Exception)
    End Sub

    Private Sub HandleUnhandledException(ByVal Sender As Object, ByVal SuppliedException As UnhandledExceptionEventArgs)
        ' The exception object is cast to Exception before it is passed on.
        ErrorHandler(CType(SuppliedException.ExceptionObject, Exception))
    End Sub

    Private Sub ErrorHandler(ByVal e As Exception)

        Dim ErrorText As String
        Dim ErrorLogFile As FileStream
        Dim ErrorLogWriter As StreamWriter

        ' The message is taken before the Try so the fallback box can still quote it if writing
        ' the log fails.
        ErrorText = e.Message

        Try

            Dim logPath As String = ""

            ' The report is written beside the executable when userDirectory is the startup
            ' folder, otherwise in the user's Documents folder.
            If userDirectory = Application.StartupPath Then
                logPath = Application.StartupPath & "\SOLNETIXError.log"
            Else
                logPath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments) & "\SOLNETIXError.log"
            End If

            ' Append mode creates the file if needed and adds to its end, so earlier reports are
            ' kept.
            ErrorLogFile = New FileStream( _
                             logPath, _
                               FileMode.Append)
            ErrorLogWriter = New StreamWriter(ErrorLogFile, System.Text.Encoding.ASCII)

            ErrorLogWriter.WriteLine("=========================================================================================")
            ErrorLogWriter.WriteLine("Please send this file to errors@support.example")
            ErrorLogWriter.WriteLine("Thank you for your assistance and our apology")
            ErrorLogWriter.WriteLine("for the inconvenience.")
            ErrorLogWriter.WriteLine("")
            ErrorLogWriter.WriteLine("Error encountered at " & Format(Now, "d MMMM yyyy HH:mm"))
            ErrorLogWriter.WriteLine("")
            ErrorLogWriter.WriteLine("Local Information Database version: 5.0")
            ErrorLogWriter.WriteLine("")
            ErrorLogWriter.WriteLine("Error was:")
            ErrorLogWriter.WriteLine("  " & ErrorText)
            ErrorLogWriter.WriteLine("")
            ErrorLogWriter.WriteLine("Error was in object: " & e.Source)
            ErrorLogWriter.WriteLine("")
            ErrorLogWriter.WriteLine("Stack trace follows:")
            ErrorLogWriter.WriteLine(e.StackTrace)
            ErrorLogWriter.WriteLine("")
            ErrorLogWriter.WriteLine("")
            ' Closing the writer also closes the underlying FileStream.
            ErrorLogWriter.Close()

            ' The box is shown only after the report has been written, so the path it gives names
            ' a file that exists.
            MessageBox.Show("We are sorry, but an unexpected problem has occurred in the Local Information Database." _
            & ControlChars.CrLf _
            & ControlChars.CrLf _
            & "Details of the problem have been written to file:" _
            & ControlChars.CrLf _
            & logPath _
            & "." _
            & ControlChars.CrLf _
            & ControlChars.CrLf _
            & "It would help us understand and correct the problem if you could send a copy of" _
            & ControlChars.CrLf _
            & "this file to us at Email address errors@support.example" _
            & ControlChars.CrLf _
            & ControlChars.CrLf _
            & "The database will close when you click 'OK'.", "Unexpected Problem", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Catch ex As Exception

            ' Because nothing could be written, this box carries both the original message and the
            ' logging error instead of a file path.
            MessageBox.Show("We are sorry, but an unexpected problem has occurred in the Local Information Database." _
            & ControlChars.CrLf _
            & ControlChars.CrLf _
            & "Unfortunately we have also been unable to log the error." _
            & ControlChars.CrLf _
            & ControlChars.CrLf _
            & "It would help us understand and correct the problem if you could Email us at errors@support.example with this detail:" _
            & ControlChars.CrLf _
            & ControlChars.CrLf _
            & "Original error:" & ControlChars.CrLf & ErrorText _
            & ControlChars.CrLf _
            & "Logging error:" & ControlChars.CrLf & ex.Message _
            & ControlChars.CrLf _
            & ControlChars.CrLf _
            & "The database will close when you click 'OK'.", "Unexpected Problem", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally

            ' Runs whichever message path was taken, after the user clicks OK, and even if showing
            ' the message itself throws, so the application always shuts down after an unhandled
            ' error.
            Application.Exit()

        End Try

    End Sub


    ''' <summary>
    ''' Appends one CSV row per call: the date and time unquoted, then the quoted log type and
    ''' search text, then the match count. A negative numberOfMatches is written as N/A, and an
    ''' empty logType writes nothing.
    ''' </summary>
    Public Sub LogAction(ByVal logType As String, ByVal searchText As String, ByVal numberOfMatches As Integer)

        If logType = "" Then Exit Sub

        ' The time is read once, so the file name and the row's timestamp come from the same
        ' instant even if the call crosses a month boundary.
        Dim logDateTime As DateTime = Now

        ' A missing or blank logDirectory element shows an error and logs nothing; it is not
        ' treated as the current folder.
        If xmlControlData.DocumentElement.SelectSingleNode("logDirectory") Is Nothing OrElse xmlControlData.DocumentElement.SelectSingleNode("logDirectory").InnerText = "" Then
            MessageBox.Show("Cannot add entries to the log.  'logDirectory' element is missing from the control file.", "Log problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        Dim logDirectory As String = xmlControlData.DocumentElement.SelectSingleNode("logDirectory").InnerText

        Try
            ' One file per month, named year-month with the month zero-padded to two digits, so
            ' month 3 of a year is written to <year>-03.csv. Append mode creates the file on the
            ' first entry of each month.
            Dim logFile As FileStream = New FileStream(logDirectory & "\" _
                                                       & logDateTime.Year.ToString _
                                                       & "-" _
                                                       & logDateTime.Month.ToString("00") & ".csv", FileMode.Append)
            Dim logWriter As StreamWriter = New StreamWriter(logFile, System.Text.Encoding.ASCII)
            If numberOfMatches < 0 Then
                logWriter.WriteLine("{0}" & "," & """{1}""" & "," & """{2}""" & "," & "{3}", logDateTime.ToString("d MMMM yyyy HH:mm"), logType, searchText, "N/A")
            Else
                logWriter.WriteLine("{0}" & "," & """{1}""" & "," & """{2}""" & "," & "{3}", logDateTime.ToString("d MMMM yyyy HH:mm"), logType, searchText, numberOfMatches.ToString)
            End If

            logWriter.Close()
            logFile.Close()
        Catch ex As Exception
            ' Failures such as a missing directory or a locked file are reported to the user and
            ' not rethrown, so the action that was being logged still goes ahead.
            MessageBox.Show("Cannot add entries to the log.  Problem is: " & ex.Message, "Log problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub


End Class
