Partial Public Class Main
    Inherits System.Windows.Forms.Form

#Region " Form load "

    Private Sub Main_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' UnhandledException covers exceptions on other threads, and ThreadException covers the UI
        ' thread. Both are registered in Load, so earlier exceptions are not routed to them.
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf HandleUnhandledException
        AddHandler Application.ThreadException, AddressOf HandleThreadException
        HelpProvider.HelpNamespace = Application.StartupPath & "/ValvaRio.chm"

        ' We set the version number for this version so that it is independent from the
        ' help file (which will largely be unchanged from version to version)
        labVersion.Text = versionNumber

        ' Retrieve form dimensions if options set, and drop into centre of page if required
        If formWidth.ToUpper = "MAX" Then
            Me.WindowState = FormWindowState.Maximized
            ' In the maximised case the saved size and position are ignored and only the splitter
            ' widths are used.
            ScaleForm(Me, currentScaleFactor, False)
            If formSplitterLeft <> "" Then panelMain.Width = CInt(formSplitterLeft)
            If formSplitterRight <> "" Then tpanelExtras.Width = CInt(formSplitterRight)
        Else
            ' When we scale the form we invoke autoscale which forces the form size to 
            ' the design size if autoscale size is set in the design size. To avoid confusion
            ' we immediately reset the form size so that all the scaling operations are referenced
            ' to the design size
            ScaleForm(Me, currentScaleFactor, False)

            If formWidth <> "" Then Me.Width = CInt(formWidth)
            If formHeight <> "" Then Me.Height = CInt(formHeight)
            If formTop <> "" Then
                ' A negative saved position is pulled back to 0. A non-numeric setting makes CLng
                ' or CInt throw.
                If CLng(formTop) < 0 Then
                    Me.Top = 0
                Else
                    Me.Top = CInt(formTop)
                End If
            End If
            If formLeft <> "" Then
                If CLng(formLeft) < 0 Then
                    Me.Left = 0
                Else
                    Me.Left = CInt(formLeft)
                End If
            End If
            ' If the window's top-left corner lies in no screen's working area, the primary screen
            ' is used.
            Dim scr As Object = Screen.PrimaryScreen
            For Each screenItem As Screen In Screen.AllScreens
                ' This picks the first screen whose working area contains the top-left corner. The
                ' top and left edges count as inside, the bottom and right edges do not.
                If Me.Top >= screenItem.WorkingArea.Top AndAlso Me.Top < (screenItem.WorkingArea.Top + screenItem.WorkingArea.Height) Then
                    If Me.Left >= screenItem.WorkingArea.Left AndAlso Me.Left < (screenItem.WorkingArea.Left + screenItem.WorkingArea.Width) Then
                        scr = screenItem
                        Exit For
                    End If
                End If
            Next
            ' A window wider than the screen is shrunk and aligned to the left edge. One starting
            ' past the right edge is moved back to the left edge.
            If Me.Width > scr.WorkingArea.Width Then
                Me.Width = scr.WorkingArea.Width
                Me.Left = scr.WorkingArea.Left
            ElseIf Me.Left >= scr.WorkingArea.Left + scr.WorkingArea.Width Then
                Me.Left = scr.WorkingArea.Left
            Else
                ' The saved splitter widths are only restored when the width fits and the left
                ' edge is on screen.
                If formSplitterLeft <> "" Then panelMain.Width = CInt(formSplitterLeft)
                If formSplitterRight <> "" Then tpanelExtras.Width = CInt(formSplitterRight)
            End If
            If Me.Height > scr.WorkingArea.Height Then
                Me.Height = scr.WorkingArea.Height
                Me.Top = scr.WorkingArea.Top
            ElseIf Me.Top >= scr.WorkingArea.Top + scr.WorkingArea.Height Then
                Me.Top = scr.WorkingArea.Top
            End If
        End If

        ' This is checked first so one sort option is always selected. Any value other than
        ' "alphabetic" leaves latest-first.
        rbLatestFirst.Checked = True
        If resultSortOrder = "alphabetic" Then rbAlphabetic.Checked = True

        ' Make sure everything is clear and cleared
        SearchResults.Clear()

        ' Set the format for the alternate paths grid (coincidentally, the same code is
        ' used in the properties page - so any changes here should also be made there).
        Dim altIndexTableStyle As New DataGridTableStyle
        ' The grid only uses this style if MappingName matches the name it gets for the bound
        ' list. Each column's MappingName must name a property of the list items, or that column
        ' stays empty.
        altIndexTableStyle.MappingName = "IndexEntries"
        altIndexTableStyle.AlternatingBackColor = gridAltIndexes.BackColor
        altIndexTableStyle.BackColor = gridAltIndexes.BackColor
        altIndexTableStyle.HeaderBackColor = gridAltIndexes.HeaderBackColor
        altIndexTableStyle.GridLineColor = gridAltIndexes.GridLineColor

        Dim textcol As New DataGridTextBoxColumn()
        textcol.HeaderText = "Alternate index"
        textcol.MappingName = "Text"
        ' The same Width-39 rule is applied again in gridAltIndexes_Resize. The two must agree.
        textcol.Width = gridAltIndexes.Width - 39
        altIndexTableStyle.GridColumnStyles.Add(textcol)
        gridAltIndexes.TableStyles.Clear()
        gridAltIndexes.TableStyles.Add(altIndexTableStyle)

        Dim weblinkTableStyle As New DataGridTableStyle
        weblinkTableStyle.MappingName = "WebLinks"
        weblinkTableStyle.AlternatingBackColor = gridWebLinks.BackColor
        weblinkTableStyle.BackColor = gridWebLinks.BackColor
        weblinkTableStyle.HeaderBackColor = gridWebLinks.HeaderBackColor
        weblinkTableStyle.GridLineColor = gridWebLinks.GridLineColor

        textcol = New DataGridTextBoxColumn()
        textcol.HeaderText = "Seq"
        textcol.MappingName = "SequenceNumber"
        weblinkTableStyle.GridColumnStyles.Add(textcol)

        textcol = New DataGridTextBoxColumn()
        textcol.HeaderText = "Address"
        textcol.MappingName = "Address"
        weblinkTableStyle.GridColumnStyles.Add(textcol)

        textcol = New DataGridTextBoxColumn()
        textcol.HeaderText = "Desc."
        textcol.MappingName = "AddressDescription"
        weblinkTableStyle.GridColumnStyles.Add(textcol)

        gridWebLinks.TableStyles.Clear()
        gridWebLinks.TableStyles.Add(weblinkTableStyle)

        Dim docLinksTableStyle As New DataGridTableStyle
        docLinksTableStyle.MappingName = "DocumentLinks"
        docLinksTableStyle.AlternatingBackColor = gridDocumentLinks.BackColor
        docLinksTableStyle.BackColor = gridDocumentLinks.BackColor
        docLinksTableStyle.HeaderBackColor = gridDocumentLinks.HeaderBackColor
        docLinksTableStyle.GridLineColor = gridDocumentLinks.GridLineColor

        textcol = New DataGridTextBoxColumn()
        textcol.HeaderText = "Seq"
        textcol.MappingName = "SequenceNumber"
        docLinksTableStyle.GridColumnStyles.Add(textcol)

        textcol = New DataGridTextBoxColumn()
        textcol.HeaderText = "Address"
        textcol.MappingName = "Address"
        docLinksTableStyle.GridColumnStyles.Add(textcol)

        textcol = New DataGridTextBoxColumn()
        textcol.HeaderText = "Desc."
        textcol.MappingName = "AddressDescription"
        docLinksTableStyle.GridColumnStyles.Add(textcol)

        gridDocumentLinks.TableStyles.Clear()
        gridDocumentLinks.TableStyles.Add(docLinksTableStyle)

        ' The document grid's column widths are otherwise only set on resize. The table style
        ' exists by this point, so the call does not need the Try.
        ResizePanels()
        AddContextMenu()
        txtSearch.Focus()

    End Sub

#End Region

#Region " Save / Cancel / Delete "

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' For a new item, the ErrorProvider control will be showing an error condition
        ' (from the validating event for the title). Cancel that error condition, and then
        ' empty the record since we don't save it (an empty record will have no keys and 
        ' is marked as invalid).
        If SearchResults.NumberOfResults = 0 Then
            ' Nothing is saved for a new entry. Cancel sees a new entry as one with no search
            ' results, which is why btnNew_Click clears the results.
            HideScreen()
            UnbindScreenFields()
        Else
            ' Refresh the entry from the saved version, save hitting the
            ' prev/next buttons which will have reloaded the entry anyway
            DatabaseEntry = Nothing
            ' Reloading from the database discards the edits. The screen must be rebound because
            ' the old bindings still point at the previous object.
            DatabaseEntry = New LIEntry(SearchResults.CurrentItemId, database)
            BindScreenFields()
        End If
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' First check to see if the item text contains any question words which
        ' shouldn't be there
        Try
            If Not ItemTextIsValid() Then
                txtItemText.Focus()
                Exit Sub
            End If
        Catch ex As Exception
            Dim reply As DialogResult = MessageBox.Show("Internal error validating the item text." & Environment.NewLine & _
                "Click Yes to proceed without validation, No to return to data entry, Cancel to generate a reportable error" _
                , "System error", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Error)
            ' Yes goes on to the duplicate checks and the save without validating the text. Only
            ' No leaves the method here.
            If reply = Windows.Forms.DialogResult.Cancel Then
                ErrorHandler(ex)
            ElseIf reply = Windows.Forms.DialogResult.No Then
                Exit Sub
            End If
        End Try
        ' Check that there are no duplicates in the alternate index entries or web links
        Dim index As String = ""
        ' The checks stop at the first problem. The order is alternate indexes, then web links,
        ' then document links. Save is only reached when every item passes.
        For Each altIndex As IndexEntry In DatabaseEntry.IndexEntries
            If altIndex.Error <> "" Then
                MessageBox.Show("You must first correct the problem in the alternate indexes." & vbCrLf _
                    & "Problem is: " & altIndex.Error, "Alternate index problem", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If altIndex.Text = DatabaseEntry.Title Then
                MessageBox.Show("One of the alternate indexes matches the item's title." & vbCrLf _
                    & "The title is added to the index automatically", "Alternate index problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            ' Wrapping each entry in > and < means only whole entries match. For example, "cat" is
            ' not found inside ">catalog<". IndexOf is case-sensitive, so "Cat" and "cat" both
            ' pass.
            If index.IndexOf(">" & altIndex.Text & "<") >= 0 Then
                MessageBox.Show("The alternate indexes contain duplicate entries.", "Alternate index problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            Else
                index &= ">" & altIndex.Text & "<"
            End If
        Next
        Dim sequence As String = ""
        For Each webLinkItem As WebLink In DatabaseEntry.WebLinks
            If webLinkItem.Error <> "" Then
                MessageBox.Show("You must first correct the problem in the web links." & vbCrLf _
                    & "Problem is: " & webLinkItem.Error, "Web link problem", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If sequence.IndexOf(">" & webLinkItem.SequenceNumber & "<") >= 0 Then
                MessageBox.Show("There is more than one web link with sequence number " & webLinkItem.SequenceNumber & ".", "Web link problem", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
                sequence &= ">" & webLinkItem.SequenceNumber & "<"
            End If
        Next
        ' The same string is reset here, so web links and document links may share sequence
        ' numbers. Numbers only need to be unique within their own list.
        sequence = ""
        For Each docLink As DocumentLink In DatabaseEntry.DocumentLinks
            If docLink.Error <> "" Then
                MessageBox.Show("You must first correct the problem in the document links." & vbCrLf _
                    & "Problem is: " & docLink.Error, "Document link problem", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If sequence.IndexOf(">" & docLink.SequenceNumber & "<") >= 0 Then
                MessageBox.Show("There is more than one document link with sequence number " & docLink.SequenceNumber & ".", "Document link problem", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
                sequence &= ">" & docLink.SequenceNumber & "<"
            End If
        Next
        ' We pass the current user by reference so the new updated date-time is returned. This
        ' does get updated when we save so if we do another save without exiting the form
        ' all the date-times get updated correctly
        DatabaseEntry.Save(database, CurrentUser, stopListItems, numberOfStopListItems)
        ' A new entry joins the results once saved, so the label, Cancel and Delete treat it as stored.
        If SearchResults.NumberOfResults = 0 Then
            SearchResults.Add(CInt(DatabaseEntry.DataKeyField))
            btnDelete.Enabled = True
        End If
    End Sub

#End Region

#Region " Form validation "

    ''' <summary>
    ''' e.Cancel is never set, so focus may leave an invalid field. The error icon is the only
    ''' signal.
    ''' </summary>
    Private Sub txtItemTitle_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtItemTitle.Validating
        ValidateTitle()
    End Sub

    Private Sub ValidateTitle()
        ' We simply do a destructive trim - if there are redundant spaces in the middle of
        ' the title that is up to the user.
        txtItemTitle.Text = Trim(txtItemTitle.Text)
        If txtItemTitle.Text = "" Then
            ErrorProvider.SetError(txtItemTitle, "You must provide a title for this item")
        ElseIf Len(txtItemTitle.Text) > 150 Then
            ' Str puts a leading space before a non-negative number, so the message reads
            ' "(currently 151)". The length is counted after the trim.
            ErrorProvider.SetError(txtItemTitle, "The title cannot be more than 150 characters (currently" & Str(Len(txtItemTitle.Text)) & ")")
        Else
            ErrorProvider.SetError(txtItemTitle, "")
        End If
    End Sub

    Private Sub txtReviewDate_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtReviewDate.Validating
        ValidateReviewDate()
    End Sub

    Private Sub ValidateReviewDate()
        txtReviewDate.Text = Trim(txtReviewDate.Text)
        ' An empty review date is allowed. IsDate checks against the current culture.
        If txtReviewDate.Text = "" Then
            ErrorProvider.SetError(txtReviewDate, "")
        ElseIf Not IsDate(txtReviewDate.Text) Then
            ErrorProvider.SetError(txtReviewDate, "The review date is invalid")
        Else
            ErrorProvider.SetError(txtReviewDate, "")
        End If
    End Sub

#End Region

#Region " Resizing "

    Private Sub gridAltIndexes_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridAltIndexes.Resize
        Try
            ' If the grid is resized before Main_Load has added its table style, TableStyles(0)
            ' does not exist yet. The empty Catch ignores that case.
            gridAltIndexes.TableStyles(0).GridColumnStyles(0).Width = gridAltIndexes.Width - 39
        Catch ex As Exception
            ' I don't know why it does this - probably something to do with Application.DoEvents 
            ' which has crept in with fiddling around with animations. Every so often the set to Nothing
            ' has to be done twice to work. However, because the animation counter depends on
            ' DoEvents working, and it in turn will interact with this resize routine, can cause an error
        End Try
    End Sub

    Private Sub gridWebLinks_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridWebLinks.Resize
        Try
            gridWebLinks.TableStyles(0).GridColumnStyles(0).Width = 30 * currentScaleFactor
            ' Example with Width 400 and a scale factor of 1: column 0 is 30 and column 1 gets
            ' (400-39-30)/2 = 165.5, which becomes 166 because assigning to an Integer width
            ' rounds like CInt, to the even value.
            gridWebLinks.TableStyles(0).GridColumnStyles(1).Width = (gridWebLinks.Width - 39 - 30 * currentScaleFactor) / 2
            ' The last column takes the remainder, 331-166 = 165, so the three widths always add
            ' up to Width-39. Keep the same CInt rounding as in the line above, or the columns
            ' will be off by one pixel.
            gridWebLinks.TableStyles(0).GridColumnStyles(2).Width = gridWebLinks.Width - 39 - 30 * currentScaleFactor - CInt((gridWebLinks.Width - 39 - 30 * currentScaleFactor) / 2)
        Catch ex As Exception
            ' I don't know why it does this - probably something to do with Application.DoEvents 
            ' which has crept in with fiddling around with animations. Every so often the set to Nothing
            ' has to be done twice to work. However, because the animation counter depends on
            ' DoEvents working, and it in turn will interact with this resize routine, can cause an error
        End Try
    End Sub

    Private Sub gridDocumentLinks_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridDocumentLinks.Resize
        Try
            ResizePanels()
        Catch ex As Exception
            ' I don't know why it does this - probably something to do with Application.DoEvents 
            ' which has crept in with fiddling around with animations. Every so often the set to Nothing
            ' has to be done twice to work. However, because the animation counter depends on
            ' DoEvents working, and it in turn will interact with this resize routine, can cause an error
        End Try
    End Sub

    Public Sub ResizePanels()
        gridDocumentLinks.TableStyles(0).GridColumnStyles(0).Width = 30 * currentScaleFactor
        gridDocumentLinks.TableStyles(0).GridColumnStyles(1).Width = (gridDocumentLinks.Width - 39 - 30 * currentScaleFactor) / 2
        ' Same split as the web links grid. Changes to the 30 or the 39 need to be made in both
        ' places.
        gridDocumentLinks.TableStyles(0).GridColumnStyles(2).Width = gridDocumentLinks.Width - 39 - 30 * currentScaleFactor - CInt((gridDocumentLinks.Width - 39 - 30 * currentScaleFactor) / 2)
    End Sub

#End Region

#Region " Buttons "

    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        If CantOverwrite() Then Exit Sub
        ' Clearing the results here is what lets btnCancel_Click and SearchPositionChanged treat
        ' the record as new.
        SearchResults.Clear()
        ' Create a new record, set up all the bindings
        DatabaseEntry = Nothing
        ' ShowScreen recognises a new entry by a DataKeyField of 0.
        DatabaseEntry = New LIEntry
        BindScreenFields()
        ShowScreen()
        txtItemTitle.Focus()
    End Sub

#End Region

#Region " Bind/show/hide fields "

    Private Sub BindScreenFields()
        ' Clearing first matters because adding a second binding to the same control property
        ' throws.
        UnbindScreenFields()
        ' Save is only enabled while the entry reports IsValid.
        btnSave.DataBindings.Add("Enabled", DatabaseEntry, "IsValid")
        txtItemId.DataBindings.Add("Text", DatabaseEntry, "DataKeyField")
        txtItemRef.DataBindings.Add("Text", DatabaseEntry, "Reference")
        txtItemTitle.DataBindings.Add("Text", DatabaseEntry, "Title")
        txtItemText.DataBindings.Add("Text", DatabaseEntry, "Text")
        txtSearchTerms.DataBindings.Add("Text", DatabaseEntry, "SearchTerms")
        txtReviewDate.DataBindings.Add("Text", DatabaseEntry, "ReviewDate")
        rbHighPopularity.DataBindings.Add("Checked", DatabaseEntry, "HighPopularity")
        rbNormalPopularity.DataBindings.Add("Checked", DatabaseEntry, "NormalPopularity")
        rbObscurePopularity.DataBindings.Add("Checked", DatabaseEntry, "ObscurePopularity")
        txtWhenAdded.DataBindings.Add("Text", DatabaseEntry, "WhenAdded")
        txtWhenLastChanged.DataBindings.Add("Text", DatabaseEntry, "WhenLastChanged")
        ibPrev.DataBindings.Add("Enabled", SearchResults, "NotAtBeginning")
        ibNext.DataBindings.Add("Enabled", SearchResults, "NotAtEnd")
        ' The grids receive their data through DataSource rather than DataBindings. The next bind
        ' replaces it.
        gridAltIndexes.DataSource = DatabaseEntry.IndexEntries
        gridWebLinks.DataSource = DatabaseEntry.WebLinks
        gridDocumentLinks.DataSource = DatabaseEntry.DocumentLinks
        btnCancel.DataBindings.Add("Enabled", DatabaseEntry, "HasChanged")
        btnUpdated.DataBindings.Add("Visible", DatabaseEntry, "HasChanged")
        btnExport.DataBindings.Add("Enabled", SearchResults, "IsNotEmpty")
    End Sub

    Private Sub UnbindScreenFields()
        ' The link between the controls and the entry data must be removed before the entry is deleted
        ' or errors will crop up where the modified formula tries to access the deleted variable
        btnSave.DataBindings.Clear()
        txtItemId.DataBindings.Clear()
        txtItemRef.DataBindings.Clear()
        txtItemTitle.DataBindings.Clear()
        txtItemText.DataBindings.Clear()
        txtSearchTerms.DataBindings.Clear()
        txtReviewDate.DataBindings.Clear()
        rbHighPopularity.DataBindings.Clear()
        rbNormalPopularity.DataBindings.Clear()
        rbObscurePopularity.DataBindings.Clear()
        txtWhenAdded.DataBindings.Clear()
        txtWhenLastChanged.DataBindings.Clear()
        ibPrev.DataBindings.Clear()
        ibNext.DataBindings.Clear()
        gridAltIndexes.DataBindings.Clear()
        gridWebLinks.DataBindings.Clear()
        gridDocumentLinks.DataBindings.Clear()
        btnCancel.DataBindings.Clear()
        btnUpdated.DataBindings.Clear()
        btnExport.DataBindings.Clear()
    End Sub


    Private Sub ShowScreen()
        ' Note that a new entry generates a validating problem which fills the invalid image
        ' when we show the frames. Most of the error providers fail silently on new, but the
        ' invalid field image stays on screen till something valid is entered - which seems silly
        If CType(DatabaseEntry.DataKeyField, Integer) = 0 Then
            ' Item is new - cannot delete
            btnDelete.Enabled = False
            ' The tframeAltIndexes,tframeWebLinks, and tframeDocLinks are initially
            ' set to expand the contained panel. We have to unset that, or the panels
            ' remain proud of the frame even when it collapses
            tframeAltIndexes.IsExpanded = True
            tframeDocLinks.IsExpanded = True
            tframeWebLinks.IsExpanded = True
        Else
            btnDelete.Enabled = True
            ' Existing entries expand only the lists that have items.
            tframeAltIndexes.IsExpanded = Not (DatabaseEntry.IndexEntries.Count = 0)
            tframeDocLinks.IsExpanded = Not (DatabaseEntry.DocumentLinks.Count = 0)
            tframeWebLinks.IsExpanded = Not (DatabaseEntry.WebLinks.Count = 0)

        End If
        panelItem.Visible = True
        tframeAltIndexes.Visible = True
        tframeDocLinks.Visible = True
        tframeWebLinks.Visible = True
        ' Validation is rerun against the freshly bound values so the error icons match the entry
        ' being shown.
        ValidateTitle()
        ValidateReviewDate()
    End Sub

    Private Sub HideScreen()
        DatabaseEntry = Nothing
        panelItem.Visible = False
        tframeAltIndexes.Visible = False
        tframeDocLinks.Visible = False
        tframeWebLinks.Visible = False
    End Sub

#End Region

#Region " Searching / navigating "

    Private Sub SearchPositionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SearchResults.PositionChanged, SearchResults.NumberOfResultsChanged
        ' Change in either the position or number of results
        If SearchResults.NumberOfResults = 0 Then
            labPosition.Text = "New record"
        Else
            ' For example, "3 of 12". When there are no results the label reads "New record"
            ' instead.
            labPosition.Text = SearchResults.Position.ToString("#0") & " of " & SearchResults.NumberOfResults.ToString("#0")
        End If
    End Sub

#End Region

#Region " Previous Item button "

    Private Sub ibPrev_Click() Handles ibPrev.Click

        ' This check happens before the position changes, so refusing to overwrite leaves the
        ' current entry and position untouched.
        If CantOverwrite() Then Exit Sub

        ' This becomes visible when we read the search list
        If SearchResults.Position > 1 Then
            ' Position is 1-based. At position 1 the button does nothing.
            SearchResults.Position -= 1
            DatabaseEntry = Nothing
            DatabaseEntry = New LIEntry(SearchResults.CurrentItemId, database)
            BindScreenFields()
            ShowScreen()
        End If
    End Sub


#End Region

End Class
