' Validates the HTML-like markup typed into the item text box, exports the last search results to
' a new Excel workbook, and suggests index terms from the item text. ItemTextIsValid first scans
' the text character by character for well-formed angle-bracket tags. It then checks how the
' collected tag names nest, treating the whole text as wrapped in an implicit paragraph. Every
' error message it builds goes through ShowContext, which also moves the text box caret to the
' problem position. The export handler runs one query at a time on the shared database object and
' closes each result set before opening the next. The index handler strips tags and punctuation
' from the same text box before offering the remaining words in a selection dialog.
Imports System.Xml
Imports System.Data
Imports System.Data.OleDb
Imports ADODB
Imports Microsoft.VisualBasic.FileIO
Imports System.IO
Imports Microsoft.Office.Interop
Partial Public Class Main
    Inherits System.Windows.Forms.Form

#Region "Properties"
#End Region

#Region "Subs and functions"
    ''' <summary>
    ''' Returns True only if the text passes both passes: a syntax scan of the tags, then a stack
    ''' check of how they nest. The first problem found is shown in a message box and the function
    ''' returns False at once, so each call reports at most one error.
    ''' </summary>
    Public Function ItemTextIsValid() As Boolean
        ' Check to see if item text contains non-hyphen tags

        Dim ItemTextIndex As Integer
        Dim Tag As String
        ' Set once a blank or a '/' ends the tag name. From then on, the tag's remaining
        ' characters, such as attributes, are no longer added to the name.
        Dim ValidTagNameReached As Boolean
        ' Collects only the "<name>" or "<name/>" skeleton of each tag, with all text outside tags
        ' left out, so it can later be split into one piece per tag.
        Dim ContainerTag As String
        Dim ContainerTagIndex As Integer
        ' Marks a '/' seen after the tag name. Blanks leave it set and any other character clears
        ' it, so a tag counts as self-closing only when the '/' is the last non-blank character
        ' before '>'.
        Dim AddingBlanksToTag As Boolean
        Dim CurrentContainer As Integer
        ' TagNames and ContainingTagIndices together form a stack of open tags and where each one
        ' starts in the text; CurrentContainer is the stack depth.
        Dim ContainingTags As String()
        Dim ContainingTagIndices As Integer()
        ' True while the scan is inside a tag, that is between a '<' and its matching '>'.
        Dim ClosingTagFound As Boolean
        ' Starts with -1 for the implicit opening <p>, gains one entry per '<', and later gets -2
        ' for the implicit closing </p>. This keeps entry i lined up with ContainingTags(i) in the
        ' second pass.
        Dim OpeningTagIndex As Integer() = New Integer(0) {-1}
        Dim FinalTagIndex As Integer
        Dim i As Integer
        Dim TagNames As String()

        Tag = ""
        ContainerTag = ""
        ValidTagNameReached = False
        ClosingTagFound = False
        AddingBlanksToTag = False
        CurrentContainer = 0
        FinalTagIndex = 0
        ' First pass: checks that brackets alternate and every tag has a name, building
        ' ContainerTag as it goes.
        For ItemTextIndex = 0 To Me.txtItemText.Text.Length - 1
            ' A '<' inside an unfinished tag is an error, so tags can never nest inside each
            ' other's brackets.
            If Me.txtItemText.Text.Substring(ItemTextIndex, 1) = "<" Then
                If ClosingTagFound Then
                    MessageBox.Show(Me.ShowContext(Me.txtItemText.Text, ItemTextIndex, "Opening '<' found when looking for a closing '>' "), "Problem in the item text", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If
                ContainerTag &= "<"
                Tag = ""
                ClosingTagFound = True
                ValidTagNameReached = False
                AddingBlanksToTag = False
                FinalTagIndex = ItemTextIndex
                ' Grows the array by one and records where this tag starts. Each '<' adds exactly
                ' one piece to ContainerTag, which is what keeps the two aligned.
                ReDim Preserve OpeningTagIndex(OpeningTagIndex.Length)
                OpeningTagIndex(OpeningTagIndex.Length - 1) = ItemTextIndex
            ElseIf Me.txtItemText.Text.Substring(ItemTextIndex, 1) = ">" Then
                If ClosingTagFound = False Then
                    MessageBox.Show(Me.ShowContext(Me.txtItemText.Text, ItemTextIndex, "Closing '>' found when looking for an opening '<'"), "Problem in the item text", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If
                ' Tag holds the name plus a leading '/' for closing tags, so "" or "/" here means
                ' the input was "<>" or "</>".
                If Tag = "" OrElse Tag = "/" Then
                    MessageBox.Show(Me.ShowContext(Me.txtItemText.Text, ItemTextIndex, "Found a tag without a tag name"), "Problem in the item text", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If
                If AddingBlanksToTag Then
                    ' Rejects a closing tag that is also self-closing, such as "</b/>".
                    If Tag.StartsWith("/") Then
                        MessageBox.Show(Me.ShowContext(Me.txtItemText.Text, ItemTextIndex, "'/' found at the end of a closing tag"), "Problem in the item text", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return False
                    End If
                    ' A self-closing tag such as "<br/>" keeps its "/>" so the second pass can
                    ' recognise it and drop it.
                    ContainerTag &= "/>"
                    AddingBlanksToTag = False
                Else
                    ContainerTag &= ">"
                End If
                ClosingTagFound = False
            ElseIf ClosingTagFound Then
                ' Blanks before the name are ignored; a blank after the name ends it.
                If Me.txtItemText.Text.Substring(ItemTextIndex, 1) = " " Then
                    ' There is a blank in the text
                    If Tag <> "" AndAlso Tag <> "/" Then
                        ' A blank after the tag name ends the name
                        ValidTagNameReached = True
                    End If
                ElseIf Me.txtItemText.Text.Substring(ItemTextIndex, 1) = "/" Then
                    If ValidTagNameReached Then
                        ' A / after the tag name closes the tag itself
                        AddingBlanksToTag = True
                    Else
                        ' Reached for input such as "<//".
                        If Tag = "/" Then
                            MessageBox.Show(Me.ShowContext(Me.txtItemText.Text, ItemTextIndex, "A tag name cannot start with two opening / characters, problem is"), "Problem in the item text", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Return False
                        ElseIf Tag = "" Then
                            ' Character is first non-blank character in tag name ( < tag name >) 
                            Tag &= "/"
                            ContainerTag &= "/"
                        Else
                            ' A / straight after the tag name closes the tag itself
                            ValidTagNameReached = True
                            AddingBlanksToTag = True
                        End If
                    End If
                Else
                    ' Characters are added to the name only until the name ends.
                    If ValidTagNameReached = False Then
                        ContainerTag &= Me.txtItemText.Text.Substring(ItemTextIndex, 1)
                        Tag &= Me.txtItemText.Text.Substring(ItemTextIndex, 1)
                    Else
                        ' Any character after a '/' that is not a blank cancels the pending
                        ' self-close. So a '/' inside an attribute value, such as a path, does not
                        ' make the tag self-closing.
                        AddingBlanksToTag = False
                    End If
                End If
            End If
        Next
        ' The text ended inside a tag. FinalTagIndex still holds the position of the last '<',
        ' which is where the message points.
        If ClosingTagFound Then
            MessageBox.Show("Final tag was not closed with a '>'" & Environment.NewLine & Me.ShowContext(Me.txtItemText.Text, FinalTagIndex, "Tag starts"), "Problem in the item text", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If
        ' Item contains legitimate HTML - process it
        ReDim Preserve OpeningTagIndex(OpeningTagIndex.Length)
        ' -2 marks the implicit closing </p>, which ShowContext reports as "after the end of the
        ' text".
        OpeningTagIndex(OpeningTagIndex.Length - 1) = -2
        ' Example: for the text "Hello <B>x</B><br/>", ContainerTag is "<B></B><br/>". Wrapping,
        ' lowercasing and replacing "><" give "p~b~/b~br/~/p". Splitting gives the pieces p, b,
        ' /b, br/ and /p, and OpeningTagIndex holds -1, 6, 10, 14 and -2 in the same order.
        ' Lowercasing makes tag names case-insensitive.
        ContainerTag = "p>" & ContainerTag & "</p"
        ContainerTag = ContainerTag.ToLower.Replace("><", "~")
        ContainingTags = ContainerTag.Split("~"c)
        For i = 0 To ContainingTags.GetUpperBound(0)
            ' A self-closing piece is blanked rather than removed, so its slot keeps the alignment
            ' with OpeningTagIndex; the final ElseIf of the next loop then skips it.
            If Not ContainingTags(i).StartsWith("/") AndAlso ContainingTags(i).EndsWith("/") Then
                ' Contained tag ends with / - should be <br/>
                ContainingTags(i) = ""
            End If
        Next

        ' Test valid alternatives
        CurrentContainer = 0
        ' Second pass: pushes opening tags, pops matching closing tags, and checks each opening
        ' tag against the tag on top of the stack.
        For i = 0 To ContainingTags.GetUpperBound(0)
            ' <p> is accepted only at depth 0. Because of the implicit paragraph, that happens
            ' only after the user closes it with </p>. For example, "a</p><p>b" gives p, /p, p, /p
            ' and passes.
            If ContainingTags(i) = "p" Then
                ' Cannot contain paragraphs, lists or list items
                If CurrentContainer <> 0 Then
                    ' Context is not valid
                    If MessageBox.Show("The '<p>' tag cannot be included inside a <" & TagNames(CurrentContainer - 1) & "> tag" & vbCrLf & _
                                       Me.ShowContext(Me.txtItemText.Text, OpeningTagIndex(i), "Problem <p> tag is") & Environment.NewLine & _
                                       "Remember there is an implicit <p> tag at the beginning of the text." & vbCrLf & _
                                       "Do you need help with using HTML tags inside item boxes?", _
                                       "Unexpected <p> tag", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.Yes Then
                        ' Opens the topic on HTML in item boxes from the help file in the
                        ' application's folder. The function returns False whether or not help is
                        ' shown.
                        Help.ShowHelp(Me, Path.Combine(Application.StartupPath, "ValvaRio.chm"), "TextBoxHTML.htm")
                    End If
                    Return False
                Else
                    ' Sizes both arrays to depth + 1 before storing, which also trims entries left
                    ' behind by earlier pops.
                    ReDim Preserve TagNames(CurrentContainer)
                    ReDim Preserve ContainingTagIndices(CurrentContainer)
                    TagNames(CurrentContainer) = "p"
                    ContainingTagIndices(CurrentContainer) = OpeningTagIndex(i)
                    CurrentContainer += 1
                End If
            ElseIf ContainingTags(i) = "ul" Then
                ' A list may appear at the top level or directly inside another list. OrElse
                ' short-circuits, so TagNames is never read when the depth is 0.
                If CurrentContainer = 0 OrElse TagNames(CurrentContainer - 1) = "ul" OrElse _
                   TagNames(CurrentContainer - 1) = "ol" Then
                    ' Can contain lists
                    ReDim Preserve TagNames(CurrentContainer)
                    ReDim Preserve ContainingTagIndices(CurrentContainer)
                    TagNames(CurrentContainer) = "ul"
                    ContainingTagIndices(CurrentContainer) = OpeningTagIndex(i)
                    CurrentContainer += 1
                Else
                    ' Context is not valid
                    If MessageBox.Show("The '<ul>' tag cannot be included inside a <" & TagNames(CurrentContainer - 1) & "> tag" & vbCrLf & _
                                       Me.ShowContext(Me.txtItemText.Text, OpeningTagIndex(i), "Problem <ul> tag is") & Environment.NewLine & _
                                       "Remember there is an implicit <p> tag at the beginning of the text." & vbCrLf & _
                                       "Do you need help with using HTML tags inside item boxes?", _
                                      "Unexpected <ul> tag", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.Yes Then
                        Help.ShowHelp(Me, Path.Combine(Application.StartupPath, "ValvaRio.chm"), "TextBoxHTML.htm")
                    End If
                    Return False
                End If
            ElseIf ContainingTags(i) = "ol" Then
                ' Same placement rule as for <ul>.
                If CurrentContainer = 0 OrElse TagNames(CurrentContainer - 1) = "ul" OrElse _
                   TagNames(CurrentContainer - 1) = "ol" Then
                    ' Can contain lists
                    ReDim Preserve TagNames(CurrentContainer)
                    ReDim Preserve ContainingTagIndices(CurrentContainer)
                    TagNames(CurrentContainer) = "ol"
                    ContainingTagIndices(CurrentContainer) = OpeningTagIndex(i)
                    CurrentContainer += 1
                Else
                    ' Context is not valid
                    If MessageBox.Show("The '<ol>' tag cannot be included inside a <" & TagNames(CurrentContainer - 1) & "> tag" & vbCrLf & _
                                       Me.ShowContext(Me.txtItemText.Text, OpeningTagIndex(i), "Problem <ol> tag is") & Environment.NewLine & _
                                       "Remember there is an implicit <p> tag at the beginning of the text." & vbCrLf & _
                                       "Do you need help with using HTML tags inside item boxes?", _
                                      "Unexpected <ol> tag", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.Yes Then
                        Help.ShowHelp(Me, Path.Combine(Application.StartupPath, "ValvaRio.chm"), "TextBoxHTML.htm")
                    End If
                    Return False
                End If
            ElseIf ContainingTags(i) = "li" Then
                ' A list item is allowed only when the tag directly on top of the stack is <ul> or
                ' <ol>. Continue For skips the error shared by all the other cases below.
                If CurrentContainer <> 0 Then
                    If TagNames(CurrentContainer - 1) = "ul" OrElse _
                       TagNames(CurrentContainer - 1) = "ol" Then
                        ' ok
                        ReDim Preserve TagNames(CurrentContainer)
                        ReDim Preserve ContainingTagIndices(CurrentContainer)
                        TagNames(CurrentContainer) = "li"
                        ContainingTagIndices(CurrentContainer) = OpeningTagIndex(i)
                        CurrentContainer += 1
                        Continue For
                    End If
                End If
                ' Context is not valid
                If MessageBox.Show("'The <li>' tag can be included only inside <ul> or <ol> tags." & vbCrLf & _
                                   Me.ShowContext(Me.txtItemText.Text, OpeningTagIndex(i), "Problem <li> tag is") & Environment.NewLine & _
                                   "Do you need help with using HTML tags inside item boxes?", _
                                   "Unexpected <li> tag", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.Yes Then
                    Help.ShowHelp(Me, Path.Combine(Application.StartupPath, "ValvaRio.chm"), "TextBoxHTML.htm")
                End If
                Return False
            ElseIf ContainingTags(i) = "b" OrElse _
                   ContainingTags(i) = "strong" OrElse _
                   ContainingTags(i) = "i" OrElse _
                   ContainingTags(i) = "em" OrElse _
                   ContainingTags(i) = "font" Then
                ' Inline formatting may not appear at depth 0 or directly inside a list, so it
                ' needs an enclosing paragraph, list item or other non-list tag.
                If CurrentContainer = 0 OrElse TagNames(CurrentContainer - 1) = "ul" OrElse _
                   TagNames(CurrentContainer - 1) = "ol" Then
                    ' Context is not valid
                    If MessageBox.Show("Incorrectly placed <" & ContainingTags(i) & ">' tag; are you missing a <p> or <li> tag?" & vbCrLf & _
                                       Me.ShowContext(Me.txtItemText.Text, OpeningTagIndex(i), "Problem <" & ContainingTags(i) & "> tag is") & Environment.NewLine & _
                                       "Do you need help with using HTML tags inside item boxes?", _
                                       "Unexpected <" & ContainingTags(i) & "> tag", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.Yes Then
                        Help.ShowHelp(Me, Path.Combine(Application.StartupPath, "ValvaRio.chm"), "TextBoxHTML.htm")
                    End If
                    Return False
                Else
                    ReDim Preserve TagNames(CurrentContainer)
                    ReDim Preserve ContainingTagIndices(CurrentContainer)
                    TagNames(CurrentContainer) = ContainingTags(i)
                    ContainingTagIndices(CurrentContainer) = OpeningTagIndex(i)
                    CurrentContainer += 1
                End If
            ElseIf ContainingTags(i).StartsWith("/") Then
                ' Should be a closing tag
                If CurrentContainer = 0 Then
                    ' There is nothing to close
                    If MessageBox.Show(Me.ShowContext(Me.txtItemText.Text, OpeningTagIndex(i), "Unexpected closing <" & ContainingTags(i) & "> tag") & Environment.NewLine & _
                                       "Do you need help with using HTML tags inside item boxes?", _
                                       "Invalid closing tag", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.Yes Then
                        Help.ShowHelp(Me, Path.Combine(Application.StartupPath, "ValvaRio.chm"), "TextBoxHTML.htm")
                    End If
                    Return False
                End If
                ' There is something to close
                If TagNames(CurrentContainer - 1) <> ContainingTags(i).Substring(1) Then
                    ' closing tag is invalid
                    If MessageBox.Show(Me.ShowContext(Me.txtItemText.Text, ContainingTagIndices(CurrentContainer - 1), "<" & TagNames(CurrentContainer - 1) & "> tag") & Environment.NewLine & _
                                       Me.ShowContext(Me.txtItemText.Text, OpeningTagIndex(i), "does not match the <" & ContainingTags(i) & "> tag") & Environment.NewLine & _
                                       "Do you need help with using HTML tags inside item boxes?", _
                                       "Invalid closing tag", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.Yes Then
                        Help.ShowHelp(Me, Path.Combine(Application.StartupPath, "ValvaRio.chm"), "TextBoxHTML.htm")
                    End If
                    Return False
                Else
                    ' Pops the top entry. Its array slot is left as it is until the next push
                    ' resizes the arrays.
                    CurrentContainer -= 1
                End If
            ElseIf ContainingTags(i) <> "" Then
                ' Valid tag other than ul,ol,p,li or tags with / within item text
                ReDim Preserve TagNames(CurrentContainer)
                ReDim Preserve ContainingTagIndices(CurrentContainer)
                TagNames(CurrentContainer) = ContainingTags(i)
                ContainingTagIndices(CurrentContainer) = OpeningTagIndex(i)
                CurrentContainer += 1
            End If
        Next
        ' Getting here means the implicit </p> matched the bottom of the stack. Since <p> is only
        ' ever pushed at depth 0, every tag the user opened has been closed and the text ends
        ' inside a paragraph.
        Return True
    End Function
#End Region

#Region "Menu button clicks"

    ''' <summary>
    ''' Writes one block of rows per search result: the item's own fields go on its first row, and
    ''' each of its links fills columns 7 to 9. An ItemId that no longer returns a row is skipped
    ''' without leaving a blank row.
    ''' </summary>
    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles btnExport.Click
        ' Create a spreadsheet to export the results of the last search

        Dim ExcelApplication As Excel.Application
        Dim Workbook As Excel.Workbook
        Dim Worksheet As Excel.Worksheet
        Dim CurrentRow As Integer
        Dim i As Integer
        Dim SelString As String
        Dim ExcelCommand As String
        Dim WhenAddedString As String
        Dim ColNo As Integer

        If Me.SearchResults.IsNotEmpty = False Then
            MessageBox.Show("There are no results to export.", "No results", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If

        ExcelApplication = New Excel.Application
        Workbook = ExcelApplication.Workbooks.Add
        Worksheet = Workbook.Worksheets(1)

        ' Excel is shown before any data is written, so rows appear as they are filled in.
        ExcelApplication.Visible = True

        With Worksheet
            ' Add column headings
            .Cells(1, 1) = "Title"
            .Cells(1, 2) = "Id"
            .Cells(1, 3) = "Reference"
            .Cells(1, 4) = "Text"
            .Cells(1, 5) = "Search terms"
            .Cells(1, 6) = "Review date"
            .Cells(1, 7) = "Link type"
            .Cells(1, 8) = "Address"
            .Cells(1, 9) = "Description"
            .Cells(1, 10) = "Audit"
            .Range(.Cells(1, 1), .Cells(1, 10)).Font.Color = RGB(255, 255, 255)
            .Range(.Cells(1, 1), .Cells(1, 10)).Interior.Color = RGB(0, 0, 0)
            .Range(.Cells(1, 1), .Cells(1, 10)).Font.Bold = True

            CurrentRow = 2
            ' Add rows for each entry
            For i = 0 To Me.SearchResults.NumberOfResults - 1
                ' The ItemId from SearchResults is concatenated into the SQL text as a number.
                SelString = "SELECT ItemId, ItemTitle, ItemRef, ItemText, SearchTerms, WhenAdded, " & _
                            "WhenLastChanged, ModifiedBy, ReviewDate "
                SelString &= "FROM LIEntry WHERE ItemId = " & Me.SearchResults(i).ToString
                database.ExecuteToResults(SelString)
                If database.HasRows = True Then
                    database.Read()
                    .Cells(CurrentRow, 1) = database.GetString("ItemTitle")
                    .Cells(CurrentRow, 2) = database.GetInt32("ItemId").ToString
                    .Cells(CurrentRow, 3) = database.GetString("ItemRef")
                    ' Removing Chr(13) turns CRLF pairs into bare LF, which Excel displays as a
                    ' line break inside the cell.
                    .Cells(CurrentRow, 4) = database.GetString("ItemText").Replace(Chr(13), "")
                    .Cells(CurrentRow, 5) = database.GetString("SearchTerms")
                    If database.IsDBNull("ReviewDate") = False Then
                        ' The leading apostrophe makes Excel keep the formatted date (day, full
                        ' month name, four-digit year) as text instead of converting it to a date
                        ' value.
                        .Cells(CurrentRow, 6) = "'" & database.GetDateTime("ReviewDate").ToString("d MMMM yyyy")
                    End If
                    ' Builds the Audit cell as lines separated by vbLf: Added, then Modified only
                    ' when WhenLastChanged is not null, then By. WhenAdded and ModifiedBy are read
                    ' without a null check.
                    WhenAddedString = "Added: " & database.GetDateTime("WhenAdded").ToString("d MMMM yyyy")
                    If database.IsDBNull("WhenLastChanged") = False Then
                        WhenAddedString &= vbLf & "Modified: " & database.GetDateTime("WhenLastChanged").ToString("d MMMM yyyy")
                    End If
                    WhenAddedString &= vbLf & "By: " & database.GetString("ModifiedBy")
                    .Cells(CurrentRow, 10) = WhenAddedString
                    ' ItemId is read here because the entry's result set is closed on the next
                    ' line, before the link query runs.
                    ExcelCommand = "SELECT WebLink, Address, AddressDescription FROM LILink WHERE ItemId = " & _
                                    database.GetInt32("ItemId").ToString & " ORDER BY WebLink,SequenceNumber"
                    database.CloseResults()
                    database.ExecuteToResults(ExcelCommand)
                    If database.HasRows = True Then
                        ' The first link shares the item's row, and each further link starts a new
                        ' row with only columns 7 to 9 filled. An item with three links takes
                        ' three rows.
                        While database.Read()
                            If database.GetBoolean("WebLink") Then
                                .Cells(CurrentRow, 7) = "Web"
                            Else
                                .Cells(CurrentRow, 7) = "Document"
                            End If
                            .Cells(CurrentRow, 8) = database.GetString("Address")
                            .Cells(CurrentRow, 9) = database.GetString("AddressDescription")
                            CurrentRow += 1
                        End While
                    Else
                        ' An item without links still takes exactly one row.
                        CurrentRow += 1
                    End If
                End If
                ' Closes whichever result set is still open: the link query's, or the entry
                ' query's when it found no row.
                database.CloseResults()
            Next

            For ColNo = 1 To 10
                If ColNo = 4 Or ColNo = 10 Then
                    ' The Text and Audit columns get width 255 before AutoFit and wrapping are
                    ' applied; every column is aligned top-left.
                    .Columns(ColNo).ColumnWidth = 255
                End If
                .Columns(ColNo).VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                .Columns(ColNo).HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                .Columns(ColNo).AutoFit()
                .Columns(ColNo).WrapText = True
            Next
            ' Sets up printing: landscape, the header row repeated on every page, and one page
            ' wide. FitToPagesTall = False leaves the height unlimited, and Zoom = False makes
            ' Excel use the fit-to-pages settings.
            .PageSetup.Orientation = Excel.XlPageOrientation.xlLandscape
            .PageSetup.PrintTitleRows = "$1:$1"
            .PageSetup.FitToPagesWide = 1
            .PageSetup.FitToPagesTall = False
            .PageSetup.Zoom = False
        End With

        ' Only the references are dropped here; the workbook stays open in Excel for the user.
        Worksheet = Nothing
        Workbook = Nothing
        ExcelApplication = Nothing
    End Sub
    ''' <summary>
    ''' Builds candidate index words from the item text, lets the user choose among them in a
    ''' SelectTerms dialog, and adds each chosen word as a new IndexEntry of DatabaseEntry.
    ''' </summary>
    Private Sub btnIndex_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btnIndex.Click
        ' Look for index term suggestions

        Dim IndexSelectionForm As SelectTerms
        Dim Suggestions As String()
        Dim Suggestion As String
        Dim NewEntry As IndexEntry
        Dim SuggestionNumber As Integer
        Dim SuggestionStrings As String()
        Dim TextItems As String
        Dim Indexable As Boolean
        Dim TextString As String
        Dim TextPointer As Integer

        If Me.txtItemText.Text.Trim = String.Empty Then
            ' Nothing to work with
            MessageBox.Show("You have not entered any text to work with.", "No text", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.txtItemText.Focus()
            Exit Sub
        End If
        ' TextItems ends up the same length as the text, with tag characters, brackets and
        ' punctuation turned into blanks. For example, "Valve<br>Seat!" becomes "valve    seat "
        ' (four blanks in the middle and one at the end), so words on either side of a tag stay
        ' separate.
        TextItems = String.Empty
        Indexable = False
        ' Keep letters and digits outside tags, replace everything else with blanks
        For TextPointer = 0 To Me.txtItemText.Text.Length - 1
            TextString = Me.txtItemText.Text.Substring(TextPointer, 1).ToLower
            If TextString = "<" Then
                Indexable = True
                ' Add a blank so we don't inadvertently join sections of text together
                TextItems &= " "
            ElseIf TextString = ">" Then
                Indexable = False
                ' Add a blank so we don't inadvertently join sections of text together
                TextItems &= " "
            ElseIf Indexable = False Then
                ' Each lowercased character is kept only if it compares between "a" and "z" or
                ' between "0" and "9"; anything else becomes a blank.
                If TextString >= "a" AndAlso TextString <= "z" OrElse _
                   TextString >= "0" AndAlso TextString <= "9" Then
                    TextItems &= TextString
                Else
                    TextItems &= " "
                End If
            Else
                TextItems &= " "
            End If
        Next

        ' An empty result from GetIndexableWords is reported as every indexable word already being
        ' indexed.
        TextItems = Me.GetIndexableWords(TextItems)
        If TextItems = String.Empty Then
            MessageBox.Show("All the indexable words in the item text are already indexed", "Nothing to do", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' Splits the words on single blanks and sorts them alphabetically before they are shown.
        SuggestionStrings = TextItems.Trim.Split(" "c)
        Array.Sort(SuggestionStrings)
        IndexSelectionForm = New SelectTerms
        IndexSelectionForm.Suggestions = SuggestionStrings

        ' Any dialog result other than Cancel accepts the choice. The Suggestions array is read
        ' back from the dialog, and blank entries in it are not added.
        If IndexSelectionForm.ShowDialog <> Windows.Forms.DialogResult.Cancel Then
            Suggestions = IndexSelectionForm.Suggestions
            For SuggestionNumber = 0 To Suggestions.Length - 1
                Suggestion = Suggestions(SuggestionNumber)
                If Suggestion <> String.Empty Then
                    NewEntry = New IndexEntry
                    NewEntry.Text = Suggestion
                    Me.DatabaseEntry.IndexEntries.Add(NewEntry)
                End If
            Next
        End If
        ' Runs on both paths, because a form shown with ShowDialog is not disposed when it closes.
        IndexSelectionForm.Dispose()
    End Sub
    ''' <summary>
    ''' Builds an error line naming a 1-based character position with up to 10 characters of context
    ''' on each side, and moves the text box caret to that position. The values -1 and -2 mark the
    ''' implicit opening and closing paragraph; they return early without moving the caret.
    ''' </summary>
    Public Function ShowContext(ByVal message As String, ByVal position As Integer, ByVal intro As String) As String
        ' Show +/- 10 characters around the point where a problem occurs
        Dim FinishPosition As Integer
        Dim StartPosition As Integer
        Dim EndText As String
        Dim StartText As String
        If position = -1 Then
            Return intro & " before the beginning of the text"
        ElseIf position = -2 Then
            Return intro & " after the end of the text"
        End If
        StartText = "..."
        EndText = "..."
        ' Example: for a 50-character message and position 25, the window runs from 15 to 35 (21
        ' characters) with "..." on both sides. For an 8-character message and position 3, it runs
        ' from 0 to 7 with no ellipses.
        If position < 10 Then
            StartPosition = 0
        Else
            StartPosition = position - 10
        End If
        If StartPosition = 0 Then
            StartText = String.Empty
        End If
        If position + 10 >= message.Length Then
            FinishPosition = message.Length - 1
        Else
            FinishPosition = position + 10
        End If
        If FinishPosition = message.Length - 1 Then
            EndText = String.Empty
        End If
        ' Make selected text visible
        Me.txtItemText.SelectionLength = 0
        Me.txtItemText.SelectionStart = position
        Me.txtItemText.ScrollToCaret()
        ' Adds 1 so the reported position counts from 1, while Substring uses the 0-based window
        ' computed above.
        Return intro & " at character position " & (position + 1).ToString & Environment.NewLine & _
               "(Context is: " & StartText & message.Substring(StartPosition, FinishPosition - StartPosition + 1) & EndText & ")"
    End Function
#End Region

End Class
