Imports ValvaRio
Imports Xunit

''' <summary>
''' Each test opens its own database copy through OpenCopy inside Dialogs.OnOwnThread, so
''' CurrentUser starts as TESTER and the stop list holds only "the" and "and"; answers.AllText is
''' where the tests look for the messages shown.
''' </summary>
Public Class EntryTests

    ''' <summary>
    ''' Joins the position label and the title with a blank, as in "1 of 2 Recycling collections",
    ''' so one assertion checks both the place in the results and the entry on screen.
    ''' </summary>
    Private Shared Function Shown(form As Main) As String
        Return TextOf(form, "labPosition") & " " & TextOf(form, "txtItemTitle")
    End Function

    ''' <summary>
    ''' Types the value into the search box before clicking, so every search button used here reads
    ''' the same box; the result is read back through Shown.
    ''' </summary>
    Private Shared Function Search(form As Main, button As String, value As String) As String
        Enter(form, "txtSearch", value)
        Click(form, button)
        Return Shown(form)
    End Function

    ''' <summary>
    ''' Reads the IndexEntries bound to the alternate-index grid and joins their texts in list
    ''' order, so the assertions check order as well as content.
    ''' </summary>
    Private Shared Function Indexes(form As Main) As String
        Dim entries As IndexEntries = CType(Dialogs.Find(Of DataGrid)(form, "gridAltIndexes").DataSource, IndexEntries)
        Return String.Join(" ", entries.Cast(Of IndexEntry).Select(Function(e) e.Text))
    End Function

    <Fact>
    Public Sub OnlyAMaintenanceUserWithTheRightPasswordLogsIn()
        Dialogs.OnOwnThread(
            Sub()
                OpenCopy()
                database.ExecuteDirect("INSERT INTO LIUser (UserId, Password) VALUES ('EDITOR', 'secret')")
                ' OpenCopy sets CurrentUser to TESTER; clearing it lets the Null check after the
                ' wrong password show that a failed login sets nothing.
                CurrentUser = Nothing
                Using answers As New Dialogs()
                    Dim login As New User
                    login.Show()
                    Enter(login, "txtUserId", "editor")
                    Enter(login, "txtPassword", "wrong")
                    login.ValidateChildren()
                    Click(login, "btnOK")
                    Assert.Contains("Invalid user id and password.  Please try again.", answers.AllText)
                    Assert.Null(CurrentUser)
                    Enter(login, "txtPassword", "secret")
                    Click(login, "btnOK")
                    Assert.Equal(DialogResult.OK, login.DialogResult)
                    ' The id was typed as "editor" yet matches the stored EDITOR, and CurrentUser
                    ' takes the stored form.
                    Assert.Equal("EDITOR", CurrentUser)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub SearchesFindEntriesAndStepThroughThem()
        Dialogs.OnOwnThread(
            Sub()
                OpenCopy()
                AddEntry("Bus passes for older people", "BUS01")
                ' Saved with the same call AddEntry makes, because AddEntry cannot set a review
                ' date or high popularity.
                Dim recycling As New LIEntry With {.Title = "Recycling collections", .Reference = "REC02", .ReviewDate = "1 March 2020", .HighPopularity = True}
                recycling.Save(database, CurrentUser, stopListItems, numberOfStopListItems)
                Dim library As Integer = AddEntry("Library opening hours", "LIB03")
                Using answers As New Dialogs(), form As Main = ShowMain()
                    Click(form, "btnNew")
                    Click(form, "btnCancel")
                    ' "o" is in all three titles and "-hours" drops Library opening hours, leaving
                    ' two; Recycling, the only entry marked HighPopularity, is shown first.
                    Assert.Equal("1 of 2 Recycling collections", Search(form, "btnSearch", "o, -hours"))
                    ' Frames folded while hidden come back folded (Mono keeps no window 0 high).
                    Application.DoEvents()
                    Assert.Equal(1, Dialogs.Find(Of Control)(form, "tframeDocLinks").Height)
                    ' Next moves to place 2 of 2 and previous goes back to 1.
                    Click(form, "ibNext")
                    Assert.Equal("2 of 2 Bus passes for older people", Shown(form))
                    Click(form, "ibPrev")
                    Assert.Equal("1 of 2 Recycling collections", Shown(form))
                    ' "Recycling" holds "li" inside the word, yet only Library is found, so this
                    ' search does not match inside a word.
                    Assert.Equal("1 of 1 Library opening hours", Search(form, "btnAZ", "li"))
                    ' Only Recycling has a review date, 1 March 2020, which falls before the date
                    ' given.
                    Assert.Equal("1 of 1 Recycling collections", Search(form, "btnReview", "1 January 2021"))
                    ' All three entries were saved today, before tomorrow; only the count is
                    ' checked, not which entry comes first.
                    Assert.StartsWith("1 of 3 ", Search(form, "btnChange", Now.AddDays(1).ToString("d MMMM yyyy")))
                    Assert.StartsWith("1 of 3 ", Search(form, "btnRecent", Now.ToString("d MMMM yyyy")))
                    Assert.Equal("1 of 1 Library opening hours", Search(form, "btnDBId", library.ToString))
                    ' The lower-case "rec" still finds the reference REC02.
                    Assert.Equal("1 of 1 Recycling collections", Search(form, "btnLIRef", "rec"))
                    ' None of the searches above may show a message.
                    Assert.Equal("", answers.AllText)
                    ' Only punctuation leaves nothing to look up, and a reference past the integer range is refused.
                    Search(form, "btnAZ", "%%")
                    Search(form, "btnDBId", "99999999999")
                    Assert.Contains("there is no text to look up", answers.AllText)
                    Assert.Contains("Datatabase references are positive numbers", answers.AllText)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub ANewEntryIsSavedWithItsIndexesAndLinks()
        Dialogs.OnOwnThread(
            Sub()
                OpenCopy()
                Using answers As New Dialogs(), form As Main = ShowMain()
                    Click(form, "btnNew")
                    Assert.False(Dialogs.Find(Of Button)(form, "btnSave").Enabled)
                    Enter(form, "txtItemTitle", "The bins and the boxes")
                    Enter(form, "txtItemText", "Emptied <b>weekly</b>")
                    form.ValidateChildren()
                    Assert.True(Dialogs.Find(Of Button)(form, "btnSave").Enabled)
                    ' Index entries and links are added straight to the lists bound to the grids,
                    ' then saved with the entry.
                    CType(Dialogs.Find(Of DataGrid)(form, "gridAltIndexes").DataSource, IndexEntries).Add(New IndexEntry With {.Text = "recycling"})
                    CType(Dialogs.Find(Of DataGrid)(form, "gridWebLinks").DataSource, WebLinks).Add(New WebLink With {.Address = "SOLNETIX1", .AddressDescription = "Itself"})
                    CType(Dialogs.Find(Of DataGrid)(form, "gridDocumentLinks").DataSource, DocumentLinks).Add(New DocumentLink With {.Address = "/srv/leaflet.pdf", .AddressDescription = "Leaflet"})
                    Click(form, "btnSave")
                    Assert.Equal("", answers.AllText)
                    ' The saved entry becomes the only search result.
                    Assert.Equal("1 of 1", TextOf(form, "labPosition"))
                    Assert.True(Dialogs.Find(Of Button)(form, "btnDelete").Enabled)
                End Using
                ' The title "The bins and the boxes" loses the stop words "the" and "and", leaving
                ' bins and boxes, and the index entry adds recycling; the text "Emptied weekly"
                ' adds nothing, and the terms come out lower-case in alphabetical order.
                Assert.Equal("bins boxes recycling", Texts("Select SearchTerms From LIEntry"))
                ' The title itself is stored as the first index entry, ahead of the one added in
                ' the grid.
                Assert.Equal("The bins and the boxes recycling", Texts("Select IndexEntry From LIIndexEntry Order By IndexId"))
                Assert.Equal("SOLNETIX1 /srv/leaflet.pdf", Texts("Select Address From LILink Order By WebLink, Address"))
            End Sub)
    End Sub

    <Fact>
    Public Sub AnEntryIsChangedAndDeleted()
        Dialogs.OnOwnThread(
            Sub()
                OpenCopy()
                Dim id As Integer = AddEntry("Library hours", "LIB03")
                ' DialogResult.Yes supplies the answer to the delete confirmation checked below.
                Using answers As New Dialogs(DialogResult.Yes), form As Main = ShowMain()
                    Search(form, "btnDBId", id.ToString)
                    ' Every bound control writes its value back; the same values change nothing.
                    form.ValidateChildren()
                    Assert.False(Dialogs.Find(Of Button)(form, "btnCancel").Enabled)
                    Enter(form, "txtItemTitle", "Library opening hours")
                    form.ValidateChildren()
                    Click(form, "btnSave")
                    ' The terms of the new title are stored sorted, not in title order, and
                    ' replace the old ones.
                    Assert.Equal("hours library opening", Texts("Select SearchTerms From LIEntry Where ItemId = " & id))
                    ' The old title's index entry is replaced, not kept beside the new one.
                    Assert.Equal("Library opening hours", Texts("Select IndexEntry From LIIndexEntry Where ItemId = " & id))
                    Click(form, "btnDelete")
                    Assert.Contains("Are you sure you want to delete", answers.AllText)
                    ' With its entry deleted, the edit panel is hidden.
                    Assert.False(Dialogs.Find(Of Panel)(form, "panelItem").Visible)
                End Using
                ' Deleting removes the entry row and its index entries alike.
                Assert.Equal("", Texts("Select ItemTitle From LIEntry"))
                Assert.Equal("", Texts("Select IndexEntry From LIIndexEntry"))
            End Sub)
    End Sub

    <Fact>
    Public Sub TheTextMenuAndTheSuggestionsAddIndexEntries()
        Dialogs.OnOwnThread(
            Sub()
                OpenCopy()
                Dim id As Integer = AddEntry("Recycling", "", "Bins are emptied every week. Depot at 7 Mill Road, open 2024.")
                ' Passed to Dialogs, this ticks every suggestion and saves when the suggestions
                ' form opens after btnIndex.
                Dim takeAll As New Action(Of Form)(Sub(f)
                                                       Click(f, "btnSelectAll")
                                                       Click(f, "btnSave")
                                                   End Sub)
                Using answers As New Dialogs(takeAll), form As Main = ShowMain()
                    Search(form, "btnDBId", id.ToString)
                    Dim text As TextBox = Dialogs.Find(Of TextBox)(form, "txtItemText")
                    text.Select(text.Text.IndexOf("open 2024"), "open 2024".Length)
                    ' The fifth item of the text box's menu adds the selected text as an index
                    ' entry.
                    text.ContextMenu.MenuItems(4).PerformClick()
                    ' The grid shows only alternate entries, so the title, stored as an index
                    ' entry on save, is not in it.
                    Assert.Equal("open 2024", Indexes(form))
                    Click(form, "btnIndex")
                    ' The suggestions come from the text, lower-case and sorted after the entry
                    ' already there; the numbers 7 and 2024 and the word open are not among them.
                    Assert.Equal("open 2024 are at bins depot emptied every mill road week", Indexes(form))
                End Using
            End Sub)
    End Sub

End Class
