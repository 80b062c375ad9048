' Turns searches, A–Z index lookups, item links and configurable soft-button actions into database
' queries whose rows are handed to BuildScreen, or into navigations of the embedded browser. Links
' clicked inside rendered result pages reach this code through BeforeNavigate2, which cancels the
' navigation and routes the URL to ShowSearchResult, ShowAZSearchResult or ShowItemResult. Each
' query path brackets its work with DisableStuff and ReenableStuff and closes the database results
' after display. The result entries that were expanded are captured in OpenResultEntries before a
' MatchingItems.html page is left, reapplied once in DocumentComplete, and then the count is
' reset.
Imports System.Xml
Imports System.Web

Partial Public Class Main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Locks out the search and soft buttons and shows the wait cursor while a query runs, so a
    ''' second search cannot start against the shared Database results; every exit path after this
    ''' call must reach ReenableStuff.
    ''' </summary>
    Sub DisableStuff()
        btnSearch.Enabled = False
        btnAZ.Enabled = False
        btnSoft1.Enabled = False
        btnSoft2.Enabled = False
        btnSoft3.Enabled = False
        Me.Cursor = Cursors.WaitCursor
    End Sub

    Sub ReenableStuff()
        btnSearch.Enabled = True
        btnAZ.Enabled = True
        ' Soft buttons are re-enabled only when visible, so a hidden button disabled by
        ' DisableStuff stays disabled.
        If btnSoft1.Visible Then btnSoft1.Enabled = True
        If btnSoft2.Visible Then btnSoft2.Enabled = True
        If btnSoft3.Visible Then btnSoft3.Enabled = True
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' The target URL is decoded first so escaped characters in link text reach the search parser
    ''' as typed; each branch that recognises the special host sets e.cancel, so the browser never
    ''' tries to load it.
    ''' </summary>
    Private Sub Browser_BeforeNavigate2(ByVal sender As Object, ByVal e As AxSHDocVw.DWebBrowserEvents2_BeforeNavigate2Event) Handles Browser.BeforeNavigate2
        ' The event args e hold the url
        Dim targetURL As String = HttpUtility.UrlDecode(e.uRL.ToString())

        ' The prefix is 17 characters long, so Substring(17) takes everything after the question
        ' mark; a URL that is only the prefix fails the length test and falls through to the later
        ' branches.
        If targetURL.ToLower.StartsWith("http://solnetix/?") AndAlso targetURL.Length > 17 Then
            ' Intercept the fake solnetix URL and interpret it as a search URL
            e.cancel = True
            Dim searchParameter As String = targetURL.Substring(17, targetURL.Length - 17)
            ShowSearchResult(searchParameter, False, "", True)

        ElseIf targetURL.ToLower.StartsWith("http://solnetix/!") AndAlso targetURL.Length > 18 Then
            ' Intercept the fake solnetix URL and interpret it as a search URL including OBSOLETEs 
            e.cancel = True
            Dim searchParameter As String = targetURL.Substring(18, targetURL.Length - 18)
            ' Index 17 is the first character after the exclamation mark and is read as a mode
            ' flag; since the parameter starts at 18 it is dropped in both branches, so "A"
            ' selects the A–Z lookup and any other character a normal search, both showing obscure
            ' items.
            If targetURL.Substring(17, 1) = "A" Then
                ShowAZSearchResult(searchParameter, True, "")
            Else
                ShowSearchResult(searchParameter, True, "", True)
            End If

        ElseIf targetURL.ToLower.StartsWith("http://solnetix") AndAlso targetURL.Length > 15 AndAlso IsNumeric(targetURL.Substring(15).Replace("/", "")) Then
            ' Intercept the fake solnetix URL and interpret it as an item URL
            e.cancel = True
            ' The final character is dropped as that trailing slash; for the host followed by 123
            ' and a slash, 19 characters in all, this gives Substring(15, 3) = "123".
            Dim itemNumber As String = targetURL.Substring(15, targetURL.Length - 15 - 1)
            ShowItemResult(Int64.Parse(itemNumber), "")

        ElseIf Not Browser.Document.body.id Is Nothing AndAlso Browser.Document.body.id = "Results" AndAlso _
        Browser.LocationURL.StartsWith("file:///") AndAlso Browser.LocationURL.IndexOf("/MatchingItems.html") > 0 AndAlso _
        Not targetURL.EndsWith("MatchingItems.html") Then

            ' This is being called for one of the "you are here" links in a MatchingItems.html page.  I capture their id so they
            ' can appear open when the page is redrawn.  Note that, since these links are always to other entries and never to
            ' subhead/twistie links, it won't be confused by the fact that they start with "item_" rather than "item_item" or
            ' "item_subhead"

            numberOfOpenResultEntries = 0
            ' Records the expanded entries of the page being left: each element whose id starts
            ' with "item" and is displayed as block contributes its id minus those four letters,
            ' growing the array by one per match. For example "item_42" is stored as "_42", which
            ' DocumentComplete later matches against item, subhead and twistie ids sharing that
            ' suffix.
            For Each elem As Object In Browser.Document.body.all
                If Not elem.id Is Nothing AndAlso elem.id.startswith("item") AndAlso elem.style.display = "block" Then
                    ReDim Preserve OpenResultEntries(numberOfOpenResultEntries)
                    OpenResultEntries(numberOfOpenResultEntries) = elem.id.substring(4)
                    numberOfOpenResultEntries += 1
                End If
            Next

        End If

    End Sub

    ''' <summary>
    ''' Linear scan of only the first numberOfOpenResultEntries slots, so stale entries beyond the
    ''' count are ignored and a count of zero always returns False.
    ''' </summary>
    Function IsNotCollapsed(ByVal elementId As String) As Boolean
        For entryId As Integer = 0 To numberOfOpenResultEntries - 1
            If OpenResultEntries(entryId) = elementId Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Fetches one LIEntry row by its id; searchType is passed through to LogAction and BuildScreen
    ''' and is empty when the call comes from a link.
    ''' </summary>
    Private Sub ShowItemResult(ByVal itemNumber As Long, ByVal searchType As String)

        Dim sqlSelect As String

        DisableStuff()

        Try
            sqlSelect = "Select ItemId, ItemTitle, "
            sqlSelect += "ItemRef, ItemText, RequiresPTags, WhenAdded, WhenLastChanged, ReviewDate, Popularity "
            sqlSelect += "FROM LIEntry "
            ' The item number is a Long, so its text in the WHERE clause can only be digits and a
            ' sign.
            sqlSelect += "Where ItemId = " + itemNumber.ToString
            ' ExecuteToResults leaves the rows on Database for HasRows, BuildScreen and
            ' CloseResults, which is why Database itself is passed to BuildScreen.
            Database.ExecuteToResults(sqlSelect)

        Catch ex As Exception
            ' The failure path re-enables the controls and returns without building a screen; the
            ' message shows Database.CommandText, the statement that was sent.
            MessageBox.Show("Problem reading data using link to retrieve item: '" & Database.CommandText & "'." & vbCrLf & "Problem is: " & ex.Message, "Data access problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ReenableStuff()
            Exit Sub
        End Try

        ' An empty result is logged with a count of 0, so lookups of removed items are still
        ' recorded.
        If Database.HasRows = False Then
            LogAction(searchType, itemNumber.ToString, 0)
            MessageBox.Show("Sorry, the item pointed to by that link no longer exists.", "Nothing found", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            BuildScreen(Database, True, searchType, itemNumber.ToString, True, True)
        End If
        
        ' Results are closed only after BuildScreen has consumed them, on both the found and the
        ' not-found path.
        Database.CloseResults()

        ReenableStuff()

    End Sub


    ''' <summary>
    ''' Parses the search with SearchParser, builds the LIEntry query from its WHERE clause plus a
    ''' sort order, and shows the rows; fromLink only changes the wording of the messages.
    ''' </summary>
    Private Sub ShowSearchResult(ByVal searchParameter As String, ByVal showObscureItems As Boolean, ByVal searchType As String, ByVal fromLink As Boolean)

        Dim sqlSelect As String
        ' The raw parameter is shown in the search box first, so a link-driven search is visible
        ' even if parsing fails below.
        txtSearch.Text = searchParameter
        Dim searchDetails As SearchParser = New SearchParser(searchParameter, stopList, numberOfStopListItems)

        ' A parse problem exits before DisableStuff, so there is nothing to re-enable here.
        If searchDetails.ProblemDescription <> "" Then
            MessageBox.Show("Search is: " & searchParameter & vbCrLf & "Problem is: " & searchDetails.ProblemDescription, "Problem with search terms", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        ' Check whether we specified "ALL" in the search - and if so, order by title.
        ' This isn't the best way of detecting this (better would be if SearchParser set a flag) - but it will do for now
        Dim sortorder As String = ""
        ' Searches over everything are sorted by title; otherwise Popularity comes first, and the
        ' toolbar toggle picks title or newest change as the tie-breaker.
        If searchDetails.SearchingAll Then
            sortorder = "ORDER BY ItemTitle "
        Else
            If tbResultSort.Pushed Then
                sortorder = "ORDER BY [Popularity],[ItemTitle] "
            Else
                sortorder = "ORDER BY [Popularity],[WhenLastChanged] Desc "
            End If
        End If

        DisableStuff()

        ' Note: there is an equivalent copy of this at the near end of ShowAZSearchResult
        Try
            sqlSelect = "Select ItemId, ItemTitle, "
            sqlSelect += "ItemRef, ItemText, RequiresPTags, WhenAdded, WhenLastChanged, ReviewDate, Popularity "
            sqlSelect += "FROM LIEntry "
            sqlSelect += searchDetails.WhereClause
            sqlSelect += sortorder
            Database.ExecuteToResults(sqlSelect)

        Catch ex As Exception
            If fromLink Then
                MessageBox.Show("Problem reading data using link to search: '" & Database.CommandText & "'." & vbCrLf & "Problem is: " & ex.Message, "Data access problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                MessageBox.Show("Problem reading data to satisfy a search request: '" & Database.CommandText & "'." & vbCrLf & "Problem is: " & ex.Message, "Data access problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            ReenableStuff()
            Exit Sub
        End Try

        If Database.HasRows = False Then
            LogAction(searchType, searchParameter, 0)
            If fromLink Then
                MessageBox.Show("Sorry, there are no entries matching the search requested by that link.", "Nothing found", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("Sorry, there are no entries matching your search request.  Please try again with different search terms.", "Nothing found", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Else
            ' On success the box shows the parser's rewritten form of the search, while
            ' BuildScreen receives the original parameter.
            txtSearch.Text = searchDetails.NewSearchString
            BuildScreen(Database, True, searchType, searchParameter, False, showObscureItems)
        End If

        Database.CloseResults()

        ReenableStuff()

        searchDetails = Nothing

    End Sub

    ''' <summary>
    ''' Normalises the look-up text, runs a prefix match on index entries joined to their items, and
    ''' shows the rows without the SearchParser step used by ShowSearchResult.
    ''' </summary>
    Private Sub ShowAZSearchResult(ByVal searchParameter As String, ByVal showObscureItems As Boolean, ByVal searchType As String)

        Dim newSearchParameter As String = ""
        Dim j As Integer
        ' Keeps spaces, digits and ASCII letters of either case (UCase makes the range test
        ' case-insensitive); for example "O'Brien, P." becomes "OBrien P" after the Trim below.
        For j = 0 To Len(searchParameter) - 1
            ' Strip out various user-friendly but inconvenient characters from the search parameters 
            If (searchParameter.Substring(j, 1) = " ") Or ((UCase(searchParameter.Substring(j, 1)) >= "A" And UCase(searchParameter.Substring(j, 1)) <= "Z") Or (searchParameter.Substring(j, 1) >= "0" And searchParameter.Substring(j, 1) <= "9")) Then
                ' just add any letters or numbers
                newSearchParameter += searchParameter.Substring(j, 1)
            End If
        Next
        newSearchParameter = Trim(newSearchParameter)
        searchParameter = newSearchParameter
        ' Text made only of punctuation ends here with focus back in the search box, before
        ' DisableStuff is called.
        If newSearchParameter = "" Then
            MessageBox.Show("After removing punctuation, there is no text to look up.", "No look up text", MessageBoxButtons.OK, MessageBoxIcon.Error)
            txtSearch.Focus()
            Exit Sub
        End If

        Dim sqlSelect As String
        Dim sortorder As String
        DisableStuff()
        ' Both orders end with the item id and then an IIf that sorts 'A' before 'Z', so within
        ' one item the index entry equal to its title comes before its other matching entries.
        If tbResultSort.Pushed Then
            sortorder = "ORDER BY [Popularity],[ItemTitle], LIIndexEntry.ItemId, IIf([IndexEntry]=[ItemTitle],'A','Z') "
        Else
            sortorder = "ORDER BY [Popularity],[WhenLastChanged] Desc, [ItemTitle], LIIndexEntry.ItemId, IIf([IndexEntry]=[ItemTitle],'A','Z') "
        End If

        ' Note: there is an equivalent copy of this at the near end of ShowSearchResult
        Try
            ' The look-up text goes into the LIKE pattern with a trailing %, so "cat" also matches
            ' "catalogue"; the filtering above leaves only letters, digits and spaces in it, so no
            ' quote can appear inside the literal.
            sqlSelect = "Select LIIndexEntry.IndexEntry, LIIndexEntry.ItemId, LIEntry.ItemTitle, LIEntry.Popularity, "
            sqlSelect += "LIEntry.ItemRef, LIEntry.ItemText, LIEntry.RequiresPTags, LIEntry.WhenAdded, LIEntry.WhenLastChanged, LIEntry.ReviewDate "
            sqlSelect += "FROM LIIndexEntry INNER JOIN LIEntry ON LIIndexEntry.ItemId = LIEntry.ItemId "
            ' This is a prefix match.
            sqlSelect += "WHERE [IndexEntry] Like '" + newSearchParameter + "%' "
            sqlSelect += sortorder
            Database.ExecuteToResults(sqlSelect)
        Catch ex As Exception
            MessageBox.Show("Problem reading data using look up: '" & Database.CommandText & "'." & vbCrLf & "Problem is: " & ex.Message, "Data access problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ReenableStuff()
            Exit Sub
        End Try

        If Database.HasRows = False Then
            LogAction(searchType, newSearchParameter, 0)
            MessageBox.Show("Sorry, there are no entries matching your look up.  Please try again with different look up text.", "Nothing found", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            ' The cleaned text replaces what the user typed, so the box shows exactly what was
            ' looked up.
            txtSearch.Text = newSearchParameter
            BuildScreen(Database, False, searchType, txtSearch.Text, False, showObscureItems)
        End If

        Database.CloseResults()

        ReenableStuff()

    End Sub

    ''' <summary>
    ''' Runs after each document load: applies the saved zoom once, hides the toolbars of embedded
    ''' spreadsheet and Word documents, and restores expanded result entries.
    ''' </summary>
    Private Sub Browser_DocumentComplete(ByVal sender As Object, ByVal e As AxSHDocVw.DWebBrowserEvents2_DocumentCompleteEvent) Handles Browser.DocumentComplete

        ' currentZoomLevel stays empty until set from the user data, so this block normally runs
        ' only on the first completed document.
        If currentZoomLevel = "" Then
            currentZoomLevel = LoadUserData(xmlUserControlData, xmlControlData, "zoomLevel")
            Try
                ' Any exception from Zoom lands in the outer Catch and swaps the zoom control for
                ' the size control; a failure of the browser zoom command alone is ignored and
                ' leaves the zoom control shown.
                Zoom(currentZoomLevel)
                Try
                    Browser.ExecWB(SHDocVw.OLECMDID.OLECMDID_ZOOM, _
                                       SHDocVw.OLECMDEXECOPT.OLECMDEXECOPT_DONTPROMPTUSER, 2, DBNull.Value)
                Catch

                End Try
                
            Catch ex As Exception
                ' If Zoom response goes wrong, then Word must not be available - so hide the zoom facility
                tbZoom.Visible = False
                tbSize.Visible = True

            End Try
        End If
        ' Office documents shown in the browser bring their own toolbars; hiding them is best
        ' effort and errors are swallowed.
        If e.uRL.ToUpper.EndsWith(".XLS") OrElse e.uRL.ToUpper.EndsWith(".DOC") Then
            Try
                Browser.ExecWB(SHDocVw.OLECMDID.OLECMDID_HIDETOOLBARS, _
                                   SHDocVw.OLECMDEXECOPT.OLECMDEXECOPT_DONTPROMPTUSER)
            Catch ex As Exception

            End Try
        End If
        ' Restoration applies only to the local MatchingItems.html page and only when
        ' BeforeNavigate2 captured at least one entry.
        If Browser.LocationURL.StartsWith("file:///") AndAlso Browser.LocationURL.IndexOf("/MatchingItems.html") > 0 AndAlso numberOfOpenResultEntries > 0 Then
            Dim bodyElement As Object
            bodyElement = Browser.Document.body
            ' Elements are walked by index through the late-bound all collection; elements without
            ' an id, or whose id has none of the three prefixes, are left untouched.
            For j As Integer = 0 To bodyElement.all.length - 1
                If Not bodyElement.all(j).id Is Nothing Then
                    Dim newResultLine As Object = bodyElement.all(j)
                    If newResultLine.id.startswith("item") Then
                        ' "item" is four letters and "subhead" and "twistie" seven, so each
                        ' Substring leaves the shared suffix that was stored in OpenResultEntries.
                        If IsNotCollapsed(newResultLine.id.substring(4)) Then
                            newResultLine.style.display = "block"
                        End If
                    ElseIf newResultLine.id.startswith("subhead") Then
                        If IsNotCollapsed(newResultLine.id.substring(7)) Then
                            newResultLine.style.display = "block"
                        End If
                    ElseIf newResultLine.id.startswith("twistie") Then
                        ' Twistie elements are images, so being open is shown by swapping the
                        ' picture rather than by changing display.
                        If IsNotCollapsed(newResultLine.id.substring(7)) Then
                            newResultLine.src = "twistiedown.gif"
                        End If
                    End If
                    newResultLine = Nothing
                End If
            Next
            bodyElement = Nothing
            ' Resetting the count makes the captured state apply once; a later load of the page
            ' has nothing reapplied.
            numberOfOpenResultEntries = 0
        End If
    End Sub

    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnHelp.Click
        ' The help file is expected beside the executable and opens at its table of contents.
        Dim path As String = System.Windows.Forms.Application.StartupPath + "/LordeNor.chm"
        Help.ShowHelp(Me, path, HelpNavigator.TableOfContents)
    End Sub

    ''' <summary>
    ''' Each soft button passes its zero-based slot in softButtons together with itself, so
    ''' DoSoftButtonAction can reset that button's appearance.
    ''' </summary>
    Private Sub btnSoft1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSoft1.Click
        DoSoftButtonAction(0, btnSoft1)
    End Sub

    Private Sub btnSoft2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSoft2.Click
        DoSoftButtonAction(1, btnSoft2)
    End Sub

    Private Sub btnSoft3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSoft3.Click
        DoSoftButtonAction(2, btnSoft3)
    End Sub

    ''' <summary>
    ''' Runs the action configured for one soft button: an internet search of the box text, a fixed
    ''' index search, a web page, or a document or item. An action string matching none of the cases
    ''' does nothing beyond clearing the flash.
    ''' </summary>
    Sub DoSoftButtonAction(ByVal ButtonNumber As Integer, ByVal ThisButton As Button)

        Dim searchText As String
        Dim strSearch As String
        Dim sortorder As String
        Dim searchDetails As SearchParser
        Dim sqlSelect As String

        Dim searchDocument As String
        Dim itemNum As Long
        Dim oEx As Exception

        ' A flashing button gets the search button's colours and its configured caption back on
        ' first use, and Flashes is cleared so this happens only once.
        If softButtons(ButtonNumber).Flashes Then
            softButtons(ButtonNumber).Flashes = False
            With ThisButton
                .ForeColor = Me.btnSearch.ForeColor
                .BackColor = Me.btnSearch.BackColor
                .Text = softButtons(ButtonNumber).Caption
            End With
        End If

        Select Case softButtons(ButtonNumber).Action
            Case "Internet search"
                txtSearch.Text = txtSearch.Text.Trim()
                If txtSearch.Text = "" Then
                    MessageBox.Show("You must enter some text to search for.", "No search text", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    txtSearch.Focus()
                    Exit Sub
                Else
                    ' Percent is escaped first so the escapes added afterwards are not escaped
                    ' again, and plus is escaped before spaces become plus; for example "a+b c/d"
                    ' becomes "a%2Bb+c%2Fd".
                    searchText = txtSearch.Text.Replace("%", "%25").Replace("+", "%2B").Replace(" ", "+").Replace("/", "%2F").Replace("\", "%5C").Replace("&", "%26")
                    Browser.Navigate(searchPrefix + searchText + searchSuffix)
                    ' Commas and double quotes in the logged text are replaced with placeholders,
                    ' and -1 is passed where the query paths pass a row count.
                    LogAction("Inet", txtSearch.Text.Trim.Replace(",", "<comma>").Replace("""", "<quote>"), -1)
                End If
            ' Same query as ShowSearchResult, but the search comes from the button's Parameter,
            ' the search box is left unchanged, obscure items are never shown, and both the log
            ' and the screen use the "SI" type.
            Case "Index lookup"
                searchDetails = New SearchParser(softButtons(ButtonNumber).Parameter, stopList, numberOfStopListItems)

                If searchDetails.ProblemDescription <> "" Then
                    MessageBox.Show("Problem executing the prescribed search for this button." & vbCrLf & "Search is :" & softButtons(ButtonNumber).Parameter & vbCrLf & "Problem is: " & searchDetails.ProblemDescription, "Problem with search terms", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If

                sortorder = ""
                If searchDetails.SearchingAll Then
                    sortorder = "ORDER BY ItemTitle "
                Else
                    If tbResultSort.Pushed Then
                        sortorder = "ORDER BY [Popularity],[ItemTitle] "
                    Else
                        sortorder = "ORDER BY [Popularity],[WhenLastChanged] Desc "
                    End If
                End If

                ' As in ShowSearchResult, a parse problem exits before the buttons are disabled;
                ' past this point both the failure and the success path re-enable them.
                DisableStuff()

                Try
                    sqlSelect = "Select ItemId, ItemTitle, "
                    sqlSelect += "ItemRef, ItemText, RequiresPTags, WhenAdded, WhenLastChanged, ReviewDate, Popularity "
                    sqlSelect += "FROM LIEntry "
                    sqlSelect += searchDetails.WhereClause
                    sqlSelect += sortorder
                    Database.ExecuteToResults(sqlSelect)

                Catch ex As Exception
                    MessageBox.Show("Problem reading data using search: '" & Database.CommandText & "'." & vbCrLf & "Problem is: " & ex.Message, "Data access problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ReenableStuff()
                    Exit Sub
                End Try

                If Database.HasRows = False Then
                    LogAction("SI", softButtons(ButtonNumber).Parameter, 0)
                    MessageBox.Show("Sorry, there are no entries matching your search.", "Nothing found", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    BuildScreen(Database, True, "SI", softButtons(ButtonNumber).Parameter, False, False)
                End If

                Database.CloseResults()

                ReenableStuff()

                searchDetails = Nothing
            Case "Web lookup"

                strSearch = softButtons(ButtonNumber).Parameter

                ' In case only the host name was given (without the http:// prefix, which saves the user
                ' from needing to type it), check to see if we need to add it in...
                If Not strSearch.ToUpper.StartsWith("HTTP") Then
                    strSearch = "http://" + strSearch
                End If

                Browser.Navigate(strSearch)
                ' The original parameter, not the prefixed URL, is what gets logged.
                LogAction("SW", softButtons(ButtonNumber).Parameter, -1)
            Case "Document lookup"

                searchDocument = softButtons(ButtonNumber).Parameter

                itemNum = 0
                Try
                    itemNum = Int64.Parse(searchDocument)
                Catch oEx
                    ' Do nothing - will be a normal non-numeric
                End Try

                If itemNum > 0 Then
                    ' ShowItemResult logs with "SD" only when the item is not found.
                    ShowItemResult(itemNum, "SD")
                Else
                    LogAction("SD", softButtons(ButtonNumber).Parameter, -1)
                    ' The prefix check is case-insensitive, so a parameter already written as a
                    ' file URL is navigated unchanged.
                    If Not searchDocument.ToUpper.StartsWith("FILE:///") Then
                        searchDocument = "file:///" + searchDocument
                    End If
                    Browser.Navigate2(searchDocument)
                End If

        End Select
    End Sub
End Class
