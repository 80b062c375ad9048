' Gives the item text box a context menu for editing and for turning selected text into index
' entries, and shows a version popup. Single-word indexing lowercases the selection and keeps only
' letters and digits outside HTML tags. It then passes the result through GetIndexableWords, which
' filters it against the stop list, the other selected words, and the title and entries already
' indexed. Each surviving word is added to DatabaseEntry.IndexEntries. Phrase indexing skips that
' filter and adds the cleaned selection as one entry, while whole-text indexing hands off to
' btnIndex_Click.
Imports System.IO

Partial Public Class Main
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Double-clicking the version label reports the version, the database connection string, and
    ''' the settings file paths under the program folder and the user directory.
    ''' </summary>
    Private Sub labVersion_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles labVersion.DoubleClick
        MessageBox.Show("Version number is: " & versionNumber & _
                    Environment.NewLine & Environment.NewLine & _
                    "Connection is: " & database.ConnectionString & _
                    Environment.NewLine & Environment.NewLine & _
                    "Program settings from: " & Path.Combine(Application.StartupPath, "LIMaintenance.xml") & Environment.NewLine & Environment.NewLine & _
                    "User settings from: " & Path.Combine(userDirectory, "LIMaintenance.xml"), _
                    "WELTENOR NORVOVEX Local Information System Maintenance Program", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    ''' <summary>
    ''' Builds seven items, each wired to a handler below, and attaches the menu to txtItemText
    ''' only, so the menu exists there only once this has run.
    ''' </summary>
    Private Sub AddContextMenu()
        Dim menu As New ContextMenu()
        Dim menuItem As MenuItem

        menuItem = New MenuItem("Cut")
        AddHandler menuItem.Click, AddressOf OnMenuItemCut
        menu.MenuItems.Add(menuItem)

        menuItem = New MenuItem("Copy")
        AddHandler menuItem.Click, AddressOf OnMenuItemCopy
        menu.MenuItems.Add(menuItem)

        menuItem = New MenuItem("Paste")
        AddHandler menuItem.Click, AddressOf OnMenuItemPaste
        menu.MenuItems.Add(menuItem)

        menuItem = New MenuItem("Undo")
        AddHandler menuItem.Click, AddressOf OnMenuItemUndo
        menu.MenuItems.Add(menuItem)

        menuItem = New MenuItem("Index selected text")
        AddHandler menuItem.Click, AddressOf onMenuItemAdd2Index
        menu.MenuItems.Add(menuItem)

        menuItem = New MenuItem("Index selected phrase")
        AddHandler menuItem.Click, AddressOf onMenuItemIndexPhrase
        menu.MenuItems.Add(menuItem)

        menuItem = New MenuItem("Index all the text")
        AddHandler menuItem.Click, AddressOf onMenuIndex
        menu.MenuItems.Add(menuItem)

        txtItemText.ContextMenu = menu
    End Sub
    Private Sub OnMenuItemCut(ByVal sender As Object, ByVal e As System.EventArgs)
        txtItemText.Cut()
    End Sub
    Private Sub OnMenuItemCopy(ByVal sender As Object, ByVal e As System.EventArgs)
        txtItemText.Copy()
    End Sub
    Private Sub OnMenuItemPaste(ByVal sender As Object, ByVal e As System.EventArgs)
        txtItemText.Paste()
    End Sub
    Private Sub OnMenuItemUndo(ByVal sender As Object, ByVal e As System.EventArgs)
        txtItemText.Undo()
    End Sub
    Private Sub onMenuItemAdd2Index(ByVal sender As Object, ByVal e As System.EventArgs)
        If txtItemText.SelectionLength = 0 Then
            MessageBox.Show("You have not selected any text to index", "No text selected", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        Dim GoodWords(-1), mychar, words As String
        words = String.Empty
        Dim jj As Integer
        Dim InsideTag As Boolean = False
        Dim OneIndexEntry As IndexEntry
        ' Each selected character is lowercased and either appended or replaced by a space, so
        ' tags and punctuation become word breaks; for example, "ab</b>cd" becomes "ab    cd".
        For jj = 0 To txtItemText.SelectedText.Length - 1
            mychar = txtItemText.SelectedText.Substring(jj, 1).ToLower
            If mychar = "<" Then
                InsideTag = True
                words = words & " "
            ElseIf mychar = ">" Then
                ' A ">" outside a tag means the selection began partway through a tag, so the text
                ' gathered so far is thrown away; "b>word" yields only "word".
                If Not InsideTag Then
                    words = String.Empty
                End If
                InsideTag = False
                words = words & " "
            ElseIf Not InsideTag AndAlso (((mychar >= "a") And (mychar <= "z")) Or ((mychar >= "0") And (mychar <= "9"))) Then
                words = words & mychar
            Else
                words = words & " "
            End If
        Next
        ' The result is either String.Empty or a list of words each preceded by a space.
        words = GetIndexableWords(words)
        If words = String.Empty Then
            MessageBox.Show("The word(s) you have selected are not indexable" & Environment.NewLine & _
                            "having removed non-alphabetic characters, " & Environment.NewLine & _
                            "single-character words, noise words and words that " & _
                            "are already indexed (including the title)", _
                            "No indexable words delected", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        txtItemTitle.Focus()
        ' The leading space produces an empty first element, which the check below skips.
        GoodWords = words.Split(Chr(32))
        For Each OneWord As String In GoodWords
            If Not OneWord = String.Empty Then
                OneIndexEntry = New IndexEntry
                OneIndexEntry.Text = OneWord
                DatabaseEntry.IndexEntries.Add(OneIndexEntry)
            End If
        Next
        txtItemText.Focus()
    End Sub
    Private Sub onMenuItemIndexPhrase(ByVal sender As Object, ByVal e As System.EventArgs)
        If txtItemText.SelectionLength = 0 Then
            MessageBox.Show("You have not selected any text to index", "No text selected", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        ' Tags are refused outright here rather than stripped, because the selection becomes one
        ' entry and tag text would end up inside it.
        If (txtItemText.SelectedText.IndexOf("<") >= 0) OrElse (txtItemText.SelectedText.IndexOf(">") >= 0) Then
            MessageBox.Show("You have selected text containing HTML tags.  Please select just the phrase you want to index.", "HTML in selection", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        Dim mychar, words As String
        words = String.Empty
        Dim jj As Integer
        Dim OneIndexEntry As IndexEntry
        For jj = 0 To txtItemText.SelectedText.Length - 1
            mychar = txtItemText.SelectedText.Substring(jj, 1).ToLower
            ' As in single-word indexing, digits are kept; unlike it, no stop-list, prefix or length
            ' check is applied.
            If ((mychar >= "a") And (mychar <= "z")) Or _
                        ((mychar >= "0") And (mychar <= "9")) Then
                words = words & mychar
            Else
                words = words & " "
            End If
        Next
        ' Repeated replacement is needed because a single pass only halves a run of spaces; the
        ' loop continues until no double space remains.
        While (words.IndexOf("  ") >= 0)
            words = words.Replace("  ", " ")
        End While
        words = words.Trim
        If words = String.Empty Then
            MessageBox.Show("Having removed punctuation, you have not selected any text to index", "No text selected", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        txtItemTitle.Focus()
        OneIndexEntry = New IndexEntry
        ' The phrase is added as it is, with no stop-list, prefix, length or duplicate check
        ' against existing entries.
        OneIndexEntry.Text = words
        DatabaseEntry.IndexEntries.Add(OneIndexEntry)
        txtItemText.Focus()
    End Sub
    Private Sub onMenuIndex(ByVal sender As Object, ByVal e As System.EventArgs)
        txtItemTitle.Focus()
        ' The caller's sender and e are passed straight through, and the selection is cleared
        ' afterwards.
        btnIndex_Click(sender, e)
        txtItemText.Focus()
        txtItemText.SelectionLength = 0
    End Sub
    ''' <summary>
    ''' Expects lowercase, space-separated words and removes the ones not worth indexing. It returns
    ''' String.Empty when none survive, and otherwise each kept word preceded by a space.
    ''' </summary>
    Private Function GetIndexableWords(ByVal words As String) As String

        While (words.IndexOf("  ") >= 0)
            words = words.Replace("  ", " ")
        End While
        Dim trimmedWords As String
        trimmedWords = words.Trim
        Dim listOfWords() As String, i1, i2 As Integer, newIndexString As String
        listOfWords = trimmedWords.Split(Chr(32))
        ' A word equal to any lowercased stop-list item is blanked in place, so array positions
        ' stay aligned for the loops below.
        If numberOfStopListItems > 0 Then
            For Each word As String In stopListItems
                For i1 = 0 To listOfWords.Length - 1
                    If word.ToLower = listOfWords(i1) Then
                        listOfWords(i1) = String.Empty
                    End If
                Next
            Next
        End If
        'check if any of the unstopped words start with any other.
        For i1 = 0 To listOfWords.Length - 2
            ' Of two words where one starts with the other, only the longer survives, and exact
            ' duplicates collapse to the last copy. For example, "fire firemen fire" reduces to
            ' "firemen".
            If Not (listOfWords(i1) = String.Empty) Then
                For i2 = i1 + 1 To listOfWords.Length - 1
                    If listOfWords(i1).StartsWith(listOfWords(i2)) Then
                        listOfWords(i2) = String.Empty
                    ElseIf listOfWords(i2).StartsWith(listOfWords(i1)) Then
                        listOfWords(i1) = String.Empty
                    End If
                Next
            End If
        Next
        'build a string of words and words already in index to check if any of the words 
        'are themselves the start of already indexed words and remove if so
        newIndexString = txtItemTitle.Text
        ' The title and existing entries are split only on spaces, so their words keep any
        ' punctuation and case until the lowercasing below.
        For Each OneIndexEntry As IndexEntry In DatabaseEntry.IndexEntries
            newIndexString &= " " & OneIndexEntry.Text
        Next
        For Each word As String In newIndexString.Split(Chr(32))
            For i1 = 0 To listOfWords.Length - 1
                ' A candidate is dropped when any title or entry word starts with it. For example,
                ' title "Fire Safety" removes "fire" and "safe" but not "firemen", and blanks
                ' already removed stay blank.
                If word.ToLower.StartsWith(listOfWords(i1)) Then
                    listOfWords(i1) = String.Empty
                End If
            Next
        Next
        Dim newTrimmedWords As String
        newTrimmedWords = String.Empty
        For Each word As String In listOfWords
            If Not word = String.Empty Then
                ' Single-character words are removed only at this point, after they have already
                ' taken part in the prefix comparisons.
                If word.Length > 1 Then
                    newTrimmedWords &= " " & word
                End If
            End If
        Next
        GetIndexableWords = newTrimmedWords

    End Function
End Class
