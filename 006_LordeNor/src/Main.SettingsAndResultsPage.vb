' Builds the main form's results page and keeps its window settings and the auto-hiding search
' panel in step. On first activation it decides which of the three soft buttons flash by counting
' entries changed within each button's day window. On closing it writes the window geometry and
' toggles into either the user's or the shared control XML, saves that document and closes both
' database connections. The splitter's mouse-enter handler and a countdown timer show and hide the
' search panel in auto-hide mode. BuildScreen reads an already executed query on the main
' database, writes an HTML page with one collapsible block per item, queries the second database
' for each item's links and points the embedded browser at the page, using GetItemText to strip
' hidefrom markers.
Imports System.Runtime.InteropServices
Imports AxSHDocVw
Imports System.Xml

Partial Public Class Main
    Inherits System.Windows.Forms.Form

#Region " Member variables "

    ' XML Documents holding control information and user configuration

    ' Databases variables

    ' List of entries in the left hand panel (e.g. loaded from a lookup

    ' Stop list variables

    ' Soft button information

    ' Text replacement for document links

#End Region

    Private Sub Main_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' The flag makes the flash check run on the first activation only, not each time the form
        ' regains focus.
        If Me.firstActivation Then
            Me.firstActivation = False
            ' Update soft button flashing
            If Not Me.panelHidden Then
                Dim i As Integer
                ' Assumes softButtons holds at least three entries, indexes 0 to 2.
                For i = 0 To 2
                    If Me.softButtons(i).Action = "Index lookup" Then
                        ' Only buttons whose action is an index lookup can flash; every other
                        ' button has its flag cleared. While the panel is hidden the flags are
                        ' left as they were.
                        Me.Decide2FlashButton(i)
                    Else
                        Me.softButtons(i).Flashes = False
                    End If
                Next
            End If
            ' The blink timer starts only if at least one button ended up flagged.
            If Me.softButtons(0).Flashes OrElse Me.softButtons(1).Flashes OrElse Me.softButtons(2).Flashes Then
                Me.flashButton = ticksToFlashbuttons  ' The timer needs to be quite short to make it flash
                Me.FlashButtonTimer.Enabled = True
            End If

        End If
    End Sub
    ''' <summary>
    ''' Sets the button's Flashes flag to whether any LIEntry row matching the button's search
    ''' parameter has a WhenLastChanged date inside the button's NumberOfDaysForNew window.
    ''' </summary>
    Public Sub Decide2FlashButton(ByVal ButtonToTest As Integer)
        ' Swithced so that it bases itsef on the last modified field rather than the date added
        ' Also - it was using the reviewed date field originally.
        Dim i As Integer = ButtonToTest
        ' A window of zero or fewer days turns flashing off without touching the database.
        If Me.softButtons(i).NumberOfDaysForNew < 1 Then
            Me.softButtons(i).Flashes = False
            Exit Sub
        End If
        ' The parser turns the button's parameter into a WHERE clause, filtered through the stop
        ' list; any reported problem disables flashing rather than running a bad query.
        Dim parser As New SearchParser(Me.softButtons(i).Parameter, Me.stopList, Me.numberOfStopListItems)
        If parser.ProblemDescription <> "" Then
            Me.softButtons(i).Flashes = False
            Exit Sub
        End If
        Dim recordCount As Integer = 0
        Dim sqlcmd As String = "Select Count(ItemId) "
        sqlcmd = sqlcmd & "FROM LIEntry "
        If parser.WhereClause <> "" Then
            ' With NumberOfDaysForNew = 7 the cutoff is today minus 7 days, written as MM/dd/yyyy
            ' between # signs in the invariant culture so the month and day order does not depend
            ' on the user's locale.
            sqlcmd = sqlcmd & parser.WhereClause & "AND WhenLastChanged >= #" & Date.Today.AddDays(-Me.softButtons(i).NumberOfDaysForNew).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "# "
        Else
            sqlcmd = sqlcmd & "WHERE WhenLastChanged >= #" & Date.Today.AddDays(-Me.softButtons(i).NumberOfDaysForNew).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "# "
        End If
        ' Any query failure is swallowed, leaving recordCount at 0 so the button simply does not
        ' flash.
        Try
            recordCount = Me.Database.ExecuteScalar(sqlcmd)
        Catch ex As Exception
        End Try
        Me.softButtons(i).Flashes = (recordCount > 0)
    End Sub

    Private Sub Main_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' First save current position and then save the XML control file
        SaveWindowSettings()
        ' Picks the same document SaveWindowSettings has just updated, so the saved file holds the
        ' new settings: the user copy when a separate user folder exists, otherwise the shared
        ' file in the program folder.
        If userDirectory <> Application.StartupPath Then
            xmlUserControlData.Save(userDirectory & "\LocalInformation.xml")
        Else
            xmlControlData.Save(Application.StartupPath & "\LocalInformation.xml")
        End If

        ' Close the databases if they are open
        Try
            ' Each connection is closed in its own Try so a failure on the first does not stop the
            ' second from closing.
            Me.Database.Close()
        Catch ex As Exception
        End Try
        Try
            Me.Database2.Close()
        Catch ex2 As Exception
        End Try
    End Sub

    ' Saves the windows coordinates and setting for search bar visibility
    Public Sub SaveWindowSettings()
        ' Relates to the data storage in xmlUserControlData - always use user controled though
        ' This should only be called when closing down
        Dim tempDoc As XmlDocument
        ' The document chosen here must match the one Main_Closing saves, or the written values
        ' would be lost.
        If userDirectory = Application.StartupPath Then
            tempDoc = xmlControlData
        Else
            tempDoc = xmlUserControlData
        End If
        With tempDoc.DocumentElement
            Dim tempNode As XmlNode

            ' The assignments below call SelectSingleNode(...).InnerText directly, so they depend
            ' on these nodes existing in the document element.
            CreateNodeIfNeeded(tempDoc, "formWidth")
            CreateNodeIfNeeded(tempDoc, "formHeight")
            CreateNodeIfNeeded(tempDoc, "formTop")
            CreateNodeIfNeeded(tempDoc, "formLeft")
            CreateNodeIfNeeded(tempDoc, "formSplitterLeft")
            CreateNodeIfNeeded(tempDoc, "zoomLevel")
            CreateNodeIfNeeded(tempDoc, "scale")
            CreateNodeIfNeeded(tempDoc, "resultSortOrder")

            ' When maximized only the width is set, to the marker "Max"; height, top and left keep
            ' the values last saved from a normal window.
            If Me.WindowState = FormWindowState.Maximized Then
                .SelectSingleNode("formWidth").InnerText = "Max"
            Else
                ' The "#0" format writes whole numbers with no separators, for example 1024.
                .SelectSingleNode("formWidth").InnerText = Format(Me.Width, "#0")
                .SelectSingleNode("formHeight").InnerText = Format(Me.Height, "#0")
                .SelectSingleNode("formTop").InnerText = Format(Me.Top, "#0")
                .SelectSingleNode("formLeft").InnerText = Format(Me.Left, "#0")
            End If
            ' The search panel width is saved whatever the window state.
            .SelectSingleNode("formSplitterLeft").InnerText = Format(Me.panelSearch.Width, "#0")

            ' AutoHide is a presence-only flag: the element is added when auto-hide is on and
            ' removed when off, and its text is not used.
            If Me.autoHide Then
                If .SelectSingleNode("AutoHide") Is Nothing Then
                    tempNode = .OwnerDocument.CreateElement("AutoHide")
                    .AppendChild(tempNode)
                End If
            Else
                If .SelectSingleNode("AutoHide") IsNot Nothing Then
                    .RemoveChild(.SelectSingleNode("AutoHide"))
                End If
            End If

            ' Depends on the toolbar's button order; the eighth button's pushed state is stored as
            ' the presence of a StopNewWindow element.
            If ToolBar.Buttons(7).Pushed Then
                If .SelectSingleNode("StopNewWindow") Is Nothing Then
                    tempNode = .OwnerDocument.CreateElement("StopNewWindow")
                    .AppendChild(tempNode)
                End If
            Else
                If .SelectSingleNode("StopNewWindow") IsNot Nothing Then
                    .RemoveChild(.SelectSingleNode("StopNewWindow"))
                End If
            End If

            ' The zoom level is stored as is, unlike the numeric values formatted with "#0".
            .SelectSingleNode("zoomLevel").InnerText = Me.currentZoomLevel
            .SelectSingleNode("scale").InnerText = Format(currentScale, "#0")

            ' A pushed sort button means alphabetic order; otherwise results are stored as newest
            ' first.
            If tbResultSort.Pushed Then
                .SelectSingleNode("resultSortOrder").InnerText = "alphabetic"
            Else
                .SelectSingleNode("resultSortOrder").InnerText = "latestFirst"
            End If
        End With
    End Sub

    ''' <summary>
    ''' A setting from the user's file where it is there and not empty, otherwise from the default
    ''' control file, otherwise "".
    ''' </summary>
    Private Function LoadUserData(ByVal userDoc As XmlDocument, ByVal defaultDoc As XmlDocument, ByVal nodeName As String) As String
        ' The user document is checked before the default one, and a node that exists but is empty
        ' counts as missing. For example, a user formWidth of "" with a default of "800" gives
        ' "800".
        For Each doc As XmlDocument In {userDoc, defaultDoc}
            ' A document with no root element is skipped instead of raising an error.
            If doc.DocumentElement IsNot Nothing AndAlso doc.DocumentElement.SelectSingleNode(nodeName) IsNot Nothing _
            AndAlso doc.DocumentElement.SelectSingleNode(nodeName).InnerText <> "" Then
                Return doc.DocumentElement.SelectSingleNode(nodeName).InnerText
            End If
        Next
        Return ""
    End Function

    Private Sub Splitter_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Splitter.MouseEnter
        ' Only acts in auto-hide mode and only when the panel is currently hidden.
        If Me.autoHide Then
            If Me.panelHidden Then
                Me.panelSearch.Show()
                Me.panelHidden = False
                ' Restarts the countdown before enabling the timer, so the panel gets the full
                ' number of ticks before it can hide again.
                Me.intTicksToHide = ticksBeforeHiding
                Me.screenTimer.Enabled = True
            End If
        End If
    End Sub

    Private Sub screenTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles screenTimer.Tick
        ' This routine is run by the timer ticking in autohide mode. 
        ' It checks whether the mouse is still within the search panel region (approximately) and if not
        ' it reduces the countdown counter and after x ticks hides the screen

        If Not (Me.autoHide AndAlso Not (Me.panelHidden)) Then
            ' The timer stops itself once auto-hide is off or the panel is already hidden, so it
            ' does not keep ticking for nothing.
            Me.screenTimer.Enabled = False
            Exit Sub
        End If

        Dim mousePosition As Point = Control.MousePosition
        ' The 10 extra pixels widen the hit area to the right of the panel, which covers the
        ' splitter the mouse comes in over.
        Dim rectPanel As Rectangle = New Rectangle(Me.panelSearch.Left, Me.panelSearch.Top, Me.panelSearch.Width + 10, Me.panelSearch.Height)
        ' Control.MousePosition is in screen coordinates, so the panel rectangle is converted from
        ' form coordinates before comparing.
        Dim rectPanel2 As Rectangle = Me.RectangleToScreen(rectPanel)

        If rectPanel2.Contains(mousePosition) Then  'have it held at 3 until the mouse moves off
            Me.intTicksToHide = ticksBeforeHiding
        Else
            ' The count drops only on ticks with the mouse outside; the panel hides after
            ' ticksBeforeHiding such ticks in a row, since any tick inside resets it.
            Me.intTicksToHide -= 1
            If Me.intTicksToHide <= 0 Then
                Me.panelSearch.Hide()
                Me.panelHidden = True
                Me.screenTimer.Enabled = False
            End If
        End If
    End Sub

    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        ' Passes the raw search text on with the type code "I"; unlike the A to Z button, no
        ' blank-text check is made here.
        ShowSearchResult(Me.txtSearch.Text, False, "I", False)
    End Sub

    Private Sub btnAZ_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAZ.Click
        ' Blank or whitespace-only text is rejected with a message and focus returns to the search
        ' box.
        If Trim(txtSearch.Text) = "" Then
            MessageBox.Show("You must enter some text to look up.", "No look up text", MessageBoxButtons.OK, MessageBoxIcon.Error)
            txtSearch.Focus()
            Exit Sub
        End If
        ShowAZSearchResult(Me.txtSearch.Text, False, "A")
    End Sub

    ' This builds up a web page with index enties in held in the Database LI database (includes items marked as for guests)
    ' Each app has its own web page; so normally the cycle is: delete old page, build new page.
    ' JustOneItem means do not show a plus sign.
    ' SearchRequest means it is a Google style full text search, rather than a look up on an index entry. TRUE if a search request
    Public Sub BuildScreen(ByVal Database As liDB, ByVal SearchRequest As Boolean, ByVal searchType As String, ByVal searchParameter As String, ByVal JustOneItem As Boolean, ByVal ShowObscure As Boolean)

        ' Get the database ordinals
        Dim itemIdOrdinal As Integer = Database.GetOrdinal("ItemId")
        ' The index entry column is read only for lookups, so -1 marks it as unused for full-text
        ' searches.
        Dim indexEntryOrdinal As Integer = -1
        If Not SearchRequest Then ' Only get this if needed
            indexEntryOrdinal = Database.GetOrdinal("IndexEntry")
        End If
        Dim itemTitleOrdinal As Integer = Database.GetOrdinal("ItemTitle")
        Dim itemRefOrdinal As Integer = Database.GetOrdinal("ItemRef")
        Dim itemTextOrdinal As Integer = Database.GetOrdinal("ItemText")
        Dim whenAddedOrdinal As Integer = Database.GetOrdinal("WhenAdded")
        Dim whenLastChangedOrdinal As Integer = Database.GetOrdinal("WhenLastChanged")
        Dim reviewDateOrdinal As Integer = Database.GetOrdinal("ReviewDate")
        Dim popularityOrdinal As Integer = Database.GetOrdinal("Popularity")
        Dim requiresPTagsOrdinal As Integer = Database.GetOrdinal("RequiresPTags")
        ' Consecutive rows with the same ItemId, such as one item matched through several index
        ' entries, produce one block; only rows next to each other are merged, so the reader's
        ' order matters.
        Dim lastItemId As Integer = 0

        ' Get the data
        ' Create the HTML document
        Dim fs As New System.IO.FileStream((userDirectory & "\MatchingItems.html"), IO.FileMode.Create)
        ' FileMode.Create replaces the previous results page each time.
        Dim doc As New System.IO.StreamWriter(fs, System.Text.Encoding.UTF8)
        doc.WriteLine("<html>")
        doc.WriteLine("<head>")
        ' The base href makes relative image and stylesheet paths resolve from the program folder;
        ' backslashes become slashes and spaces become %20 to form a file URL.
        doc.WriteLine("<base href=""file:///" & Application.StartupPath.Replace("\", "/").Replace(" ", "%20") & "/"" />")
        ' A MyStyle.css in the program folder takes over from the stock LocalInformation.css.
        If System.IO.File.Exists(IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "MyStyle.css")) Then
            doc.WriteLine("<link rel=""stylesheet"" type=""text/css"" href=""MyStyle.css"" />")
        Else
            doc.WriteLine("<link rel=""stylesheet"" type=""text/css"" href=""LocalInformation.css"" />")
        End If
        doc.WriteLine("<script language=""JavaScript"" type=""text/javascript"">")
        doc.WriteLine("<!-- Script Begin")
        ' The script shows or hides an item's table and subhead together and swaps its twistie
        ' image; it finds them by the numbered ids item, subhead and twistie written below.
        doc.WriteLine("function itemClicked(itemId) {")
        doc.WriteLine("if (document.getElementById('item' + itemId).style.display == 'block')")
        doc.WriteLine("    {document.getElementById('item' + itemId).style.display = 'none';")
        doc.WriteLine("    document.getElementById('subhead' + itemId).style.display = 'none';")
        doc.WriteLine("    document.getElementById('twistie' + itemId).src = 'twistieup.gif';}")
        doc.WriteLine("else")
        doc.WriteLine("    {document.getElementById('item' + itemId).style.display = 'block';")
        doc.WriteLine("    document.getElementById('subhead' + itemId).style.display = 'block';")
        doc.WriteLine("    document.getElementById('twistie' + itemId).src = 'twistiedown.gif';}")
        doc.WriteLine("}")
        doc.WriteLine("//  Script End -->")
        doc.WriteLine("</script>")
        doc.WriteLine("</head>")
        doc.WriteLine("<body id=""Results"">")
        Dim itemCount As Integer = 0
        Dim includesHiddenItems As Boolean = False
        ' Each pass reads one row of the query already executed on Database by the caller.
        While Database.Read
            ' Each entry is structured as follows:
            ' Item Title, date added/updated, reference, text

            If lastItemId <> Database.GetInt32(itemIdOrdinal) Then
                ' Items with popularity 3 (obscure) are left out unless ShowObscure is set.
                If ShowObscure OrElse Database.GetByte(popularityOrdinal) <> 3 Then
                    ' Add a line with the title etc.
                    ' If requiresPTags then need to place <p></p> tags around
                    itemCount = itemCount + 1
                    lastItemId = Database.GetInt32(itemIdOrdinal)
                    Dim imgSource As String = "twistieup.gif"
                    Dim subheadStyle As String = "display: none;"
                    ' A single result starts expanded, with the down twistie and a visible subhead
                    ' and table.
                    If JustOneItem Then
                        imgSource = "twistiedown.gif"
                        subheadStyle = "display: block;"
                    End If

                    If Database.GetByte(popularityOrdinal) = 1 Then   'Popular
                        ' In String.Format, {0} is the item number and {1} the title; the link
                        ' points to anchor a{0} in this same file, so clicking a title also
                        ' scrolls to it.
                        doc.WriteLine("<p class=""liTitle"" onclick=""itemClicked('{0}')""><a href=""file:///" & userDirectory.Replace("\", "/").Replace(" ", "%20") & "/MatchingItems.html#a{0}"" name=""a{0}"" alt=""""><img src=""Popular.gif"" border=""0"" style=""float: left;"" alt=""Popular item"" /><img src=""" & imgSource & """ id=""twistie" & Trim(Str$(itemCount)) & """ border=""0"" />{1}</a></p>", Trim(Str$(itemCount)), Database.GetString(itemTitleOrdinal))
                    ElseIf Database.GetByte(popularityOrdinal) = 3 Then   'Obscure
                        doc.WriteLine("<p class=""liTitle"" onclick=""itemClicked('{0}')""><a href=""file:///" & userDirectory.Replace("\", "/").Replace(" ", "%20") & "/MatchingItems.html#a{0}"" name=""a{0}"" alt=""""><img src=""Obscure.gif"" border=""0"" style=""float: left;"" alt=""Obscure item"" /><img src=""" & imgSource & """ id=""twistie" & Trim(Str$(itemCount)) & """ border=""0"" />{1}</a></p>", Trim(Str$(itemCount)), Database.GetString(itemTitleOrdinal))
                    Else
                        doc.WriteLine("<p class=""liTitle"" onclick=""itemClicked('{0}')""><a href=""file:///" & userDirectory.Replace("\", "/").Replace(" ", "%20") & "/MatchingItems.html#a{0}"" name=""a{0}"" alt=""""><img src=""" & imgSource & """ id=""twistie" & Trim(Str$(itemCount)) & """ border=""0"" />{1}</a></p>", Trim(Str$(itemCount)), Database.GetString(itemTitleOrdinal))
                    End If
                    Dim additionalInfo As String = ""
                    If SearchRequest Then
                        ' Full-text searches show only the change date, formatted as day, full
                        ' month name and year.
                        doc.WriteLine("<p class=""liSubHead"">Date changed/reviewed: {0}.</p>", Database.GetDateTime(whenLastChangedOrdinal).ToString("d MMMM yyyy"))
                    Else
                        ' For lookups, the matched index entry is shown only when it differs from
                        ' the title.
                        If Database.GetString(indexEntryOrdinal) <> Database.GetString(itemTitleOrdinal) Then additionalInfo = "Matched: " & Database.GetString(indexEntryOrdinal) & ". "
                        doc.WriteLine("<p class=""liSubHead"">{1}Date changed/reviewed: {0}.</p>", Database.GetDateTime(whenLastChangedOrdinal).ToString("d MMMM yyyy"), additionalInfo)
                    End If
                    ' The reference line carries the ItemId as both the link target suffix and its
                    ' visible text.
                    doc.WriteLine("<p id=""subhead{0}"" class=""liSubHead"" style=""" & subheadStyle & """>Database reference: <a href=""http://SOLNETIX{1}"">{1}</a>.</p>", Trim(Str$(itemCount)), Database.GetInt32(itemIdOrdinal).ToString("#0"))
                    ' This table holds the body and links and is closed after the links loop; its
                    ' display style follows the subhead's.
                    doc.Write("<table id=""item{0}"" style=""" & subheadStyle & """ cellpadding=""0"" cellspacing=""0""><tr><td>" & vbCrLf, Trim(Str$(itemCount)))

                    ' Now do the body text
                    Dim bodyText As String = ""
                    ' RequiresPTags marks plain text: line breaks become <br/> and the result goes
                    ' in a p element. Other text is written into a div as is.
                    If Database.GetBoolean(requiresPTagsOrdinal) Then
                        bodyText = GetItemText(Database, itemTextOrdinal).Replace(vbCrLf, "<br/>")
                        ' Trailing breaks are trimmed five characters at a time; "Text" followed
                        ' by two CRLFs becomes "Text<br/><br/>" and then "Text".
                        Do While bodyText.EndsWith("<br/>")
                            bodyText = bodyText.Substring(0, bodyText.Length - 5)
                        Loop
                        If Database.GetString(itemRefOrdinal) <> "" Then doc.Write("  <p class=""liRef"">" & "Local information reference: {0}" & "</p>", Database.GetString(itemRefOrdinal))
                        doc.Write("  <p class=""liText"">{0}</p>", bodyText)
                    Else
                        bodyText = GetItemText(Database, itemTextOrdinal)
                        If Database.GetString(itemRefOrdinal) <> "" Then doc.Write("  <p class=""liRef"">" & "Local information reference: {0}" & "</p>", Database.GetString(itemRefOrdinal))
                        doc.Write("  <div class=""liText"">{0}</div>", bodyText)
                    End If

                    ' Now do the links
                    ' Links do not need to be filtered. 
                    Dim sqlstring As String
                    Try
                        ' Every link row for the item is fetched; the ORDER BY groups rows by the
                        ' WebLink flag and orders each group by SequenceNumber.
                        sqlstring = "Select Weblink, Address, AddressDescription FROM LILink "
                        sqlstring = sqlstring & "WHERE [ItemId] = " & Trim(Str(Database.GetInt32(itemIdOrdinal))) & " "
                        sqlstring = sqlstring & "ORDER BY [WebLink], [SequenceNumber]"
                        Database2.ExecuteToResults(sqlstring)
                    Catch ex As Exception
                        ' On failure the page is closed where it stands and the method returns
                        ' without navigating the browser or logging the action.
                        MessageBox.Show("Problem reading links using: '" & Database2.CommandText & "'." & vbCrLf & "Problem is: " & ex.Message, "Data access problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        doc.Close()
                        Exit Sub
                    End Try
                    If Database2.HasRows Then
                        doc.Write(vbCrLf)  ' Just gives new line for easier reading of HTML!
                        Dim linkwebOrdinal As Object = Database2.GetOrdinal("WebLink")
                        Dim linkaddressOrdinal As Object = Database2.GetOrdinal("Address")
                        Dim linkadesOrdinal As Object = Database2.GetOrdinal("AddressDescription")
                        Dim linkHyperlink As String
                        While Database2.Read
                            linkHyperlink = Database2.GetString(linkaddressOrdinal)
                            If Database2.GetBoolean(linkwebOrdinal) Then
                                If Not (linkHyperlink.ToUpper.StartsWith("HTTP://") OrElse linkHyperlink.ToUpper.StartsWith("HTTPS://")) Then
                                    linkHyperlink = "http://" & linkHyperlink
                                End If
                                doc.WriteLine("  <p class=""liLink""><a href=""{0}"" alt="""">{1}</a></p>", linkHyperlink, Database2.GetString(linkadesOrdinal))
                            Else   ' Must be a document
                                ' Check whether should be hidden
                                If Not (linkHyperlink.ToUpper.StartsWith("FILE:///")) Then
                                    linkHyperlink = "file:///" & linkHyperlink
                                End If
                                ' The hideDocReferences flag is read from the shared control data,
                                ' not the user's copy; when it exists the file path is left out of
                                ' the visible link text.
                                If xmlControlData.DocumentElement.SelectSingleNode("hideDocReferences") Is Nothing Then
                                    ' Do not hide the file reference. 
                                    If Me.documentURLTextToReplace = "" Then
                                        doc.WriteLine("  <p class=""liLink""><a href=""{0}"" alt="""">{1} ({2})</a></p>", linkHyperlink, Database2.GetString(linkadesOrdinal), Database2.GetString(linkaddressOrdinal))
                                    Else
                                        ' When replacement text is set, it is applied without
                                        ' regard to case to both the link target and the address
                                        ' shown in brackets.
                                        doc.WriteLine("  <p class=""liLink""><a href=""{0}"" alt="""">{1} ({2})</a></p>", Me.ReplaceAnyCase(linkHyperlink, documentURLTextToReplace, documentURLReplacingText), Database2.GetString(linkadesOrdinal), Me.ReplaceAnyCase(Database2.GetString(linkaddressOrdinal), documentURLTextToReplace, documentURLReplacingText))
                                    End If
                                Else
                                    ' Hide the file reference
                                    If Me.documentURLTextToReplace = "" Then
                                        doc.WriteLine("  <p class=""liLink""><a href=""{0}"" alt="""">{1}</a></p>", linkHyperlink, Database2.GetString(linkadesOrdinal))
                                    Else
                                        doc.WriteLine("  <p class=""liLink""><a href=""{0}"" alt="""">{1}</a></p>", Me.ReplaceAnyCase(linkHyperlink, documentURLTextToReplace, documentURLReplacingText), Database2.GetString(linkadesOrdinal))
                                    End If
                                End If
                            End If
                        End While
                    End If
                    doc.WriteLine("</td></tr></table>")

                    ' The link results are closed for each item so Database2 can run the next
                    ' item's query.
                    Database2.CloseResults()

                ElseIf Database.GetByte(popularityOrdinal) = 3 Then
                    ' Only set when an obscure item was actually left out, which is what prompts
                    ' the offer below.
                    includesHiddenItems = True
                End If
            End If
        End While


        If includesHiddenItems Then
            ' "S" marks a full-text search and "A" a lookup; it becomes part of the link target
            ' along with the encoded search parameter.
            Dim ShowSearchType As String = "S"
            If Not SearchRequest Then ShowSearchType = "A"
            doc.WriteLine("  <p class=""liTitle"">There are items marked as 'obscure' matching your search</p>")
            doc.WriteLine(String.Format("  <p class=""liLink""><a href=""http://solnetix/!{0}{1}"" alt="""">Show the obscure items</a></p>", ShowSearchType, HtmlAttributeText(searchParameter)))
        End If
        doc.WriteLine("</body>")
        doc.WriteLine("</html>")
        doc.Close()
        ' Resets the open-entries counter to match the fresh page.
        Me.numberOfOpenResultEntries = 0
        Browser.Navigate(Me.userDirectory & "\MatchingItems.html")
        Browser.Focus()
        ' Logs the number of items shown, which leaves out skipped obscure items.
        LogAction(searchType, searchParameter, itemCount)
    End Sub

    ' Encodes text for use inside a double-quoted HTML attribute value.
    Private Function HtmlAttributeText(ByVal value As String) As String
        ' Nothing gives an empty string, so callers can pass an unset parameter.
        If value Is Nothing Then Return String.Empty
        ' The ampersand is replaced first so the entities added afterwards are not escaped a
        ' second time; a"b<c becomes a&quot;b&lt;c.
        Return value.Replace("&", "&amp;").Replace("""", "&quot;").Replace("'", "&#39;").Replace("<", "&lt;").Replace(">", "&gt;")
    End Function

    ' This function takes the itemtext value from the LIEntry database and strips the hidefrom tags,
    ' keeping the text they enclose.
    Private Function GetItemText(ByVal Database As liDB, ByVal columnOrdinal As Short) As String
        'First get the itemtext
        Dim itemText As String = Database.GetString(columnOrdinal)

        'Then work out if any bit between a hidefrom tag can be ignored (unhidden)
        Dim startHideLocation As Integer
        Dim startHideLocationStart As Integer
        Dim endHideLocation As Integer
        Dim result As String = String.Empty
        Dim itemTextLower As String

        startHideLocationStart = 0
        ' Searching a lower-cased copy makes the tag match case-insensitive while the substrings
        ' are taken from the original text.
        itemTextLower = itemText.ToLower
        ' Returns the text with each opening "[hidefrom ...]" tag and each "[/hidefrom]" tag
        ' removed and their contents kept. Tracing "AB[hidefrom x]CD[/hidefrom]EF": "AB" is
        ' copied, the tag ending at 13 is skipped, "CD" up to the closing tag at 16 is copied,
        ' then 16 + 11 moves past the closing tag and "EF" is appended, giving "ABCDEF".
        startHideLocation = itemTextLower.IndexOf("[hidefrom", startHideLocationStart)
        While startHideLocation >= 0
            ' Text before the tag is copied only when there is some, which skips empty pieces.
            If startHideLocationStart <> startHideLocation Then
                result = result & itemText.Substring(startHideLocationStart, startHideLocation - startHideLocationStart)
            End If
            endHideLocation = itemTextLower.IndexOf("]", startHideLocation)
            startHideLocationStart = endHideLocation
            ' An opening tag with no closing "]" ends the scan, returning only the text before
            ' that tag.
            If endHideLocation < 0 Then Return result
            startHideLocation = itemTextLower.IndexOf("[/hidefrom]", startHideLocationStart)

            ' An opening tag with no matching closing tag keeps everything after its "]".
            If startHideLocation < 0 Then
                ' No more hidden bits - so return item text
                result = result & itemText.Substring(endHideLocation + 1)
                Return result
            End If
            result = result & itemText.Substring(endHideLocation + 1, startHideLocation - endHideLocation - 1)
            ' When the closing tag reaches the end of the text there is nothing left to copy, so
            ' the result is returned at once.
            If startHideLocation + 12 > itemText.Length Then
                ' No more hidden bits - so return item text
                Return result
            End If
            ' The closing tag is 11 characters long, so this points just past it.
            startHideLocationStart = startHideLocation + 11
            startHideLocation = itemTextLower.IndexOf("[hidefrom", startHideLocationStart)
        End While
        ' Text after the last closing tag, or all of it when no tag was found, is added here.
        result = result & itemText.Substring(startHideLocationStart)
        Return result
    End Function
End Class
