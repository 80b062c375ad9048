' Runs the main form's startup in a fixed order, and every fatal problem shows a message box and
' ends the process. It loads the shared control file and an optional per-user control file, opens
' the database and applies saved window size, font scale, sort order and browser settings. Values
' come from the per-user file when present and fall back to the shared file, and the shared
' document is then edited so that later handlers see the resolved pop-up setting. It then fills up
' to three soft buttons, installs a thread-local mouse hook, loads the stop list from the
' maintenance file, writes a credentials HTML page into the user directory and shows that page in
' the browser.
Option Explicit On 
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports System.Drawing
Imports System.IO
Imports System.Environment
Imports System.Diagnostics
Imports System.Runtime.InteropServices
Imports System.Text
Imports Microsoft.Win32

Partial Public Class Main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every step reads from or writes to shared form fields (the XML documents, userDirectory,
    ''' Database, softButtons, stopList), so later steps rely on earlier ones. The per-user
    ''' directory must be settled before the user file is read and before the credentials page is
    ''' written.
    ''' </summary>
    Private Sub Main_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Set up to trap errors
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf HandleUnhandledException
        ' The error handlers are attached first so that failures during the rest of this load are
        ' routed to them rather than to the default crash dialogs.
        AddHandler System.Windows.Forms.Application.ThreadException, AddressOf HandleThreadException
        ' Initialise help namespace
        HelpProvider.HelpNamespace = Application.StartupPath & "/LordeNor.chm"
        ' Check whether the program is already running
        Dim processlist() As Process, proc As Process, alreadyRunning As Boolean = False

        ' Any failure while listing processes is swallowed and startup continues as if no other
        ' copy were running.
        Try
            ' Get a list of all processes running on the computer
            processlist = Process.GetProcesses()

            ' Loop through each process in the list
            If processlist Is Nothing = False Then
                For Each proc In processlist
                    ' If any of the processes have the same image name as this one...
                    If proc.ProcessName = "LordeNor" Then
                        ' The process list includes this process too, so the first match only sets
                        ' the flag and a second match shows the prompt. With two copies running,
                        ' the prompt appears once. Yes quits at once, and No stops scanning so no
                        ' further prompts appear.
                        If alreadyRunning Then
                            If MessageBox.Show("The Local Information system has detected that it might already be running." + ControlChars.NewLine _
                                             & "Do you want to cancel this version of the program?", "Local Information system running twice?" _
                                             , MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then
                                Application.Exit()
                                End
                            Else
                                Exit For
                            End If
                        Else
                            alreadyRunning = True
                        End If
                    End If
                Next
            End If
        Catch ex As Exception

        End Try

        ' The existence check comes before the load so that a missing file gets its own message.
        ' End stops the process immediately without running the rest of this method.
        If System.IO.File.Exists(Application.StartupPath & "\LocalInformation.xml") = False Then
            MessageBox.Show("Cannot locate control file " & Application.StartupPath & "\LocalInformation.xml.  Program cannot start.", "Startup Problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End
        End If
        ' Load the application control file 
        Try
            xmlControlData = New Xml.XmlDocument()
            xmlControlData.Load(Application.StartupPath & "\LocalInformation.xml")
        Catch ex As Exception
            MessageBox.Show("Problem reading control file " & Application.StartupPath & "\LocalInformation.xml.  Program cannot start." & ControlChars.NewLine _
                            & "Problem is: " + ex.Message, "Startup Problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End
        End Try

        ' The user document starts with no root element. It keeps that state when the user
        ' directory falls back to the startup folder, because the load below is then skipped.
        xmlUserControlData = New Xml.XmlDocument()

        ' Get the current user data directory
        userDirectory = ""
        ' The directory is chosen in order: roaming application data, then local application data,
        ' then the startup folder. A candidate is accepted only if CreateDirectory succeeds, which
        ' also covers the case where it already exists.
        If Directory.Exists(GetFolderPath(Environment.SpecialFolder.ApplicationData)) Then
            ' Try the application data directory
            Try
                Directory.CreateDirectory(GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\WELTENOR\SOLNETIX")
                userDirectory = GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\WELTENOR\SOLNETIX"
            Catch ex As Exception
            End Try
        End If
        If userDirectory = "" Then
            ' Try the local application data directory
            Try
                Directory.CreateDirectory(GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\WELTENOR\SOLNETIX")
                userDirectory = GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\WELTENOR\SOLNETIX"
            Catch ex As Exception
            End Try
        End If
        If userDirectory = "" Then
            userDirectory = Application.StartupPath
        End If

        ' Load the user control file
        If userDirectory <> Application.StartupPath Then
            ' When the file is missing or unreadable, a bare root element is loaded instead, so
            ' the document has a root with no text.
            Try
                xmlUserControlData.Load(userDirectory & "\LocalInformation.xml")
            Catch ex As Exception
                xmlUserControlData.LoadXml("<xml />")
            End Try
        End If

        ' Check that a database name has been defined
        With xmlControlData.DocumentElement
            ' Both elements are required because the database path is built from them. The two
            ' texts are joined with no separator in between, so the directory text must end with
            ' its own backslash.
            If .SelectSingleNode("databaseName") Is Nothing OrElse .SelectSingleNode("databaseName").InnerText = "" Then
                MessageBox.Show("Control file " & Application.StartupPath & "\LocalInformation.xml" & ControlChars.NewLine _
                                & "does not contain a 'databaseName' element or the 'databaseName' element is empty.  Program cannot start.", "Startup Problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End
            End If
            If .SelectSingleNode("databaseDirectory") Is Nothing OrElse .SelectSingleNode("databaseDirectory").InnerText = "" Then
                MessageBox.Show("Control file " & Application.StartupPath & "\LocalInformation.xml" & ControlChars.NewLine _
                                & "does not contain a 'databaseDirectory' element or the 'databaseDirectory' element is empty.  Program cannot start.", "Startup Problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End
            End If
            ' Initialise the database
            Try
                ' Both database objects are built from the same path. A failure in either one is
                ' fatal.
                Database = New liDB(.SelectSingleNode("databaseDirectory").InnerText + .SelectSingleNode("databaseName").InnerText)
                Database2 = New liDB(.SelectSingleNode("databaseDirectory").InnerText + .SelectSingleNode("databaseName").InnerText)
            Catch ex As Exception
                MessageBox.Show("Problem opening database " & .SelectSingleNode("databaseDirectory").InnerText + .SelectSingleNode("databaseName").InnerText + ".  Program cannot start." + ControlChars.NewLine _
                                & "Problem is: " & ex.Message, "Startup Problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End
            End Try

            labHelp.Text = "Enter some characters in the box above and click the Search button to find entries containing that text." & ControlChars.NewLine _
            & ControlChars.NewLine _
            & "Using upper or lower case characters makes no difference.  " _
            & "Punctuation characters are ignored.  " _
            & "Separate multiple search terms with a space." _
            & ControlChars.NewLine _
            & ControlChars.NewLine _
            & "Alternatively perform an alphabetic search by entering one or more characters in the box above and click the 'A-Z' button."
            labVersion.Text = versionNumber              ' Add the version number

            ' Set form name using a specific bureau name if it is defined in the control file
            If .SelectSingleNode("BureauName") Is Nothing Then
                Me.Text = "Sample Town NORVOVEX Local Information"
            Else
                Me.Text = .SelectSingleNode("BureauName").InnerText & " NORVOVEX Local Information."
            End If

            ' Process user data
            ' Get data from user file, if any, and use it where it exists.  Otherwise get the data from the
            ' default control file.
            Dim strWidth As String = LoadUserData(xmlUserControlData, xmlControlData, "formWidth")
            Dim strHeight As String = LoadUserData(xmlUserControlData, xmlControlData, "formHeight")
            Dim strTop As String = LoadUserData(xmlUserControlData, xmlControlData, "formTop")
            Dim strLeft As String = LoadUserData(xmlUserControlData, xmlControlData, "formLeft")
            Dim strSplitterDistance As String = LoadUserData(xmlUserControlData, xmlControlData, "formSplitterLeft")
            ' - Font scaling
            If LoadUserData(xmlUserControlData, xmlControlData, "scale") <> "" Then
                ' The scale value is taken from the user file if present, else from the shared
                ' file. It becomes a factor of 1 + scale/60, so a value of 6 gives 1.1 and 30
                ' gives 1.5. A blank value leaves the current scale fields as they were.
                currentScale = CInt(LoadUserData(xmlUserControlData, xmlControlData, "scale"))
                currentScaleFactor = 1 + currentScale / 60
            End If
            ' - Result sort order
            tbResultSort.Pushed = False
            ' The comparison ignores case. Any value other than "alphabetic", including blank,
            ' leaves the sort button unpushed with its default image.
            If LoadUserData(xmlUserControlData, xmlControlData, "resultSortOrder").ToLower = "alphabetic" Then
                tbResultSort.Pushed = True
                tbResultSort.ImageIndex = 11
                tbResultSort.ToolTipText = "Results shown alphabetically"
            End If
            ' - Stop New Windows
            Dim stopNewWindows As Boolean
            ' A user document counts as present only if its root has some text. With the "<xml />"
            ' fallback, or a user file holding only empty elements, both flags are read from the
            ' shared file instead. Each flag is true when its element merely exists, whatever its
            ' content.
            If xmlUserControlData.DocumentElement IsNot Nothing AndAlso xmlUserControlData.DocumentElement.InnerText <> "" Then
                ' User control file exists
                stopNewWindows = Not (xmlUserControlData.DocumentElement.SelectSingleNode("StopNewWindow") Is Nothing)
                autoHide = Not (xmlUserControlData.DocumentElement.SelectSingleNode("AutoHide") Is Nothing)
            Else
                ' Only the default control file exists - get data from it
                stopNewWindows = Not (.SelectSingleNode("StopNewWindow") Is Nothing)
                autoHide = Not (.SelectSingleNode("AutoHide") Is Nothing)
            End If
            ' The toggle and the pop-up check read the setting in the control file's document, so
            ' that document is made to hold what was read here.
            If stopNewWindows AndAlso .SelectSingleNode("StopNewWindow") Is Nothing Then
                .AppendChild(xmlControlData.CreateElement("StopNewWindow"))
            ElseIf Not stopNewWindows AndAlso .SelectSingleNode("StopNewWindow") IsNot Nothing Then
                .RemoveChild(.SelectSingleNode("StopNewWindow"))
            End If
            ' Set size etc, typically from user data, but if not available, use defaults from app control file
            If strWidth.ToUpper = "MAX" Then
                Me.WindowState = FormWindowState.Maximized
                If strSplitterDistance <> "" Then panelSearch.Width = CInt(strSplitterDistance)
                ScaleForm(Me, currentScaleFactor)
            Else
                ' Scaling runs before the saved size and position are applied, so the saved pixel
                ' values replace whatever size scaling produced.
                ScaleForm(Me, currentScaleFactor)
                If strWidth <> "" Then Me.Width = CInt(strWidth)
                If strHeight <> "" Then Me.Height = CInt(strHeight)
                If strTop <> "" Then
                    ' CLng is used for the sign test, and negative saved coordinates are pulled
                    ' back to 0 so the form does not start above or left of the origin.
                    If CLng(strTop) < 0 Then Me.Top = 0 Else Me.Top = CInt(strTop)
                End If
                If strLeft <> "" Then
                    If CLng(strLeft) < 0 Then Me.Left = 0 Else Me.Left = CInt(strLeft)
                End If
                ' Make sure it appears on the screen and get clear of things like screen tray
                Dim preferredScreen As Object = Screen.PrimaryScreen
                ' The preferred screen is the first one whose working area contains the form's
                ' top-left corner. If no screen does, the primary screen is used.
                For Each scr As Screen In Screen.AllScreens
                    If Me.Top >= scr.WorkingArea.Top _
                    AndAlso Me.Top < (scr.WorkingArea.Top + scr.WorkingArea.Height) _
                    AndAlso Me.Left >= scr.WorkingArea.Left _
                    AndAlso Me.Left < (scr.WorkingArea.Left + scr.WorkingArea.Width) Then
                        ' Preferred screen is available
                        preferredScreen = scr
                        Exit For
                    End If
                Next
                ' A form wider than the working area is shrunk to fit and moved to its left edge.
                ' For example, a 1400-pixel form on a 1280-pixel working area becomes 1280 wide.
                ' The saved search-panel width is only applied when neither correction was needed.
                If Me.Width > preferredScreen.WorkingArea.Width Then
                    Me.Width = preferredScreen.WorkingArea.Width
                    Me.Left = preferredScreen.WorkingArea.Left
                ElseIf Me.Left >= preferredScreen.WorkingArea.Left + preferredScreen.WorkingArea.Width Then
                    ' We only need to test this as the form would already have been shifted left
                    ' Need to return form to visible part of screen
                    Me.Left = preferredScreen.WorkingArea.Left
                ElseIf strSplitterDistance <> "" Then
                    ' Form does not have to move and search panel width has been specified
                    panelSearch.Width = CInt(strSplitterDistance)
                End If
                ' Height is handled like width, but there is no panel setting to apply here.
                If Me.Height > preferredScreen.WorkingArea.Height Then
                    Me.Height = preferredScreen.WorkingArea.Height
                    Me.Top = preferredScreen.WorkingArea.Top
                ElseIf Me.Top >= preferredScreen.WorkingArea.Top + preferredScreen.WorkingArea.Height Then
                    ' We only need to test this as the form would already have been shifted top
                    ' Need to return form to visible part of screen
                    Me.Top = preferredScreen.WorkingArea.Top
                End If
            End If

            ' Auto-hide starts with the panel shown and a countdown running on the timer. The pin
            ' image and tooltip switch to the unpinned state.
            If autoHide = True Then
                btnPinned.NormalImage = pinnedImageList.Images(1)
                panelHidden = False
                intTicksToHide = ticksBeforeHiding              ' Hide panel in 3 seconds
                screenTimer.Enabled = True
                ToolTip.SetToolTip(btnPinned, "Pin the search pane so it is always visible")
            Else
                btnPinned.NormalImage = pinnedImageList.Images(0)
                panelHidden = False
            End If

            ' Toolbar button 7 mirrors the resolved pop-up setting: pushed with image 8 when new
            ' windows are stopped, and unpushed with image 7 otherwise.
            If stopNewWindows Then
                ToolBar.Buttons(7).ImageIndex = 8
                ToolBar.Buttons(7).Pushed = True
                ToolBar.Buttons(7).ToolTipText = "Allow new browser windows"
            Else
                ToolBar.Buttons(7).ImageIndex = 7
                ToolBar.Buttons(7).Pushed = False
                ToolBar.Buttons(7).ToolTipText = "Disallow new browser windows"
            End If

            ' If a search prefix is defined, soft button 1 is set to do an internet search.
            ' Clear the soft button definitions in case no definitions are available now
            softButtons(0).Action = "" : softButtons(1).Action = "" : softButtons(2).Action = ""
            ' A search prefix claims the first soft button for the internet search. The suffix is
            ' read only when a prefix exists.
            If Not (.SelectSingleNode("searchPrefix") Is Nothing) Then
                searchPrefix = .SelectSingleNode("searchPrefix").InnerText
                If Not (.SelectSingleNode("searchSuffix") Is Nothing) Then searchSuffix = .SelectSingleNode("searchSuffix").InnerText
                ' Setup single internet search button
                softButtons(0).Action = "Internet search"
                softButtons(0).NumberOfDaysForNew = 0
                Me.btnSoft1.Text = "&Internet search"
                ToolTip.SetToolTip(btnSoft1, "Click to search the internet for the word(s) you have specified")
                HelpProvider.SetHelpKeyword(btnSoft1, "ISearch.htm")
            End If

            ' Process soft button definitions, if any
            If Not (.SelectSingleNode("softButtonA") Is Nothing) Then
                ' Definition A goes to the first button if the internet search has not taken it,
                ' otherwise to the second. The action, parameter, caption and tooltip child
                ' elements must all be present. A missing or non-numeric day count becomes 0.
                Dim currentNode As Xml.XmlNode = .SelectSingleNode("softButtonA")
                Dim sButton As Button
                If softButtons(0).Action = "" Then
                    sButton = Me.btnSoft1
                    softButtons(0).Action = currentNode.SelectSingleNode("action").InnerText
                    softButtons(0).Parameter = currentNode.SelectSingleNode("parameter").InnerText
                    softButtons(0).Caption = currentNode.SelectSingleNode("caption").InnerText
                    If Not currentNode.SelectSingleNode("numberOfDaysForNew") Is Nothing AndAlso IsNumeric(currentNode.SelectSingleNode("numberOfDaysForNew").InnerText) Then
                        softButtons(0).NumberOfDaysForNew = CInt(currentNode.SelectSingleNode("numberOfDaysForNew").InnerText)
                    Else
                        softButtons(0).NumberOfDaysForNew = 0
                    End If
                Else
                    sButton = Me.btnSoft2
                    softButtons(1).Action = currentNode.SelectSingleNode("action").InnerText
                    softButtons(1).Parameter = currentNode.SelectSingleNode("parameter").InnerText
                    softButtons(1).Caption = currentNode.SelectSingleNode("caption").InnerText
                    If Not currentNode.SelectSingleNode("numberOfDaysForNew") Is Nothing AndAlso IsNumeric(currentNode.SelectSingleNode("numberOfDaysForNew").InnerText) Then
                        softButtons(1).NumberOfDaysForNew = CInt(currentNode.SelectSingleNode("numberOfDaysForNew").InnerText)
                    Else
                        softButtons(1).NumberOfDaysForNew = 0
                    End If
                End If
                sButton.Text = currentNode.SelectSingleNode("caption").InnerText
                ToolTip.SetToolTip(sButton, currentNode.SelectSingleNode("tooltip").InnerText)
                HelpProvider.SetHelpKeyword(sButton, "SoftButton.htm")
                currentNode = Nothing
            End If
            If Not (.SelectSingleNode("softButtonB") Is Nothing) Then
                ' Definition B takes the first free slot of the three, so with both a search
                ' prefix and definition A it lands on the third button. The child element rules
                ' are the same as for definition A.
                Dim currentNode As Xml.XmlNode = .SelectSingleNode("softButtonB")
                Dim sButton As Button
                If softButtons(0).Action = "" Then
                    sButton = Me.btnSoft1
                    softButtons(0).Action = currentNode.SelectSingleNode("action").InnerText
                    softButtons(0).Parameter = currentNode.SelectSingleNode("parameter").InnerText
                    softButtons(0).Caption = currentNode.SelectSingleNode("caption").InnerText
                    If Not currentNode.SelectSingleNode("numberOfDaysForNew") Is Nothing AndAlso IsNumeric(currentNode.SelectSingleNode("numberOfDaysForNew").InnerText) Then
                        softButtons(0).NumberOfDaysForNew = CInt(currentNode.SelectSingleNode("numberOfDaysForNew").InnerText)
                    Else
                        softButtons(0).NumberOfDaysForNew = 0
                    End If
                ElseIf softButtons(1).Action = "" Then
                    sButton = Me.btnSoft2
                    softButtons(1).Action = currentNode.SelectSingleNode("action").InnerText
                    softButtons(1).Parameter = currentNode.SelectSingleNode("parameter").InnerText
                    softButtons(1).Caption = currentNode.SelectSingleNode("caption").InnerText
                    If Not currentNode.SelectSingleNode("numberOfDaysForNew") Is Nothing AndAlso IsNumeric(currentNode.SelectSingleNode("numberOfDaysForNew").InnerText) Then
                        softButtons(1).NumberOfDaysForNew = CInt(currentNode.SelectSingleNode("numberOfDaysForNew").InnerText)
                    Else
                        softButtons(1).NumberOfDaysForNew = 0
                    End If
                Else
                    sButton = Me.btnSoft3
                    softButtons(2).Action = currentNode.SelectSingleNode("action").InnerText
                    softButtons(2).Parameter = currentNode.SelectSingleNode("parameter").InnerText
                    softButtons(2).Caption = currentNode.SelectSingleNode("caption").InnerText
                    If Not currentNode.SelectSingleNode("numberOfDaysForNew") Is Nothing AndAlso IsNumeric(currentNode.SelectSingleNode("numberOfDaysForNew").InnerText) Then
                        softButtons(2).NumberOfDaysForNew = CInt(currentNode.SelectSingleNode("numberOfDaysForNew").InnerText)
                    Else
                        softButtons(2).NumberOfDaysForNew = 0
                    End If
                End If
                sButton.Text = currentNode.SelectSingleNode("caption").InnerText
                ToolTip.SetToolTip(sButton, currentNode.SelectSingleNode("tooltip").InnerText)
                HelpProvider.SetHelpKeyword(sButton, "SoftButton.htm")
                currentNode = Nothing
            End If

            ' Hide unused soft buttons and let the help text take up the space
            Dim hiddenButtonsHeight As Integer = 0
            ' Buttons are filled in order, so the first empty slot marks where hiding starts. The
            ' help label moves up and grows by the freed height. For example, with the label top
            ' at 200 and the second button top at 140, the label moves up 60 pixels and becomes 60
            ' pixels taller.
            If softButtons(0).Action = "" Then
                Me.btnSoft1.Visible = False : Me.btnSoft2.Visible = False : Me.btnSoft3.Visible = False
                hiddenButtonsHeight = Me.labHelp.Top - Me.btnSoft1.Top
            ElseIf softButtons(1).Action = "" Then
                Me.btnSoft2.Visible = False : Me.btnSoft3.Visible = False
                hiddenButtonsHeight = Me.labHelp.Top - Me.btnSoft2.Top
            ElseIf softButtons(2).Action = "" Then
                Me.btnSoft3.Visible = False
                hiddenButtonsHeight = Me.labHelp.Top - Me.btnSoft3.Top
            End If
            labHelp.Top = labHelp.Top - hiddenButtonsHeight
            labHelp.Height = labHelp.Height + hiddenButtonsHeight

            ' Handle URL text replacement
            If Not (.SelectSingleNode("documentURLTextToReplace") Is Nothing) AndAlso .SelectSingleNode("documentURLTextToReplace").InnerText <> "" Then
                documentURLTextToReplace = .SelectSingleNode("documentURLTextToReplace").InnerText
                If Not .SelectSingleNode("documentURLReplacingText") Is Nothing Then documentURLReplacingText = .SelectSingleNode("documentURLReplacingText").InnerText
            End If

        End With

        ' Set up mouse hook
        hookproc = New CallBack(AddressOf MouseHookProc)
        ' The hook is limited to this thread, and the delegate is held in a field so it stays
        ' alive while native code calls it.
        hHook = SetWindowsHookEx(WH_MOUSE, hookproc, IntPtr.Zero, AppDomain.GetCurrentThreadId)

        ' Read the maintenance control file into memory
        If System.IO.File.Exists(Application.StartupPath & "\LIMaintenance.xml") = False Then
            MessageBox.Show("Cannot locate control file " & Application.StartupPath & "\LIMaintenance.xml.  Program cannot start.", "Startup Problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End
        End If
        Try
            xmlMaintenanceControlData = New Xml.XmlDocument()
            xmlMaintenanceControlData.Load(Application.StartupPath & "\LIMaintenance.xml")
        Catch ex As Exception
            MessageBox.Show("Problem reading control file " & Application.StartupPath & "\LIMaintenance.xml.  Program cannot start." & ControlChars.NewLine _
                            & "Problem is: " + ex.Message, "Startup Problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End
        End Try

        With xmlMaintenanceControlData.DocumentElement
            ' Get stop list data
            For Each stopItem As Xml.XmlNode In .SelectSingleNode("stopList").SelectNodes("stop")
                ' The array grows by one slot per stop element, and the counter ends equal to the
                ' number of items stored. The stopList element must exist, or SelectNodes is
                ' called on Nothing.
                ReDim Preserve stopList(numberOfStopListItems)
                stopList(numberOfStopListItems) = stopItem.InnerText
                numberOfStopListItems += 1
            Next
        End With

        ' Set up 'no data' credentials page
        Dim fStream As New FileStream(userDirectory & "\WELTENORCredentials.html", FileMode.Create)
        ' The page is written as UTF-8 into the user directory, and FileMode.Create overwrites any
        ' page left from an earlier run.
        Dim sWriter As New StreamWriter(fStream, System.Text.Encoding.UTF8)
        sWriter.WriteLine("<html>")
        sWriter.WriteLine("<head>")
        sWriter.WriteLine("<base href=""file:///" & Application.StartupPath.Replace("\", "/").Replace(" ", "%20") & "/"" />")
        sWriter.WriteLine("<style type=""text/css"" media=""screen"">")
        sWriter.WriteLine("  <!--")
        sWriter.WriteLine("  a:link {text-decoration:none; color:#0033CC;}")
        sWriter.WriteLine("  a:active {text-decoration:none; color:#0033CC;}")
        sWriter.WriteLine("  a:visited {text-decoration:none; color:#0033CC;}")
        sWriter.WriteLine("  a:hover {text-decoration:underline; font-weight:bold;}")
        sWriter.WriteLine("  -->")
        sWriter.WriteLine("</style>")
        sWriter.WriteLine("</head>")
        sWriter.WriteLine("<body topmargin=""0"" leftmargin=""0"">")
        sWriter.WriteLine("<a href=""http://www.sample-vendor.example"">")
        sWriter.WriteLine("<img src=""weltenor.gif"" width=""225"" height=""111"" border=""0"" /></a><br /><br />")
        sWriter.WriteLine("<table cellpadding=""8""><tr><td>")
        sWriter.WriteLine("<font face=""Tahoma"" size=""2"">")
        If xmlControlData.DocumentElement.SelectSingleNode("BureauName") Is Nothing Then
            sWriter.WriteLine("<b>Sample Town Citizens Advice Bureau local information database system.</b><br />")
        Else
            Dim bureauName As String = xmlControlData.DocumentElement.SelectSingleNode("BureauName").InnerText
            ' A bureau name ending in a hyphen has the hyphen removed and takes the shorter
            ' wording. For example, "Eastfield-" gives "Eastfield local information system.",
            ' while a name without a hyphen gets the longer phrase.
            If bureauName.EndsWith("-") Then
                sWriter.WriteLine("<b>" & bureauName.Substring(0, bureauName.Length - 1) & " local information system.</b><br />")
            Else
                sWriter.WriteLine("<b>" & bureauName & " Citizens Advice Bureau local information database system.</b><br />")
            End If
        End If
        sWriter.WriteLine("Developed by Sample Software Limited: <br />")
        sWriter.WriteLine("&nbsp;&nbsp;&nbsp;&nbsp;e: <a href=""mailto:info@sample-vendor.example"">info@sample-vendor.example</a><br />")
        sWriter.WriteLine("&nbsp;&nbsp;&nbsp;&nbsp;w: <a href=""http://www.sample-vendor.example"">www.sample-vendor.example</a>")
        sWriter.WriteLine("</font>")
        sWriter.WriteLine("</td></tr></table>")
        sWriter.WriteLine("</body>")
        sWriter.WriteLine("</html>")
        ' Closing the writer flushes it and closes the file stream, so the page is complete on
        ' disk before the browser opens it.
        sWriter.Close()
        ' The browser opens on this generated page until the user's first search replaces it.
        Browser.Navigate(userDirectory & "\WELTENORCredentials.html")

        ' Indicate startup has completed
        LogAction("S", "", -1)

        ' Set up screen ready for first user entry
        Me.txtSearch.Focus()
    End Sub

End Class
