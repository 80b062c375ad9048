' Runs a one-shot link check over the local information database and writes each failure it
' detects to a plain-text report. The Start handler first validates the form and opens two liDB
' connections on the same file. It then makes up to three passes: web links from LILink, document
' links from LILink, and internal references embedded in LIEntry item text. Each pass reads every
' matching row into a checkItem array and closes the result set before checking rows one by one,
' updating counters, labels and a progress bar and calling DoEvents so the form keeps repainting.
' A timer keeps the system awake while the passes run, and the CloseDown block releases both
' connections and restores the button and cursor.
Option Explicit On

Imports System.Runtime.InteropServices
Imports Microsoft.Win32

Public Class CheckLinks
    ''' <summary>
    ''' Connection that runs the selection query for each pass; it is created at the start of a run
    ''' and closed and set to Nothing in CloseDown.
    ''' </summary>
    Private CheckDB As liDB
    ''' <summary>
    ''' Second connection on the same database file, handed to each LIEntry lookup that verifies an
    ''' internal reference, while CheckDB is kept for the pass queries.
    ''' </summary>
    Private CheckDB2 As liDB
    '
    ' Code to prevent the computer from sleeping
    ' Copied from the web
    ''' <summary>
    ''' Functionality to prevent the PC from going into sleep/hibernate mode.
    ''' </summary>
    Private Const ES_SYSTEM_REQUIRED As Integer = &H1

    ''' <summary>
    ''' Win32 call that marks the system as in use. Passing ES_SYSTEM_REQUIRED alone, without the
    ''' continuous flag, resets the system idle timer only once, so the call has to be repeated from
    ''' the timer tick for as long as a run lasts. The returned previous state is ignored.
    ''' </summary>
    <DllImport("kernel32", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
    Private Shared Function SetThreadExecutionState(
        ByVal esFlags As Integer
                                                      ) As Integer

    End Function
    '
    '-----------------------------------------------------------------------------------------------------------------------
    '
    Private Sub CheckLinks_Closed(sender As Object, e As System.EventArgs) Handles MyBase.Closed
        ' Re-enables the main form's check button when this dialog closes, so a check can be
        ' started again from there.
        MainForm.btnCheck.Enabled = True
    End Sub
    '
    '-----------------------------------------------------------------------------------------------------------------------
    ' User asks to quit - while waiting for checking to start
    '
    Private Sub btnExit_Click(sender As System.Object, e As System.EventArgs) Handles btnExit.Click
        ' Closing raises the Closed event, whose handler re-enables the main form's check button.
        Me.Close()
    End Sub
    '
    '-----------------------------------------------------------------------------------------------------------------------
    ' User selects to start checking
    '
    Private Sub btnStart_Click(sender As Object, e As EventArgs) Handles btnStart.Click
        '
        Dim Output As System.IO.StreamWriter
        ' Despite its name this holds the full path of the report file, which is reused at the end
        ' to open the report.
        Dim DatabasePart As String
        Dim OutputNameFileStream As System.IO.FileStream
        Dim tElement As Xml.XmlElement
        Dim strSQL As String
        ' kk indexes rows within a pass; jj and ll are character positions used while scanning
        ' item text in the internal pass.
        Dim rowCount, ii, jj, kk, ll As Integer
        ' Running totals for the whole run, shown in the labels; they are reset to zero before the
        ' first pass.
        Dim weblinkCount, weblinkFailedCount, doclinkCount, docLinkFailedCount As Integer
        Dim internalLinkCount, internalLinkFailedCount As Integer
        Dim userAgent As String
        ' Set by any failure in any pass; it decides at the end whether the report is opened or a
        ' no-problems message is shown.
        Dim failedFlag As Boolean
        '
        Dim checkLinkOutput() As checkItem
        Dim itemURL As String
        Dim checkReferenceError As String
        Dim internalCheckString As String
        '
        Dim widx As Integer
        Dim internalId As String
        Dim myRegistry As RegistryKey
        '
        If Not cbCheckDocument.Checked And Not cbCheckWeb.Checked And Not cbCheckInternal.Checked Then
            MessageBox.Show("You must select at least one type of object to check.", "No selection made", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        ' Range bounds are optional. IsNumeric also accepts decimals, which CInt later rounds with
        ' banker's rounding, so 12.5 becomes 12 and 13.5 becomes 14.
        If txtStartFrom.Text.Trim <> "" AndAlso Not IsNumeric(txtStartFrom.Text) Then
            MessageBox.Show("Starting point must be a number or leave blank", "Input error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            txtStartFrom.Focus()
            Exit Sub
        End If
        If txtEndAt.Text.Trim <> "" AndAlso Not IsNumeric(txtEndAt.Text) Then
            MessageBox.Show("Ending point must be a number or leave blank", "Input error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            txtEndAt.Focus()
            Exit Sub
        End If
        If txtTimeout.Text.Trim <> "" Then
            ' OrElse keeps CInt from running on non-numeric text. A value such as 0.4 passes
            ' IsNumeric but CInt turns it into 0, so it is rejected.
            If Not IsNumeric(txtTimeout.Text) OrElse CInt(txtTimeout.Text) <= 0 Then
                MessageBox.Show("Web timeout must be a positive number or leave blank", "Input error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                txtTimeout.Focus()
                Exit Sub
            End If
        End If
        '
        tElement = xmlControlData.DocumentElement
        ' Disabling Start stops the handler from being entered again while DoEvents pumps messages
        ' during the long check.
        btnStart.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        '
        Try
            ' Both connections are built from the databaseDirectory and databaseName elements of
            ' the control XML, joined with no separator, so the directory text needs its own
            ' trailing separator.
            CheckDB = New liDB(tElement.SelectSingleNode("databaseDirectory").InnerText _
                + tElement.SelectSingleNode("databaseName").InnerText)
            CheckDB2 = New liDB(tElement.SelectSingleNode("databaseDirectory").InnerText _
                + tElement.SelectSingleNode("databaseName").InnerText)
        Catch ex As Exception
            ' This exit returns directly rather than through CloseDown, restoring only the button
            ' and cursor.
            MessageBox.Show("Problem opening the local information database." & ControlChars.CrLf _
                & "Problem is: " & ex.Message, "Database problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
            btnStart.Enabled = True
            Me.Cursor = Cursors.Default
            Exit Sub
        End Try
        '
        ' Initialize the form boxes
        labProgress.Text = ""
        ' Labels are reset so that figures from an earlier run in the same dialog do not carry
        ' over.
        labWebChecked.Text = "Web links checked: 0"
        labWebFailed.Text = "Web links failed: 0"
        labDocumentChecked.Text = "Document links checked: 0"
        labDocumentFailed.Text = "Document links failed: 0"
        labInternalChecked.Text = "Internal links checked: 0"
        labInternalFailed.Text = "Internal links failed: 0"
        labProgressText.Text = "Currently checking:"
        ' Each bar stays hidden until its own pass runs.
        pbDocLinks.Visible = False
        pbWebLinks.Visible = False
        pbInternal.Visible = False
        '
        weblinkCount = 0
        weblinkFailedCount = 0
        doclinkCount = 0
        docLinkFailedCount = 0
        internalLinkCount = 0
        internalLinkFailedCount = 0
        '
        If txtTimeout.Text.Trim() <> "" Then
            ' The box is in seconds and the shared timeout is in milliseconds, so entering 30
            ' stores 30000. A blank box keeps the existing timeout.
            checkLinkTimeOut = CInt(txtTimeout.Text) * 1000
        End If
        ' The value is written back in seconds so the box shows the timeout actually used; because
        ' / gives a Double, 1500 ms shows as 1.5.
        txtTimeout.Text = (checkLinkTimeOut / 1000).ToString
        '
        ' Try and pick up the user agent information from registry
        userAgent = "Mozilla/5.0 (Windows NT 6.1) AppleWebKit/537.11 (KHTML, like Gecko) Chrome/23.0.1271.91 Safari/537.11"
        ' OpenSubKey returns Nothing when a key is absent, so a missing key raises an exception
        ' here that the empty Catch swallows, leaving the built-in user agent in place. GetValue
        ' falls back to the current string when the named value is missing.
        Try
            myRegistry = Registry.CurrentUser.OpenSubKey("Software", False).OpenSubKey("SOLNETIXCommon", False)
            userAgent = myRegistry.GetValue("UserAgent", userAgent)
            myRegistry = Nothing
        Catch
        End Try

        '
        ' Create a new output file, based on the database name.
        ' Delete an existing copy if it exists
        ' Open the file
        DatabasePart = ""
        ' The report is written next to the executable when userDirectory is the startup folder,
        ' and into the user's documents folder otherwise.
        If userDirectory = Application.StartupPath Then
            DatabasePart = Application.StartupPath & "\LinkProblems.txt"
        Else
            DatabasePart = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\LinkProblems.txt"
        End If
        Try
            ' FileMode.Create overwrites any earlier report. The ASCII writer turns any non-ASCII
            ' character in titles or addresses into a question mark.
            OutputNameFileStream = New System.IO.FileStream(DatabasePart, IO.FileMode.Create)
            Output = New System.IO.StreamWriter(OutputNameFileStream, System.Text.Encoding.ASCII)
        Catch ex As Exception
            MessageBox.Show("Problem creating output file: " & DatabasePart & ControlChars.CrLf _
                & "Problem is: " & ex.Message, "Cannot create file", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' CloseDown never touches Output, which is unassigned on this path.
            GoTo CloseDown
        End Try
        '
        ' Write some identifying lines
        Output.WriteLine("Check links run at " & Format(Now, "d MMMM yyyy HH:mm"))
        Output.WriteLine("Check made by the maintenance program " & versionNumber)
        Output.WriteLine("")
        ' Try using the default proxy
        If cbCheckWeb.Checked Then
            ' These settings are process-wide, so they also apply to any later web request the
            ' program makes after this dialog closes. The default proxy is used with the logged-on
            ' user's credentials, and TLS 1.0, 1.1 and 1.2 are all enabled. They are applied only
            ' when web links are being checked.
            Net.GlobalProxySelection.Select = Net.WebProxy.GetDefaultProxy()
            Net.GlobalProxySelection.Select.Credentials = System.Net.CredentialCache.DefaultCredentials
            Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls Or Net.SecurityProtocolType.Tls11 Or Net.SecurityProtocolType.Tls12
        End If
        '
        failedFlag = False
        '
        ' Prevent the PC from sleeping
        timerPreventSleep.Enabled = True
        '
        ' Go through each time - weblinks and reference items
        ' ii is 0 for weblinks and 1 for document links and 2 for internal links
        For ii = 0 To 2
            ' A pass whose box is not ticked is skipped entirely, including the step that fills
            ' its progress bar.
            If (ii = 0 AndAlso cbCheckWeb.Checked) OrElse (ii = 1 AndAlso cbCheckDocument.Checked) OrElse (ii = 2 AndAlso cbCheckInternal.Checked) Then
                ' Select all relevant links. Sort into order
                strSQL = ""
                ' The internal pass reads the item text itself. Its bounds are joined so that
                ' WHERE is written only when at least one bound is given: start 10 and end 20 give
                ' WHERE ItemId >= 10 AND ItemId <= 20, end 20 alone gives WHERE ItemId <= 20, and
                ' no bounds give no WHERE.
                If ii = 2 Then
                    strSQL = strSQL & "SELECT ItemId, ItemTitle, ItemText FROM LIEntry "
                    If txtStartFrom.Text.Trim <> "" Then
                        strSQL = strSQL & "WHERE ItemId >= " & CInt(txtStartFrom.Text).ToString & " "
                        If txtEndAt.Text.Trim <> "" Then
                            strSQL = strSQL & "AND "
                        End If
                    Else
                        If txtEndAt.Text.Trim <> "" Then
                            strSQL = strSQL & "WHERE "
                        End If
                    End If
                    If txtEndAt.Text.Trim <> "" Then
                        strSQL = strSQL & "ItemId <= " & CInt(txtEndAt.Text).ToString & " "
                    End If
                    strSQL = strSQL & "ORDER BY ItemId"
                Else
                    ' Link passes join LILink to LIEntry to get the title. The WebLink filter
                    ' always supplies the WHERE, so the optional bounds are appended with AND.
                    ' Rows are ordered by Address, so the report lists failures in address order
                    ' rather than by item.
                    strSQL = strSQL & "Select LILink.ItemId, LILink.SequenceNumber, LILink.WebLink, LILink.Address, LIEntry.ItemTitle "
                    strSQL = strSQL & "FROM LILink INNER JOIN LIEntry ON LILink.ItemId = LIEntry.ItemId "
                    If ii = 0 Then
                        strSQL = strSQL & "WHERE [WebLink] = True "
                    Else
                        strSQL = strSQL & "WHERE [WebLink] = False "
                    End If
                    If txtStartFrom.Text.Trim <> "" Then
                        strSQL = strSQL & "AND LILink.ItemId >= " & CInt(txtStartFrom.Text).ToString & " "
                    End If
                    If txtEndAt.Text.Trim <> "" Then
                        strSQL = strSQL & "AND LILink.ItemId <= " & CInt(txtEndAt.Text).ToString & " "
                    End If
                    strSQL = strSQL & "ORDER BY [Address]"
                End If
                '
                Try
                    ' Runs the whole pass query on CheckDB; the rows are then read in the block
                    ' below.
                    CheckDB.ExecuteToResults(strSQL)
                Catch ex As Exception
                    ' On a query failure, the report written so far is closed and the run ends
                    ' through CloseDown, leaving any later passes unrun.
                    timerPreventSleep.Enabled = False
                    MessageBox.Show("Problem getting data from the database using: " & CheckDB.CommandText & ControlChars.CrLf _
                        & "Problem is: " & ex.Message, "Database problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    btnStart.Enabled = True
                    Me.Cursor = Cursors.Default
                    Output.Close()
                    GoTo CloseDown
                End Try
                '
                If CheckDB.HasRows Then
                    If ii = 0 Then
                        Output.WriteLine("")
                        Output.WriteLine("Checking web links from: '{0}' to: '{1}'", txtStartFrom.Text, txtEndAt.Text)
                        Output.WriteLine("")
                    ElseIf ii = 1 Then
                        Output.WriteLine("")
                        Output.WriteLine("Checking document links from: '{0}' to: '{1}'", txtStartFrom.Text, txtEndAt.Text)
                        Output.WriteLine("")
                    Else
                        Output.WriteLine("")
                        Output.WriteLine("Checking internal links from: '{0}' to: '{1}'", txtStartFrom.Text, txtEndAt.Text)
                        Output.WriteLine("")
                    End If
                    ' count the number of rows and dimension an array for the data
                    rowCount = 0
                    With CheckDB
                        ' Every row is copied into the array and the result set is closed before
                        ' any link is checked, so no reader is left open during the slow web and
                        ' file checks.
                        Do While .Read()
                            ' ReDim Preserve grows the array by one element per row, so 5 rows
                            ' leave 5 elements indexed 0 to 4. In a later pass, the first ReDim to
                            ' index 0 cuts the array back to a single element.
                            ReDim Preserve checkLinkOutput(rowCount)
                            checkLinkOutput(rowCount).ItemId = .GetInt32(.GetOrdinal("ItemId"))
                            checkLinkOutput(rowCount).ItemTitle = .GetString(.GetOrdinal("ItemTitle"))
                            ' ItemText is read only in the internal pass, and SequenceNumber and
                            ' Address only in link passes, matching the columns each query
                            ' selects.
                            If ii = 2 Then
                                checkLinkOutput(rowCount).ItemText = .GetString(.GetOrdinal("ItemText"))
                            Else
                                ' SequenceNumber is read as a 16-bit integer.
                                checkLinkOutput(rowCount).SequenceNumber = CheckDB.GetInt16(.GetOrdinal("SequenceNumber"))
                                checkLinkOutput(rowCount).Address = .GetString(.GetOrdinal("Address"))
                            End If
                            rowCount = rowCount + 1
                        Loop
                        .CloseResults()
                    End With
                    ' Initialise a progress bar
                    If ii = 0 Then
                        With pbWebLinks
                            .Minimum = 0
                            ' Maximum is the row count, but Value is set to kk, which reaches only
                            ' rowCount - 1. The bar therefore stops one step short until it is set
                            ' full after the pass.
                            .Maximum = rowCount
                            .Value = 0
                            .Visible = True
                        End With
                    ElseIf ii = 1 Then
                        With pbDocLinks
                            .Minimum = 0
                            .Maximum = rowCount
                            .Value = 0
                            .Visible = True
                        End With
                    Else
                        With pbInternal
                            .Minimum = 0
                            .Maximum = rowCount
                            .Value = 0
                            .Visible = True
                        End With
                    End If
                    '
                    ' Now at last, work through the data
                    For kk = 0 To rowCount - 1
                        '
                        If ii = 0 Or ii = 1 Then
                            ' Labels treat an ampersand as a mnemonic marker, so each one is
                            ' doubled to show literally: a&b becomes a&&b and displays as a&b.
                            labProgress.Text = checkLinkOutput(kk).Address.Replace("&", "&&")
                            System.Windows.Forms.Application.DoEvents()
                            If ii = 0 Then
                                pbWebLinks.Value = kk
                            Else
                                pbDocLinks.Value = kk
                            End If
                            If ii = 0 Then
                                '
                                ' check web links
                                '
                                weblinkCount = weblinkCount + 1
                                labWebChecked.Text = "Web links checked: " & weblinkCount.ToString
                                System.Windows.Forms.Application.DoEvents()
                                '
                                ' If the weblink begins with 'solnetix?' then skip it
                                ' Otherwise, try and open a web stream to discover if it exists
                                itemURL = checkLinkOutput(kk).Address
                                ' now sort out if we have an item reference which does not start with HTTP://
                                If Not itemURL.ToUpper.StartsWith("HTTP://") AndAlso Not itemURL.ToUpper.StartsWith("HTTPS://") Then
                                    itemURL = "http://" & itemURL
                                End If
                                ' Addresses whose marker is followed by a question mark are
                                ' searches and are skipped: they count as checked but are never
                                ' tested or failed.
                                If Not itemURL.ToUpper.StartsWith("HTTP://SOLNETIX?") Then
                                    '
                                    ' It is an internal link. Check that we can find the entry pointed to
                                    If itemURL.ToUpper.StartsWith("HTTP://SOLNETIX") Then
                                        checkReferenceError = ""
                                        widx = itemURL.ToUpper.IndexOf("SOLNETIX") + 8
                                        If widx >= itemURL.Length Then
                                            ' Catch selection of just http://SOLNETIX string
                                            checkReferenceError = "Internal link is missing its database reference or search parameter"
                                        Else
                                            internalId = itemURL.Substring(widx)
                                            ' IsNumeric also accepts forms such as 4.2, on which
                                            ' Integer.Parse throws; that exception is caught below
                                            ' and reported as a lookup problem.
                                            If Not IsNumeric(internalId) Then
                                                checkReferenceError = "Internal link has a non-numeric reference number"
                                            Else
                                                Try
                                                    ' The entry counts as found if constructing LIEntry
                                                    ' on CheckDB2 succeeds; the object itself is
                                                    ' discarded, and any exception becomes the failure
                                                    ' reason.
                                                    Dim checkItem As New LIEntry(Integer.Parse(internalId), CheckDB2)
                                                Catch ex As Exception
                                                    checkReferenceError = "Problem getting item pointed to by the link: " & ex.Message
                                                End Try
                                            End If
                                        End If
                                        ' An empty error string means the reference resolved.
                                        If checkReferenceError <> "" Then
                                            Output.WriteLine("Database Id: {0} Item: {1}", checkLinkOutput(kk).ItemId.ToString, checkLinkOutput(kk).ItemTitle)
                                            Output.WriteLine("   Web link: {0} {1} failed: {2}", checkLinkOutput(kk).SequenceNumber.ToString, checkLinkOutput(kk).Address, checkReferenceError)
                                            weblinkFailedCount = weblinkFailedCount + 1
                                            labWebFailed.Text = "Web links failed: " & weblinkFailedCount.ToString
                                            System.Windows.Forms.Application.DoEvents()
                                            failedFlag = True
                                        End If
                                    Else
                                        ' An external or general web link; try to establish that it exists
                                        Dim request As Net.HttpWebRequest = Nothing

                                        ' create web request object for each web site
                                        Try
                                            ' Create throws for an address that is not a valid
                                            ' URI. That counts as a failure, and request stays
                                            ' Nothing, so nothing is sent.
                                            request = Net.WebRequest.Create(itemURL)
                                        Catch ex As Exception
                                            Output.WriteLine("Database Id: {0} Item: {1}", checkLinkOutput(kk).ItemId.ToString, checkLinkOutput(kk).ItemTitle)
                                            Output.WriteLine("   Web link: {0} {1} failed request creation: {2}", checkLinkOutput(kk).SequenceNumber.ToString, checkLinkOutput(kk).Address, ex.Message)
                                            Output.WriteLine(ex.Message)
                                            Output.WriteLine(ex.StackTrace)
                                            If ex.InnerException IsNot Nothing Then
                                                Output.WriteLine("--------------inner exception-------------------")
                                                Output.WriteLine(ex.InnerException.Message)
                                                Output.WriteLine(ex.InnerException.StackTrace)
                                            End If
                                            Output.WriteLine("------------------------------------------------")
                                            weblinkFailedCount = weblinkFailedCount + 1
                                            labWebFailed.Text = "Web links failed: " & weblinkFailedCount.ToString
                                            System.Windows.Forms.Application.DoEvents()
                                            failedFlag = True
                                        End Try

                                        If request IsNot Nothing Then
                                            ' set options on request object
                                            ' we need to set a user agent so web sites accept the request
                                            request.UserAgent = userAgent
                                            ' force the request to use HTTP 1.0 so we are not sent chunked responses
                                            request.ProtocolVersion = Net.HttpVersion.Version10
                                            ' no point for our purposes in keeping the session open so close connection after response
                                            request.KeepAlive = False
                                            ' follow redirects 
                                            request.AllowAutoRedirect = True
                                            ' time-out value is in milliseconds
                                            request.Timeout = checkLinkTimeOut
                                            ' Some web servers send Uncompressed content, Partial content if the accept attribute is not present but Firefox sends that and we need to replicate it in order to see what it gets
                                            request.Accept = "text/html,application/xhtml+xml,application/xml;q=0.9,*/*;q=0.8"

                                            ' now try to retrieve the object targeted by the URL by sending a request to the web server
                                            ' if the object cannot be retrieved, report it
                                            Try
                                                ' GetResponse throws for error status codes, name
                                                ' lookup failures and timeouts, so any exception
                                                ' here is treated as a broken link. A successful
                                                ' response is closed straight away to free the
                                                ' connection.
                                                Dim response As Net.HttpWebResponse = request.GetResponse()
                                                response.Close()
                                            Catch ex As Exception
                                                Output.WriteLine("Database Id: {0} Item: {1}", checkLinkOutput(kk).ItemId.ToString, checkLinkOutput(kk).ItemTitle)
                                                Output.WriteLine("   Web link: {0} {1} failed request execution: {2}", checkLinkOutput(kk).SequenceNumber.ToString, checkLinkOutput(kk).Address, ex.Message)
                                                ' The message and stack trace, plus those of any
                                                ' inner exception, go into the report to help
                                                ' diagnose the failure.
                                                Output.WriteLine(ex.Message)
                                                Output.WriteLine(ex.StackTrace)
                                                If ex.InnerException IsNot Nothing Then
                                                    Output.WriteLine("--------------inner exception-------------------")
                                                    Output.WriteLine(ex.InnerException.Message)
                                                    Output.WriteLine(ex.InnerException.StackTrace)
                                                End If
                                                Output.WriteLine("------------------------------------------------")
                                                weblinkFailedCount = weblinkFailedCount + 1
                                                labWebFailed.Text = "Web links failed: " & weblinkFailedCount.ToString
                                                System.Windows.Forms.Application.DoEvents()
                                                failedFlag = True
                                            End Try
                                        End If
                                    End If
                                End If
                            Else
                                '
                                ' Check document links
                                doclinkCount = doclinkCount + 1
                                labDocumentChecked.Text = "Document links checked: " & doclinkCount.ToString
                                System.Windows.Forms.Application.DoEvents()
                                Try
                                    ' File.Exists returns False rather than throwing for missing,
                                    ' inaccessible or malformed paths, and also for a path that
                                    ' names a folder, so all of these are reported as not
                                    ' existing. The Catch handles any other exception.
                                    If Not IO.File.Exists(checkLinkOutput(kk).Address) Then
                                        Output.WriteLine("Database Id: {0} Item: {1}", checkLinkOutput(kk).ItemId.ToString, checkLinkOutput(kk).ItemTitle)
                                        Output.WriteLine("   Document link: {0} {1} does not exist", checkLinkOutput(kk).SequenceNumber.ToString, checkLinkOutput(kk).Address)
                                        docLinkFailedCount = docLinkFailedCount + 1
                                        labDocumentFailed.Text = "Document links failed: " & docLinkFailedCount.ToString
                                        System.Windows.Forms.Application.DoEvents()
                                        failedFlag = True
                                    End If
                                Catch ex As Exception
                                    Output.WriteLine("DRef: {0} Item: {1}", checkLinkOutput(kk).ItemId.ToString, checkLinkOutput(kk).ItemTitle)
                                    Output.WriteLine("   Document link: {0} {1} failed: {2}", checkLinkOutput(kk).SequenceNumber.ToString, checkLinkOutput(kk).Address, ex.Message)
                                    docLinkFailedCount = docLinkFailedCount + 1
                                    labDocumentFailed.Text = "Document links failed: " & docLinkFailedCount.ToString
                                    System.Windows.Forms.Application.DoEvents()
                                    failedFlag = True
                                End Try
                            End If
                        Else
                            '
                            ' The internal links
                            labProgress.Text = "Checking entry: " & checkLinkOutput(kk).ItemId.ToString
                            System.Windows.Forms.Application.DoEvents()
                            pbInternal.Value = kk
                            ' Each scanned entry counts as one internal check however many
                            ' references its text holds, while each bad reference adds one
                            ' failure, so failures can exceed checks.
                            internalLinkCount = internalLinkCount + 1
                            labInternalChecked.Text = "Internal links checked: " & internalLinkCount.ToString
                            System.Windows.Forms.Application.DoEvents()
                            ' Get a string containing all the HTML HREF items in the 
                            internalCheckString = checkLinkOutput(kk).ItemText
                            ' The text is scanned one character at a time, and the match ignores
                            ' case because of ToLower. The scan goes on while a link with a one-character
                            ' id still fits, so item text shorter than 16 characters runs no iterations.
                            For jj = 0 To internalCheckString.Length - 16
                                ' Position jj + 15 is the character just past the 15-character
                                ' prefix. A question mark there marks a search, which is skipped.
                                If internalCheckString.Substring(jj).ToLower.StartsWith("http://solnetix") AndAlso (internalCheckString.Substring(jj + 15, 1) <> "?") Then
                                    ' Found an intenal link and it is not a search
                                    internalId = ""
                                    ' The id runs from just past the prefix up to the first single
                                    ' quote, double quote or > character, or to the end of the
                                    ' text. For text href='<prefix>57'> the id is 57.
                                    For ll = jj + 15 To internalCheckString.Length - 1
                                        If internalCheckString.Substring(ll, 1) = "'" _
                                            OrElse internalCheckString.Substring(ll, 1) = """" _
                                            OrElse internalCheckString.Substring(ll, 1) = ">" Then
                                            Exit For
                                        Else
                                            internalId = internalId & internalCheckString.Substring(ll, 1)
                                        End If
                                    Next

                                    '
                                    ' Now see if this is a valid ID
                                    checkReferenceError = ""
                                    ' An empty id, as when the prefix is directly followed by a
                                    ' quote, or an id with other characters before the delimiter,
                                    ' such as 57#top, is reported without any lookup.
                                    If internalId = "" OrElse Not IsNumeric(internalId) Then
                                        checkReferenceError = "Internal item reference is missing its id, or it is not numeric"
                                    Else
                                        Try
                                            ' This is the same existence test as in the web pass:
                                            ' the lookup either constructs or throws, and a throw
                                            ' is recorded as the reason.
                                            Dim checkItem As New LIEntry(Integer.Parse(internalId), CheckDB2)
                                        Catch ex As Exception
                                            checkReferenceError = "Problem getting item pointed to by the link: " & ex.Message
                                        End Try
                                    End If
                                    If checkReferenceError <> "" Then
                                        ' The report line names the entry that contains the bad
                                        ' reference, but not the reference text itself.
                                        Output.WriteLine("Database Id: {0} Item: {1}", checkLinkOutput(kk).ItemId.ToString, checkLinkOutput(kk).ItemTitle)
                                        Output.WriteLine("   Internal web link problem: {0}", checkReferenceError)
                                        internalLinkFailedCount = internalLinkFailedCount + 1
                                        labInternalFailed.Text = "Internal links failed: " & internalLinkFailedCount.ToString
                                        System.Windows.Forms.Application.DoEvents()
                                        failedFlag = True
                                    End If
                                End If
                            Next

                        End If
                    Next

                Else
                    ' No rows
                    CheckDB.CloseResults()
                End If
                '
                ' Finishing checking a specific time
                If ii = 0 Then
                    ' Each pass that ran leaves its bar visible and full, even when the pass found
                    ' no rows.
                    With pbWebLinks
                        .Visible = True
                        .Minimum = 0
                        .Maximum = 100
                        .Value = 100
                    End With
                ElseIf ii = 1 Then
                    With pbDocLinks
                        .Visible = True
                        .Minimum = 0
                        .Maximum = 100
                        .Value = 100
                    End With
                Else
                    With pbInternal
                        .Visible = True
                        .Minimum = 0
                        .Maximum = 100
                        .Value = 100
                    End With
                End If
            End If
        Next
        ' This is reached only when every selected pass has finished. The report is closed here so
        ' that it can be opened for viewing below.
        Output.WriteLine("")
        Output.WriteLine("End of report")
        Output.Close()
        labProgress.Text = ""
        labProgressText.Text = ""
        System.Windows.Forms.Application.DoEvents()
        ' The keep-awake timer is stopped once all passes are done.
        timerPreventSleep.Enabled = False
        '
        ' Show the error file?
        If failedFlag Then
            Try
                ' Process.Start on a text file opens it in the application associated with that
                ' file type. When nothing failed, the report is still left on disk but is not
                ' shown.
                System.Diagnostics.Process.Start(DatabasePart)
            Catch ex As Exception
                MessageBox.Show("Problem showing the problem report." & ControlChars.CrLf _
                    & "Problem is: " & ex.Message, "Cannot show problem report", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Else
            MessageBox.Show("No problems found.", "No problems", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        '
        ' Ran into difficulty here. The user had a previous version and the check link database was corrupted. There was no clear
        ' indication of this until Access ran out of memory.
        ' At the end of the checking process the database must be closed and reopened rather than leaving it partly opened.
CloseDown:
        ' This is the common exit for the normal end and for report or query failures. Each close
        ' is wrapped separately so that a failure on one connection does not stop the other from
        ' closing, and the fields are cleared so the next run builds fresh connections.
        timerPreventSleep.Enabled = False
        Try
            ' Results may already be closed at this point; any exception from closing them again
            ' is ignored.
            CheckDB.CloseResults()
        Catch ex As Exception
        End Try
        Try
            CheckDB.Close()
        Catch ex As Exception
        End Try
        CheckDB = Nothing
        Try
            CheckDB2.Close()
        Catch ex As Exception
        End Try
        CheckDB2 = Nothing
        '
        btnStart.Enabled = True
        Me.Cursor = Cursors.Default
    End Sub
    '
    ' Respond to a load event. Set the scale factor.
    '
    Private Sub CheckLinks_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        '
        HelpProvider.HelpNamespace = Application.StartupPath & "/ValvaRio.chm"
        '
        ScaleForm(Me, currentScaleFactor, False)
        ' Shows the current shared timeout in seconds; 30000 ms appears as 30.
        txtTimeout.Text = (checkLinkTimeOut / 1000).ToString
    End Sub
    '
    '-----------------------------------------------------------------------------------------------------------------------
    ' help button
    '
    Private Sub btnHelp_Click(sender As System.Object, e As System.EventArgs) Handles btnHelp.Click
        ' Opens the Check.htm topic of the help file that sits beside the executable.
        System.Windows.Forms.Help.ShowHelp(Me, Application.StartupPath & "/ValvaRio.chm", HelpNavigator.Topic, "Check.htm")
    End Sub
    '
    ' To stop sleep, this thread switch is called each 30 secs
    '
    Private Sub timerPreventSleep_Tick(sender As System.Object, e As System.EventArgs) Handles timerPreventSleep.Tick
        ' Each tick resets the idle timer once. The Start handler turns the timer on before the
        ' passes and off when they end.
        SetThreadExecutionState(ES_SYSTEM_REQUIRED)
    End Sub

End Class
