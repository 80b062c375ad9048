' Runs the form's search buttons, steps through search results, deletes entries, logs fatal errors
' and handles window closing. Each search handler follows one path: CantOverwrite guards unsaved
' work, the input is checked, DisableStuff is called, a query that returns ItemId is run through
' database, and the ids are read into SearchResults. The reader is then closed, the entry at
' SearchResults.CurrentItemId is loaded into DatabaseEntry, and BindScreenFields, ShowScreen and
' ReenableStuff are called. SearchResults is cleared only after a query has returned rows, so a
' failed or empty search leaves the previous result list in place.
Imports System.IO
Imports System.IO.Path
Imports System.Threading
Imports System.Text
Imports System.Xml

Partial Public Class Main
    Inherits System.Windows.Forms.Form

#Region " Member variables used t populate screen "

#End Region

#Region " Set focus to attempt to read next result of search "

    ''' <summary>
    ''' Moves to the next id in SearchResults, loads that entry and redisplays it. When Position has
    ''' reached NumberOfResults, nothing changes.
    ''' </summary>
    Private Sub ibNext_Click() Handles ibNext.Click
        If CantOverwrite() Then Exit Sub

        If SearchResults.Position < SearchResults.NumberOfResults Then
            SearchResults.Position += 1
            DatabaseEntry = Nothing
            ' Rebuilds DatabaseEntry from the new current id so that BindScreenFields shows the
            ' moved-to entry rather than the previous one.
            DatabaseEntry = New LIEntry(SearchResults.CurrentItemId, database)
            BindScreenFields()
            ShowScreen()
        End If
    End Sub

#End Region

#Region " Search based on LIEntry reference "

    ''' <summary>
    ''' Finds entries whose ItemRef starts with the typed text and orders them by reference, then
    ''' title.
    ''' </summary>
    Private Sub btnLIRef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLIRef.Click
        If CantOverwrite() Then Exit Sub

        If txtSearch.Text = "" Then
            MessageBox.Show("You must first specify the local information reference you are looking for", _
             "No search text", MessageBoxButtons.OK, MessageBoxIcon.Error)
            txtSearch.Focus()
            ReenableStuff()
            Exit Sub
        End If

        DisableStuff()

        'Try to execute search
        Try
            ' Each apostrophe is doubled so that it stays inside the SQL string literal, and the
            ' trailing % makes this a prefix match. For example, AB'C becomes Like 'AB''C%'.
            database.ExecuteToResults("Select [ItemId] From LIEntry Where [ItemRef] Like '" & txtSearch.Text.Replace("'", "''") & "%' Order By [ItemRef],[ItemTitle]")
        Catch ex As Exception
            ' Shows the failing command text with the exception message, re-enables the form and
            ' leaves SearchResults and the displayed entry unchanged.
            MessageBox.Show("Problem executing search: " & database.CommandText & vbCrLf & "problem is: " & ex.Message, _
                   "Search problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ReenableStuff()
            Exit Sub
        End Try

        'Check something was found
        If Not database.HasRows Then
            ' No rows found, so the reader is closed and the earlier results stay current.
            MessageBox.Show("There are no database entries matching the reference you entered.", _
                   "No matches", MessageBoxButtons.OK, MessageBoxIcon.Information)
            database.CloseResults()
            ReenableStuff()
            Exit Sub
        End If

        'Clear search results
        SearchResults.Clear()

        'Loop through search results, adding releveant detail to collection
        While database.Read
            ' Every returned ItemId is appended in the query's order, so the first row becomes the
            ' first entry shown.
            SearchResults.Add(database.GetInt32("ItemId"))
        End While

        'Close connection
        database.CloseResults()

        'Read data into member variable
        DatabaseEntry = Nothing
        ' Loads whichever entry SearchResults reports as current right after the list is filled.
        DatabaseEntry = New LIEntry(SearchResults.CurrentItemId, database)

        'Display entry on screen
        BindScreenFields()
        ShowScreen()

        ReenableStuff()

    End Sub

#End Region

#Region " Search based on database id "

    ''' <summary>
    ''' Looks up one entry by its numeric ItemId, after checking that the text is non-blank, numeric
    ''' and within range.
    ''' </summary>
    Private Sub btnDBId_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDBId.Click
        If CantOverwrite() Then Exit Sub

        'Ensure no garbage omething entered
        If Trim(txtSearch.Text) = "" Then
            MessageBox.Show("You must first specify the database reference you are looking for", _
             "No search text", MessageBoxButtons.OK, MessageBoxIcon.Error)
            txtSearch.Focus()
            ReenableStuff()
            Exit Sub
        End If
        If Not IsNumeric(txtSearch.Text) Then
            MessageBox.Show("Datatabase references are numeric", _
             "Invalid search text", MessageBoxButtons.OK, MessageBoxIcon.Error)
            txtSearch.Focus()
            ReenableStuff()
            Exit Sub
        End If
        ' Rejects values below 1 or above Integer.MaxValue, so the later CInt conversions of the
        ' same text cannot overflow.
        If CDbl(txtSearch.Text) < 1 OrElse CDbl(txtSearch.Text) > Integer.MaxValue Then
            MessageBox.Show("Datatabase references are positive numbers", _
             "Invalid search text", MessageBoxButtons.OK, MessageBoxIcon.Error)
            txtSearch.Focus()
            ReenableStuff()
            Exit Sub
        End If

        DisableStuff()

        'Try to execute search
        Try
            ' The text has passed IsNumeric, so it is placed directly after the equals sign. The
            ' query only confirms that the row exists.
            database.ExecuteToResults("Select [ItemId] From LIEntry Where [ItemId] = " & txtSearch.Text)
        Catch ex As Exception
            MessageBox.Show("Problem executing search: " & database.CommandText & vbCrLf & "problem is: " & ex.Message, _
                   "Search problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ReenableStuff()
            Exit Sub
        End Try

        'Check something was found
        If Not database.HasRows Then
            MessageBox.Show("There are no database entries matching the reference you entered.", _
                   "No matches", MessageBoxButtons.OK, MessageBoxIcon.Information)
            database.CloseResults()
            ReenableStuff()
            Exit Sub
        End If

        'Clear search results
        SearchResults.Clear()

        'Cater for odd (unique) situation of directly adding one value
        SearchResults.Add(CInt(txtSearch.Text))

        'Close connection
        database.CloseResults()

        'Read data into member variable
        DatabaseEntry = Nothing
        ' The result list holds just the typed id, so the entry is loaded from that id rather than
        ' from rows read through the reader.
        DatabaseEntry = New LIEntry(CInt(txtSearch.Text), database)

        'Display entry on screen
        BindScreenFields()
        ShowScreen()

        ReenableStuff()

    End Sub

#End Region

#Region " Search based on some text "

    ''' <summary>
    ''' Full-text search over SearchTerms. The text is cleaned, stop-list words are dropped, and
    ''' each remaining word becomes a LIKE condition. A word starting with a hyphen becomes a NOT
    ''' LIKE condition. The special text *all lists every entry by title.
    ''' </summary>
    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        If CantOverwrite() Then Exit Sub

        'Ensure there is something to search for
        If Trim(txtSearch.Text) = "" Then
            MessageBox.Show("You must enter some text to search for.", _
             "No search text", MessageBoxButtons.OK, MessageBoxIcon.Error)
            txtSearch.Focus()
            Exit Sub
        End If

        Dim i As Integer

        'Declare variable for holding the where clause of search
        Dim WhereClause As String = ""
        Dim OrderByClause As String = ""

        'Quick exit if to show all entries
        If txtSearch.Text.ToLower.Trim = "*all" Then
            ' *all, in any case and with surrounding spaces, skips all cleaning and filtering, so
            ' WhereClause stays empty and every LIEntry row is returned.
            OrderByClause = "ORDER BY ItemTitle "
            ' Jumps straight to building the statement, which also skips DisableStuff.
            GoTo BuildStatement
        End If

        Dim SimpleSearchText As String = ""

        'Remove unacceptable punctuation from search text
        For i = 0 To Len(txtSearch.Text) - 1
            ' Keeps spaces, letters and digits. A hyphen is kept only when it is not the last
            ' character and is followed by a letter or digit. For example, "cats & dogs -fish!"
            ' becomes "cats  dogs -fish", and "a - b" loses its hyphen.
            If txtSearch.Text.Substring(i, 1) = " " Or IsAlphanumeric(txtSearch.Text.Substring(i, 1)) Then
                SimpleSearchText = SimpleSearchText & txtSearch.Text.Substring(i, 1)
            ElseIf txtSearch.Text.Substring(i, 1) = "-" AndAlso _
                i <> txtSearch.Text.Length - 1 AndAlso _
                IsAlphanumeric(txtSearch.Text.Substring(i + 1, 1)) Then
                SimpleSearchText = SimpleSearchText & txtSearch.Text.Substring(i, 1)
            End If
        Next

        'If stop list present, clear stop list words (note that there won't normally be one, but important to cater for when someone deletes all items from stop list)
        If numberOfStopListItems > 0 Then
            ' Padding with spaces lets the first and last words match the space-delimited pattern
            ' used for stop words.
            SimpleSearchText = " " & SimpleSearchText & " "

            Dim item As String
            For Each item In stopListItems
                Dim working As Boolean = True
                Do While working
                    ' The search ignores case, so a stop word is found whatever its capitalisation
                    ' in the search text.
                    Dim position As Integer = SimpleSearchText.ToLower.IndexOf(" " & item.ToLower & " ")
                    If position >= 0 Then
                        ' Replaces the exact-cased text found at that position. The loop repeats
                        ' because Replace does not match overlapping occurrences: " a x x b " only
                        ' becomes " a x b " on the first pass, and " a b " on the next. It also
                        ' repeats to catch other casings of the same word.
                        SimpleSearchText = SimpleSearchText.Replace(" " & SimpleSearchText.Substring(position + 1, item.Length) & " ", " ")
                    Else
                        working = False
                    End If
                Loop
            Next
        End If

        'Remove double spaces
        Do While SimpleSearchText.IndexOf("  ") >= 0
            ' Repeats until no double spaces remain. Each pass shortens runs of spaces left by the
            ' punctuation and stop-word removal.
            SimpleSearchText = SimpleSearchText.Replace("  ", " ")
        Loop

        ' The trimmed text is written back to the search box so the user sees exactly what is
        ' being searched for.
        SimpleSearchText = Trim(SimpleSearchText)

        'Show on screen
        txtSearch.Text = SimpleSearchText

        'Double check there remains something to search for
        If SimpleSearchText = "" Then
            MessageBox.Show("After removing punctuation, there is no text to search for.", _
             "No search text", MessageBoxButtons.OK, MessageBoxIcon.Error)
            txtSearch.Focus()
            Exit Sub
        End If

        ' Called only after every early exit that does not call ReenableStuff, so the form is
        ' never left disabled by a validation failure.
        DisableStuff()

        'Split simplified text into words
        Dim words() As String = SimpleSearchText.Split(" ")

        'Loop through words, appending to where clause as we go
        Dim word As String
        ' Positive words are added first. The first condition starts with WHERE and later ones are
        ' joined with AND, so all words must appear somewhere in SearchTerms.
        For Each word In words
            If Not word.StartsWith("-") Then
                If WhereClause = "" Then
                    WhereClause = "WHERE [SearchTerms] LIKE '%" & word & "%' "
                Else
                    WhereClause = WhereClause & "AND [SearchTerms] LIKE '%" & word & "%' "
                End If
            End If
        Next

        ' Excluded words are appended next, without their hyphen. If only excluded words were
        ' typed, the first one starts the WHERE. For example, "library hours -weekend" becomes
        ' WHERE [SearchTerms] LIKE '%library%' AND [SearchTerms] LIKE '%hours%' AND [SearchTerms]
        ' NOT LIKE '%weekend%'.
        For Each word In words
            If word.StartsWith("-") Then
                If WhereClause = "" Then
                    WhereClause = "WHERE [SearchTerms] NOT LIKE '%" & word.Substring(1) & "%' "
                Else
                    WhereClause = WhereClause & "AND [SearchTerms] NOT LIKE '%" & word.Substring(1) & "%' "
                End If
            End If
        Next

        'Order by (latest changed first)
        OrderByClause = "ORDER BY [Popularity],[WhenLastChanged] Desc "
        ' Both orderings sort by Popularity ascending first. The radio button only chooses the
        ' tie-breaker: newest change first, or title.
        If rbAlphabetic.Checked Then
            OrderByClause = "ORDER BY [Popularity],[ItemTitle] "
        End If

BuildStatement:
        'Try to execute search
        Dim strSQL As String
        Try
            ' The statement is the fixed select plus optional clauses. For *all it becomes "Select
            ' ItemId FROM LIEntry ORDER BY ItemTitle ".
            strSQL = "Select ItemId FROM LIEntry "
            strSQL = strSQL & WhereClause
            strSQL = strSQL & OrderByClause
            database.ExecuteToResults(strSQL)
        Catch ex As Exception
            MessageBox.Show("Problem executing search: " & database.CommandText & vbCrLf & "problem is: " & ex.Message, _
                   "Search problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ReenableStuff()
            Exit Sub
        End Try

        'Check something was found
        If Not database.HasRows Then
            MessageBox.Show("There are no database entries matching the search text you entered.", _
                   "No matches", MessageBoxButtons.OK, MessageBoxIcon.Information)
            database.CloseResults()
            ReenableStuff()
            Exit Sub
        End If

        'Clear search results
        SearchResults.Clear()
        ' The column ordinal is looked up once, so each row is read by position rather than by
        ' name.
        Dim ItemIdOrdinal As Integer = database.GetOrdinal("ItemId")

        'Loop through search results, adding releveant detail to collection
        While database.Read
            SearchResults.Add(database.GetInt32(ItemIdOrdinal))
        End While

        'Close connection
        database.CloseResults()

        'Read data into member variable
        DatabaseEntry = Nothing
        DatabaseEntry = New LIEntry(SearchResults.CurrentItemId, database)

        'Display entry on screen
        BindScreenFields()
        ShowScreen()

        ReenableStuff()
    End Sub

    ''' <summary>
    ''' Called with one character at a time. It upper-cases that character and accepts it when it
    ''' falls between A and Z, or when it falls between 0 and 9, using VB string comparison.
    ''' </summary>
    Public Function IsAlphanumeric(ByVal text As String) As Boolean
        If (text.ToUpper >= "A" And text.ToUpper <= "Z") Or (text >= "0" And text <= "9") Then
            Return True
        Else
            Return False
        End If
    End Function

#End Region

#Region " Various relevancies "

#Region " A-Z "

    ''' <summary>
    ''' Looks up index entries whose IndexEntry starts with the cleaned text and shows the LIEntry
    ''' items they belong to.
    ''' </summary>
    Private Sub btnAZ_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAZ.Click
        If CantOverwrite() Then Exit Sub

        'Ensure no garbage something entered
        If Trim(txtSearch.Text) = "" Then
            MessageBox.Show("You must enter some text to look up.", _
             "No look up text", MessageBoxButtons.OK, MessageBoxIcon.Error)
            txtSearch.Focus()
            Exit Sub
        End If

        'Remove undercores and other punctuation from search text
        Dim i As Integer
        Dim SimpleSearchText As String = ""
        For i = 0 To Len(txtSearch.Text) - 1
            ' Keeps only spaces, letters and digits. Unlike the text search, it drops hyphens in
            ' every position.
            If txtSearch.Text.Substring(i, 1) = " " Or _
                (UCase(txtSearch.Text.Substring(i, 1)) >= "A" And UCase(txtSearch.Text.Substring(i, 1)) <= "Z") Or _
                (txtSearch.Text.Substring(i, 1) >= "0" And txtSearch.Text.Substring(i, 1) <= "9") Then
                SimpleSearchText = SimpleSearchText & txtSearch.Text.Substring(i, 1)
            End If
        Next
        SimpleSearchText = Trim(SimpleSearchText)
        txtSearch.Text = SimpleSearchText

        If SimpleSearchText = "" Then
            MessageBox.Show("After removing punctuation, there is no text to look up.", _
             "No look up text", MessageBoxButtons.OK, MessageBoxIcon.Error)
            txtSearch.Focus()
            Exit Sub
        End If

        DisableStuff()

        'Try to execute search
        Dim strSQL As String

        'Try to execute search
        Try
            strSQL = "Select LIIndexEntry.ItemId FROM LIIndexEntry "
            strSQL = strSQL & "INNER JOIN LIEntry ON LIIndexEntry.ItemId = LIEntry.ItemId "
            ' A prefix match on the index text. After cleaning, the text holds only letters,
            ' digits and spaces.
            strSQL = strSQL & "WHERE [IndexEntry] Like '" & SimpleSearchText & "%' "
            ' Both orderings use LIEntry columns, so rows for the same item are sorted by that
            ' item's Popularity and title.
            If rbLatestFirst.Checked Then
                strSQL = strSQL & "ORDER BY [Popularity],[WhenLastChanged] Desc, [ItemTitle]"
            Else
                strSQL = strSQL & "ORDER BY [Popularity],[ItemTitle]"
            End If

            database.ExecuteToResults(strSQL)
        Catch ex As Exception
            MessageBox.Show("Problem executing search: " & database.CommandText & vbCrLf & "problem is: " & ex.Message, _
                   "Search problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ReenableStuff()
            Exit Sub
        End Try

        'Check something was found
        If Not database.HasRows Then
            MessageBox.Show("There are no database entries matching the search text you entered.", _
                   "No matches", MessageBoxButtons.OK, MessageBoxIcon.Information)
            database.CloseResults()
            ReenableStuff()
            Exit Sub
        End If

        'Clear search results
        SearchResults.Clear()
        Dim ItemIdOrdinal As Integer = database.GetOrdinal("ItemId")

        'Loop through search results, adding releveant detail to collection, avoiding duplicates
        Dim LastItemId As Integer = 0
        ' Adds an id only when it differs from the id on the row just before, which removes
        ' repeats for an item matched by several index entries and returned next to each other.
        While database.Read
            If LastItemId <> database.GetInt32(ItemIdOrdinal) Then
                LastItemId = database.GetInt32(ItemIdOrdinal)
                SearchResults.Add(database.GetInt32(ItemIdOrdinal))
            End If
        End While

        'Close connection
        database.CloseResults()

        'Read data into member variable
        DatabaseEntry = Nothing
        DatabaseEntry = New LIEntry(SearchResults.CurrentItemId, database)

        'Display entry on screen
        BindScreenFields()
        ShowScreen()

        ReenableStuff()

    End Sub

#End Region

#Region " Recently changed "

    ''' <summary>
    ''' Lists entries last changed strictly before the entered date, oldest change first.
    ''' </summary>
    Private Sub btnChange_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChange.Click
        If CantOverwrite() Then Exit Sub

        'Ensure user enters date
        If Trim(txtSearch.Text) = "" Then
            MessageBox.Show("You must enter a date so the system can find items changed before that date", _
                    "No date entered", MessageBoxButtons.OK, MessageBoxIcon.Error)
            txtSearch.Focus()
            Exit Sub
        End If

        'Ensure user enters date
        If Not IsDate(txtSearch.Text) Then
            MessageBox.Show("The date you entered is invalid", _
                    "Invalid date", MessageBoxButtons.OK, MessageBoxIcon.Error)
            txtSearch.Focus()
            Exit Sub
        End If

        'Standardise text
        txtSearch.Text = CDate(txtSearch.Text).ToString("d MMMM yyyy")

        DisableStuff()

        'Try to execute search
        Dim strSQL As String
        Try
            strSQL = "Select ItemId FROM LIEntry "
            ' The box already holds the date formatted in the current culture. It is parsed again
            ' and written as day, full English month name and four-digit year between # signs, so
            ' the query text does not depend on the machine's regional settings.
            strSQL = strSQL & "WHERE [WhenLastChanged] < #" & CDate(txtSearch.Text).ToString("d MMMM yyyy", System.Globalization.CultureInfo.InvariantCulture) & "# "
            ' Ascending order puts the entries changed longest ago first.
            strSQL = strSQL & "ORDER BY [WhenLastChanged]"
            database.ExecuteToResults(strSQL)
        Catch ex As Exception
            MessageBox.Show("Problem executing search: " & database.CommandText & vbCrLf & "problem is: " & ex.Message, _
                   "Search problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ReenableStuff()
            Exit Sub
        End Try

        'Check something was found
        If Not database.HasRows Then
            MessageBox.Show("There are no database entries changed before the date you specified.", _
                   "No matches", MessageBoxButtons.OK, MessageBoxIcon.Information)
            database.CloseResults()
            ReenableStuff()
            Exit Sub
        End If

        'Clear search results
        SearchResults.Clear()
        Dim ItemIdOrdinal As Integer = database.GetOrdinal("ItemId")

        'Loop through search results, adding releveant detail to collection
        While database.Read
            SearchResults.Add(database.GetInt32(ItemIdOrdinal))
        End While

        'Close connection
        database.CloseResults()

        'Read data into member variable
        DatabaseEntry = Nothing
        DatabaseEntry = New LIEntry(SearchResults.CurrentItemId, database)

        'Display entry on screen
        BindScreenFields()
        ShowScreen()

        ReenableStuff()
    End Sub

#End Region

#Region " Need review "

    ''' <summary>
    ''' Lists entries whose ReviewDate is on or before the entered date, earliest review date first.
    ''' The date is standardised and written into the query as in the other date searches.
    ''' </summary>
    Private Sub btnReview_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReview.Click
        If CantOverwrite() Then Exit Sub

        'Ensure user enters date
        If Trim(txtSearch.Text) = "" Then
            MessageBox.Show("You must enter a date so the system can find items due for review on or before that date", _
                    "No date entered", MessageBoxButtons.OK, MessageBoxIcon.Error)
            txtSearch.Focus()
            Exit Sub
        End If

        'Ensure user enters date
        If Not IsDate(txtSearch.Text) Then
            MessageBox.Show("The date you entered is invalid", _
                    "Invalid date", MessageBoxButtons.OK, MessageBoxIcon.Error)
            txtSearch.Focus()
            Exit Sub
        End If

        'Standardise text
        txtSearch.Text = CDate(txtSearch.Text).ToString("d MMMM yyyy")

        DisableStuff()

        'Try to execute search
        Dim strSQL As String
        Try
            strSQL = "Select ItemId FROM LIEntry "
            ' Uses <= so that items due on the entered date itself are included.
            strSQL = strSQL & "WHERE [ReviewDate] <= #" & CDate(txtSearch.Text).ToString("d MMMM yyyy", System.Globalization.CultureInfo.InvariantCulture) & "# "
            strSQL = strSQL & "ORDER BY [ReviewDate]"
            database.ExecuteToResults(strSQL)
        Catch ex As Exception
            MessageBox.Show("Problem executing search: " & database.CommandText & vbCrLf & "problem is: " & ex.Message, _
                   "Search problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ReenableStuff()
            Exit Sub
        End Try

        'Check something was found
        If Not database.HasRows Then
            MessageBox.Show("There are no database entries due for review on or before the date you specified.", _
                   "No matches", MessageBoxButtons.OK, MessageBoxIcon.Information)
            database.CloseResults()
            ReenableStuff()
            Exit Sub
        End If

        'Clear search results
        SearchResults.Clear()
        Dim ItemIdOrdinal As Integer = database.GetOrdinal("ItemId")

        'Loop through search results, adding releveant detail to collection
        While database.Read
            SearchResults.Add(database.GetInt32(ItemIdOrdinal))
        End While

        'Close connection
        database.CloseResults()

        'Read data into member variable
        DatabaseEntry = Nothing
        DatabaseEntry = New LIEntry(SearchResults.CurrentItemId, database)

        'Display entry on screen
        BindScreenFields()
        ShowScreen()

        ReenableStuff()
    End Sub

#End Region

#Region " Recently added "

    ''' <summary>
    ''' Lists entries whose WhenLastChanged is on or after the entered date, oldest first.
    ''' </summary>
    Private Sub btnRecent_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRecent.Click
        If CantOverwrite() Then Exit Sub

        'Ensure user enters date
        If Trim(txtSearch.Text) = "" Then
            MessageBox.Show("You must enter a date so the system can find items changed after that date", _
                    "No date entered", MessageBoxButtons.OK, MessageBoxIcon.Error)
            txtSearch.Focus()
            Exit Sub
        End If

        'Ensure user enters date
        If Not IsDate(txtSearch.Text) Then
            MessageBox.Show("The date you entered is invalid", _
                    "Invalid date", MessageBoxButtons.OK, MessageBoxIcon.Error)
            txtSearch.Focus()
            Exit Sub
        End If

        'Standardise text
        txtSearch.Text = CDate(txtSearch.Text).ToString("d MMMM yyyy")

        DisableStuff()

        'Try to execute search
        Dim strSQL As String
        Try
            strSQL = "Select ItemId FROM LIEntry "
            ' Uses >= so that changes made on the entered date itself are included, which the
            ' before-date search with < excludes.
            strSQL = strSQL & "WHERE [WhenLastChanged] >= #" & CDate(txtSearch.Text).ToString("d MMMM yyyy", System.Globalization.CultureInfo.InvariantCulture) & "# "
            strSQL = strSQL & "ORDER BY [WhenLastChanged]"
            database.ExecuteToResults(strSQL)
        Catch ex As Exception
            MessageBox.Show("Problem executing search: " & database.CommandText & vbCrLf & "problem is: " & ex.Message, _
                   "Search problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ReenableStuff()
            Exit Sub
        End Try

        'Check something was found
        If Not database.HasRows Then
            MessageBox.Show("There are no database entries that changed on or after the date you specified.", _
                   "No matches", MessageBoxButtons.OK, MessageBoxIcon.Information)
            database.CloseResults()
            ReenableStuff()
            Exit Sub
        End If

        'Clear search results
        SearchResults.Clear()
        Dim ItemIdOrdinal As Integer = database.GetOrdinal("ItemId")

        'Loop through search results, adding releveant detail to collection
        While database.Read
            SearchResults.Add(database.GetInt32(ItemIdOrdinal))
        End While

        'Close connection
        database.CloseResults()

        'Read data into member variable
        DatabaseEntry = Nothing
        DatabaseEntry = New LIEntry(SearchResults.CurrentItemId, database)

        'Display entry on screen
        BindScreenFields()
        ShowScreen()

        ReenableStuff()
    End Sub

#End Region

#Region " Delete "

    ''' <summary>
    ''' After a Yes confirmation, deletes the displayed entry from the database, removes it from
    ''' SearchResults, then shows the entry that becomes current, or hides the screen when none
    ''' remain.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        ' A key of 0 is treated as having no stored entry to delete.
        If CInt(DatabaseEntry.DataKeyField) = 0 Then Exit Sub

        'Confirm with user
        If MessageBox.Show("Are you sure you want to delete the current item from the database?", _
                       "Are you sure?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) _
                       <> Windows.Forms.DialogResult.Yes Then
            Exit Sub
        End If

        DatabaseEntry.Delete(database)

        ' The entry is deleted from the database before it is removed from the result list. The
        ' next entry is then loaded from whatever id SearchResults makes current.
        SearchResults.DeleteCurrent()
        If SearchResults.NumberOfResults = 0 Then
            'Nothing left in list, so clear stuff
            HideScreen()
        Else
            'Read data into member variable
            DatabaseEntry = Nothing
            DatabaseEntry = New LIEntry(SearchResults.CurrentItemId, database)

            'Display entry on screen
            BindScreenFields()
            ShowScreen()
        End If
    End Sub

#End Region

#End Region

#Region " Catch abortive error "

    ''' <summary>
    ''' Has the ThreadExceptionEventHandler signature and passes the exception to ErrorHandler.
    ''' </summary>
    Private Sub HandleThreadException(ByVal Sender As Object, ByVal e As ThreadExceptionEventArgs)
        ErrorHandler(e.Exception)
    End Sub

    ''' <summary>
    ''' Has the UnhandledExceptionEventHandler signature. ExceptionObject is cast to Exception
    ''' before it is passed to ErrorHandler.
    ''' </summary>
    Private Sub HandleUnhandledException(ByVal Sender As Object, ByVal SuppliedException As UnhandledExceptionEventArgs)
        ErrorHandler(CType(SuppliedException.ExceptionObject, Exception))
    End Sub

    ''' <summary>
    ''' Appends the message, source and stack trace to an error log, tells the user where the log
    ''' is, then ends the program. If writing the log fails, the message box shows both errors
    ''' instead.
    ''' </summary>
    Private Sub ErrorHandler(ByVal e As Exception)
        Dim ErrorDescription As String = e.Message

        Try
            'Get location of error log
            Dim LogFileName As String = ""
            ' When the user directory is the program folder, the log goes next to the executable.
            ' Otherwise it goes in the user's Personal folder.
            If userDirectory = Application.StartupPath Then
                LogFileName = Application.StartupPath & "\SOLNETIXError.log"
            Else
                LogFileName = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\SOLNETIXError.log"
            End If

            'Log the error in error file 
            Dim logfs As New FileStream(LogFileName, FileMode.Append)
            ' FileMode.Append creates the file if it is missing and adds to it otherwise. The text
            ' is written as ASCII.
            Dim logsw As New StreamWriter(logfs, System.Text.Encoding.ASCII)
            logsw.WriteLine("=========================================================================================")
            logsw.WriteLine("Please send this file to errors@support.example")
            logsw.WriteLine("Thank you for your assistance and our apology")
            logsw.WriteLine("for the inconvenience.")
            logsw.WriteLine("")
            logsw.WriteLine("Error encountered at " & Format(Now, "d MMMM yyyy HH:mm"))
            logsw.WriteLine("")
            logsw.WriteLine("Local Information Database Maintenance version: " & versionNumber)
            logsw.WriteLine("")
            logsw.WriteLine("Error was:")
            logsw.WriteLine("  " & ErrorDescription)
            logsw.WriteLine("")
            logsw.WriteLine("Error was in object: " & e.Source)
            logsw.WriteLine("")
            logsw.WriteLine("Stack trace follows:")
            logsw.WriteLine(e.StackTrace)
            logsw.WriteLine("")
            logsw.WriteLine("")
            logsw.Close()

            MessageBox.Show("We are sorry, but an unexpected problem has occurred in the Local Information Database Maintenance program." & _
                "" & vbCrLf & vbCrLf & "" & _
                "Details of the problem have been written to file:" & vbCrLf & LogFileName & "" & _
                "." & vbCrLf & vbCrLf & _
                "It would help us understand and correct the problem if you could send a copy of" & vbCrLf & _
                "this file to us at Email address errors@support.example" & vbCrLf & vbCrLf & _
                "The database will close when you click 'OK'.", _
                "Unexpected Problem", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Catch e2 As Exception
            MessageBox.Show("We are sorry, but an unexpected problem has occurred in the Local Information Database Maintenance program." & _
                "" & vbCrLf & vbCrLf & "" & _
                "Unfortunately we have also been unable to log the error." & vbCrLf & vbCrLf & _
                "It would help us understand and correct the problem if you could Email us at errors@support.example with this detail:" & vbCrLf & vbCrLf & _
                "Original error:" & vbCrLf & ErrorDescription & vbCrLf & _
                "Logging error:" & vbCrLf & e2.Message & _
                "" & vbCrLf & vbCrLf & _
                "The database will close when you click 'OK'.", _
                "Unexpected Problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs whether or not logging and the message box succeeded, so every fatal error ends
            ' the application.
            Application.Exit()
        End Try
    End Sub

#End Region

#Region " Exit routine "

    ''' <summary>
    ''' Set once the close is decided. Mono's Application.Exit, unlike .NET's, raises Closing again
    ''' when it is called from this handler, and that nested call must do nothing.
    ''' </summary>
    Private exiting As Boolean = False

    ''' <summary>
    ''' Lets CantOverwrite veto the close. Otherwise it saves window settings and control data,
    ''' closes the database and exits.
    ''' </summary>
    Private Sub Main_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If exiting Then Exit Sub
        'Do they want to save their work?
        If CantOverwrite() Then
            ' Setting Cancel keeps the form open when CantOverwrite returns True.
            e.Cancel = True
            Exit Sub
        End If

        'If not shared version, save control data contained in memory
        SaveWindowSettings()
        ' Control data is saved to the user directory when it differs from the program folder.
        ' Otherwise the shared copy in the program folder is saved.
        If userDirectory <> Application.StartupPath Then
            xmlUserControlData.Save(userDirectory & "\LIMaintenance.xml")
        Else
            xmlControlData.Save(Application.StartupPath & "\LIMaintenance.xml")
        End If

        'Shutdown
        Try
            ' Errors from closing the database are ignored so that shutdown always continues.
            database.Close()
        Catch e2 As Exception
            'Just in case 
        End Try
        ' The flag is set before Application.Exit, so that a Closing event raised again during
        ' Exit returns at once.
        exiting = True
        Application.Exit()
        Exit Sub
    End Sub

#End Region

End Class
