Imports System.IO
Imports System.Xml
Imports JRO

Partial Public Class Main
    Inherits System.Windows.Forms.Form

    Public Sub SaveWindowSettings()
        ' save the window settings to my xml data file
        ' the screen setup info goes in the local user file

        Dim DOM As XmlDocument
        ' When the user directory is the program directory, the layout is written into the shared
        ' control data instead of a per-user file.
        If userDirectory = Application.StartupPath Then
            DOM = xmlControlData
        Else
            DOM = xmlUserControlData
        End If
        Dim topnode As XmlElement = DOM.DocumentElement

        ' make sure the required nodes exist
        CreateNodeIfNeeded(DOM, "formWidth")
        CreateNodeIfNeeded(DOM, "formHeight")
        CreateNodeIfNeeded(DOM, "formTop")
        CreateNodeIfNeeded(DOM, "formLeft")
        CreateNodeIfNeeded(DOM, "formSplitterLeft")
        CreateNodeIfNeeded(DOM, "formSplitterRight")
        CreateNodeIfNeeded(DOM, "scale")
        CreateNodeIfNeeded(DOM, "resultSortOrder")

        ' update the values depending on the mode the form is in
        If Me.WindowState = FormWindowState.Maximized Then
            ' Only the width records the maximized state. Height, top and left keep their last
            ' saved values, so the normal-size layout survives a maximized session.
            topnode.SelectSingleNode("formWidth").InnerText = "Max"
        Else
            topnode.SelectSingleNode("formWidth").InnerText = Format(Me.Width, "#0")
            topnode.SelectSingleNode("formHeight").InnerText = Format(Me.Height, "#0")
            topnode.SelectSingleNode("formTop").InnerText = Format(Me.Top, "#0")
            topnode.SelectSingleNode("formLeft").InnerText = Format(Me.Left, "#0")
        End If
        topnode.SelectSingleNode("formSplitterLeft").InnerText = Format(panelMain.Width, "#0")
        topnode.SelectSingleNode("formSplitterRight").InnerText = Format(tpanelExtras.Width, "#0")
        ' "#0" saves the scale as a whole number, rounding away any fraction.
        topnode.SelectSingleNode("scale").InnerText = Format(currentScale, "#0")
        If rbLatestFirst.Checked Then
            topnode.SelectSingleNode("resultSortOrder").InnerText = "latestFirst"
        Else
            topnode.SelectSingleNode("resultSortOrder").InnerText = "alphabetic"
        End If

        ' done - return
        topnode = Nothing

    End Sub


    Private Sub Main_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' set the height of the task frames so they fill up the left hand panel
        Dim frameHeight As Integer = Fix((Me.Height - (150 * currentScaleFactor)) / 3)
        ' adjust the frame height so the three of them fill the screen nicely
        If tframeAltIndexes.Height <> frameHeight Then tframeAltIndexes.Height = frameHeight
        If tframeDocLinks.Height <> frameHeight Then tframeDocLinks.Height = frameHeight
        If tframeWebLinks.Height <> frameHeight Then tframeWebLinks.Height = frameHeight

    End Sub

    Private Sub btnCheck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheck.Click
        ' check on the links for all database entries
        If CantOverwrite() Then Exit Sub

        ' ok, can do it
        MainForm = Me
        ' Nothing in this method enables the button again.
        btnCheck.Enabled = False
        Dim myCheckLinks As New CheckLinks
        myCheckLinks.Show()
    End Sub

    Private Sub btnRepair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRepair.Click
        ' compact and repair the database
        If CantOverwrite() Then Exit Sub
        If MessageBox.Show("To proceed, the routine must have exclusive access to the Local Information Database." + ControlChars.CrLf + "The routine will fail if anyone is using the database.  Do you want to proceed?", "Are you sure?", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.No Then Exit Sub

        ' need to have the parameter in the control file that says what kind of database it is.
        Dim DOM As XmlElement = xmlControlData.DocumentElement
        ' The engine type is appended to the destination connection string, so an empty value must
        ' stop the process before the database is closed.
        If DOM.SelectSingleNode("engineType") Is Nothing OrElse DOM.SelectSingleNode("engineType").InnerText = "" Then
            MessageBox.Show("Control file " + Application.StartupPath + "\LIMaintenance.xml" + ControlChars.CrLf + "does not contain an 'engineType' element or the 'engineType' element is empty.", "Startup Problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        ' step 1, disable the main form and change the data source for the data grids to nothing
        DisableStuff()
        HideScreen()
        UnbindScreenFields()

        ' ok, break the database entry object
        DatabaseEntry = Nothing

        ' close the database
        database.Close()

        ' Prepare and open the compact process
        Dim myJetEngine As JetEngine
        myJetEngine = New JetEngine

        ' First step: compact into a "New"-prefixed copy, leaving the original in place until the
        ' copy exists.
        Try
            ' get rid of a 'new' copy of the database if one is in the way.  It shouldn't exist.
            If File.Exists(DOM.SelectSingleNode("databaseDirectory").InnerText + "New" + DOM.SelectSingleNode("databaseName").InnerText) Then Kill(DOM.SelectSingleNode("databaseDirectory").InnerText + "New" + DOM.SelectSingleNode("databaseName").InnerText)
            ' The destination connection string follows the provider of the open database: Jet 4.0
            ' if its connection string names it, otherwise ACE 12.0. Engine Type from the control
            ' file sets the format of the compacted copy.
            If database.ConnectionString.ToLower.IndexOf("microsoft.jet.oledb.4.0") >= 0 Then
                myJetEngine.CompactDatabase("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + DOM.SelectSingleNode("databaseDirectory").InnerText + DOM.SelectSingleNode("databaseName").InnerText, "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + DOM.SelectSingleNode("databaseDirectory").InnerText + "New" + DOM.SelectSingleNode("databaseName").InnerText + ";Jet OLEDB:Engine Type=" + DOM.SelectSingleNode("engineType").InnerText)
            Else
                myJetEngine.CompactDatabase("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" + DOM.SelectSingleNode("databaseDirectory").InnerText + DOM.SelectSingleNode("databaseName").InnerText, "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" + DOM.SelectSingleNode("databaseDirectory").InnerText + "New" + DOM.SelectSingleNode("databaseName").InnerText + ";Jet OLEDB:Engine Type=" + DOM.SelectSingleNode("engineType").InnerText)
            End If
        Catch ex As Exception
            MessageBox.Show("Unable to compact and repair the local information database.  No change has been made." + ControlChars.CrLf + "problem is: " + ex.Message, "Compact problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Compacting writes only to the "New" file, so the original is untouched and can
            ' simply be reopened.
            database = New liDB(DOM.SelectSingleNode("databaseDirectory").InnerText + DOM.SelectSingleNode("databaseName").InnerText)
            ReenableStuff()
            Exit Sub
        End Try


        Try
            ' get rid of a 'previous old' copy of the database if one is in the way.  It shouldn't exist.
            If File.Exists(DOM.SelectSingleNode("databaseDirectory").InnerText + "Old" + DOM.SelectSingleNode("databaseName").InnerText) Then Kill(DOM.SelectSingleNode("databaseDirectory").InnerText + "Old" + DOM.SelectSingleNode("databaseName").InnerText)
            ' Second step: keep the uncompacted database under the "Old" prefix as the backup.
            ' Only one backup generation is kept, because the next run deletes it above.
            Rename(DOM.SelectSingleNode("databaseDirectory").InnerText + DOM.SelectSingleNode("databaseName").InnerText, DOM.SelectSingleNode("databaseDirectory").InnerText + "Old" + DOM.SelectSingleNode("databaseName").InnerText)
        Catch ex As Exception
            MessageBox.Show("Unable to backup the local information database.  No change has been made." + ControlChars.CrLf + "problem is: " + ex.Message, "Compact problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
            database = New liDB(DOM.SelectSingleNode("databaseDirectory").InnerText + DOM.SelectSingleNode("databaseName").InnerText)
            ReenableStuff()
            Exit Sub
        End Try

        Try
            ' Third step: the compacted copy takes the original name. If this fails, the backup is
            ' renamed back so the uncompacted database is current again.
            Rename(DOM.SelectSingleNode("databaseDirectory").InnerText + "New" + DOM.SelectSingleNode("databaseName").InnerText, DOM.SelectSingleNode("databaseDirectory").InnerText + DOM.SelectSingleNode("databaseName").InnerText)
            MessageBox.Show("The Local Information database has been compacted successfully.", "Success", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            Try
                Rename(DOM.SelectSingleNode("databaseDirectory").InnerText + "Old" + DOM.SelectSingleNode("databaseName").InnerText, DOM.SelectSingleNode("databaseDirectory").InnerText + DOM.SelectSingleNode("databaseName").InnerText)
                MessageBox.Show("There was a problem when trying to make the new compacted database the current one.  No change has been made." + ControlChars.CrLf + "Problem is: " + ex.Message, "Compact problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Catch ex2 As Exception
                MessageBox.Show("MAJOR PROBLEM.  The program was unable to recover from a problem in the compact process." + ControlChars.CrLf + "There is no current database.  Please seek help IMMEDIATELY." + ControlChars.CrLf + ControlChars.CrLf + "Problem in the compact process was: " + ex.Message + "Problem trying to recover was: " + ex2.Message, "Compact problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' The original name is now empty and the backup could not be restored, so the
                ' program stops at once rather than run without a database.
                Application.Exit()
                End
            End Try
        End Try

        ' compaction finished,  re-open the database
        database = New liDB(DOM.SelectSingleNode("databaseDirectory").InnerText + DOM.SelectSingleNode("databaseName").InnerText)

        ' Done, re-enable stuff on the screen
        ReenableStuff()

        DOM = Nothing
        Exit Sub


    End Sub

    Private Function CantOverwrite() As Boolean
        ' return true if the person decided that they do NOT want to lose the changes.
        ' if nothing has changed, return false
        If DatabaseEntry Is Nothing Then Exit Function
        If DatabaseEntry.HasChanged Then
            ' True means the user chose to keep the changes. The default button is the second one,
            ' No, so pressing Enter keeps the changes.
            Return MessageBox.Show("Do you want to lose the changes you have made?", "Are you sure?", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = DialogResult.No
        Else
            Return False
        End If
    End Function

    Public Sub DisableStuff()
        panelMain.Enabled = False
        Me.Cursor = Cursors.WaitCursor
    End Sub

    Public Sub ReenableStuff()
        panelMain.Enabled = True
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub gridWebLinks_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gridWebLinks.DoubleClick
        ' when DOUBLE clicked within a web link grid, show the address if it is 'clickable'
        Dim ShowAddress As String = CStr(gridWebLinks(gridWebLinks.CurrentCell.RowNumber, 1))
        ' An empty address cell does nothing.
        If ShowAddress = "" Then Exit Sub

        If ShowAddress.ToUpper().StartsWith("SOLNETIX") OrElse ShowAddress.ToUpper().StartsWith("HTTP://SOLNETIX") Then
            ' links to the SOLNETIXKnowledge base should be in one of three formats:
            '   SOLNETIX15679 - link to the item with database reference 15679
            '   SOLNETIX?text - links to a search for the text 'text'
            '   http://solnetix?anothertext - links to a search for the text 'anothertext'

            ' make sure that there is something after the solnetix
            Dim searchtext As String
            Dim dbRefNumber As String
            Dim x As Object = ShowAddress.ToUpper.IndexOf("SOLNETIX") + 8
            If x >= ShowAddress.Length Then
                MessageBox.Show("Internal link to address '" + ShowAddress + "' is missing its reference number or search parameter." + ControlChars.CrLf + "Format should be SOLNETIX<database reference> or SOLNETIX?<search parameter>", "Invalid internal link", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            dbRefNumber = ShowAddress.Substring(x)
            ' A leading "?" marks the search form, so the text after it is a search parameter, not
            ' a reference number.
            If dbRefNumber.StartsWith("?") Then
                ' check if the search text is valid
                If dbRefNumber.Length = 1 Then
                    MessageBox.Show("Internal link to address '" + ShowAddress + "' is missing its search parameter." + ControlChars.CrLf + "Format should be SOLNETIX<database reference> or SOLNETIX?<search parameter>", "Invalid internal link", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    MessageBox.Show("Internal link to address '" + ShowAddress + "' is valid and" + ControlChars.CrLf + "searches for text: '" + dbRefNumber.Substring(1) + "'", "Valid internal link", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                Exit Sub
            End If

            If Not IsNumeric(dbRefNumber) Then
                MessageBox.Show("Internal link to address '" + ShowAddress + "' has a non-numeric reference number", "Invalid internal link", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            ' check if the database reference is valid
            Dim LinkedLI As LIEntry
            Try
                ' Integer.Parse can still fail on text IsNumeric accepts, such as a decimal or a
                ' number above 2147483647. The catch reports those the same way as a reference
                ' with no matching entry.
                LinkedLI = New LIEntry(Integer.Parse(dbRefNumber), database)
            Catch ex As Exception
                MessageBox.Show("Internal link to address '" + ShowAddress + "' does not link to a valid database reference", "Invalid internal link", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try
            MessageBox.Show("Internal link to address '" + ShowAddress + "' is valid and links to item:" + ControlChars.CrLf + LinkedLI.Title, "Valid internal link", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            ' the link is to an external resource and the link is probably valid.  Offer to load it in a browser window
            Try
                ' The address is handed to the shell, which opens it with whatever handles that
                ' kind of address.
                System.Diagnostics.Process.Start(ShowAddress)
            Catch ex As Exception
                MessageBox.Show("Sorry, cannot show that link." + "Problem is: " + ex.Message, "Problem with link", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try


        End If

    End Sub

    Private Sub gridDocumentLinks_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gridDocumentLinks.DoubleClick
        ' when DOUBLE CLICKED in the grid, attempt to show what the address refers to
        ' only do this if a link has been entered.
        If CStr(gridDocumentLinks(gridDocumentLinks.CurrentCell.RowNumber, 1)) <> "" Then
            Try
                System.Diagnostics.Process.Start(gridDocumentLinks(gridDocumentLinks.CurrentCell.RowNumber, 1))
            Catch ex As Exception
                MessageBox.Show("Sorry, cannot show that link." + "Problem is: " + ex.Message, "Problem with link", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

    Private Sub grid_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles gridWebLinks.DragEnter, gridDocumentLinks.DragEnter

        ' Text is tested before files here and in grid_DragDrop. Data offering both formats is
        ' treated as text in both handlers, and the two orders must stay the same.
        If e.Data.GetDataPresent(DataFormats.StringFormat) Then
            'allow text to be dragged into the page
            e.Effect = DragDropEffects.Copy
        ElseIf e.Data.GetDataPresent(DataFormats.FileDrop) Then
            'allow files to be dropped onto the grid
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If

    End Sub


    Private Sub grid_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles gridWebLinks.DragDrop, gridDocumentLinks.DragDrop
        ' if the data can be dropped - do some processing
        '  In the grids, column 1 is the address column

        If e.Data.GetDataPresent(DataFormats.StringFormat) Then
            UpdateCurrentRow(sender, 1, e.Data.GetData(DataFormats.StringFormat).ToString)
        ElseIf e.Data.GetDataPresent(DataFormats.FileDrop) Then
            'get the file(s) to be dropped
            Dim files As Object = e.Data.GetData(DataFormats.FileDrop)

            'take the first dropped file
            Dim impTxt As String
            ' Only the first file is used when several are dropped.
            impTxt = files(0)

            ' The extension test is case-insensitive.
            If UCase(Strings.Right(impTxt, 4)) = ".URL" Then
                ' a .URL file is a web link link - pull out the web address

                If CType(sender, DataGrid).Name = "gridDocumentLinks" Then
                    MessageBox.Show("You have dropped a web link onto a document link.", "Inappropriate drop", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
                Dim SR As New StreamReader(CStr(e.Data.GetData(DataFormats.FileDrop)(0)))
                Dim InString As String = SR.ReadLine()
                Dim URLname As String = ""
                While (Not InString Is Nothing)
                    ' Every line is read and a later "URL=" line replaces an earlier one, so the
                    ' last one in the file wins. A bare "URL=" with nothing after it is ignored.
                    If Len(InString) > 4 AndAlso UCase(Strings.Left(InString, 4)) = "URL=" Then
                        URLname = Mid(InString, 5)
                    End If
                    InString = SR.ReadLine()
                End While
                SR.Close()
                If URLname <> "" Then
                    UpdateCurrentRow(sender, 1, URLname)
                Else
                    MessageBox.Show("That link does not appear to contain a URL.  Sorry.", "No URL found.", MessageBoxButtons.OK)
                End If
            ElseIf UCase(Strings.Right(impTxt, 4)) = ".LNK" Then
                ' a .LNK file is a link to a file - not much use to us.  Exit
                MessageBox.Show("You have dragged a file link.  The maintenance program cannot use it.", "Inappropriate drop", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                UpdateCurrentRow(sender, 1, impTxt)
            End If

        End If

    End Sub

    Public Sub UpdateCurrentRow(ByVal Grid As DataGrid, ByVal Column As Integer, ByVal DroppedData As String)
        ' when an item is dragged over, copy the text into the current row and create a link object if appropriate
        ' first arg is the source grid
        ' second arg is the column number to change to row into
        ' third arg is the dropped data

        ' prevent attempts to insert web addresses into the document grid
        If DroppedData.ToUpper.StartsWith("HTTP") AndAlso Grid.Name = "gridDocumentLinks" Then
            MessageBox.Show("You have dragged a web address onto the document links; use the web links instead.", "Inappropriate drop", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        ' if a row is hit in the grid, make the data drop in the right column
        Dim HitTest As DataGrid.HitTestInfo = Grid.HitTest(Grid.PointToClient(New System.Drawing.Point(MousePosition.X, MousePosition.Y)))
        ' Dropping on an existing row overwrites its address column (1). Dropping anywhere else
        ' adds a new link to the loaded entry, so DatabaseEntry must not be Nothing on that path.
        If HitTest.Type = DataGrid.HitTestType.Cell Then
            ' if a value is dropped on a row then force the current cell to the address value
            Grid.CurrentCell = New DataGridCell(HitTest.Row, 0)
            Grid(HitTest.Row, 1) = DroppedData
        Else
            ' if the item is dropped on the grid but not on a row - add a new row
            If Grid.Name = "gridDocumentLinks" Then
                Dim newdoclink As New DocumentLink
                newdoclink.Address = DroppedData
                DatabaseEntry.DocumentLinks.Add(newdoclink)
            Else
                Dim newweblink As New WebLink
                newweblink.Address = DroppedData
                DatabaseEntry.WebLinks.Add(newweblink)
            End If
        End If

    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        ' The help file must sit in the program directory. It opens on its table of contents.
        Help.ShowHelp(Me, Application.StartupPath + "/ValvaRio.chm", HelpNavigator.TableOfContents)
    End Sub
End Class
