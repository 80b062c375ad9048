' Checks the web links returned by a remote web service and writes each broken one to a text
' report in the user's Documents folder. Start validates the form inputs, locks the controls and
' saves the URL and timeout to the registry. It then fetches the link list for an optional id
' range and checks each link by its kind: internal item references and document-library files are
' asked of the service, and any other link is fetched with an HTTP request. A timer keeps the
' machine awake while the loop runs, and the report is opened only if some link failed. Unhandled
' exceptions are logged to a file and close the program.
Imports System.IO
Imports System.Xml
Imports System.Text
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Web.UI
Imports System.Web.Mail
Imports System.Threading
Imports System.Net
Imports Microsoft.Win32
Imports System.Runtime.InteropServices

Public Class Main

    ''' <summary>
    ''' This is the Windows ES_SYSTEM_REQUIRED flag. Passing it alone to SetThreadExecutionState
    ''' resets the system idle timer once, so it has to be sent again at intervals to keep the
    ''' machine from sleeping.
    ''' </summary>
    Private Const ES_SYSTEM_REQUIRED As Integer = 1

    ''' <summary>
    ''' Declares the kernel32 SetThreadExecutionState API. It is called only from the keep-awake
    ''' timer tick, and its return value is ignored.
    ''' </summary>
    <DllImport("kernel32", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)> _
    Private Shared Function SetThreadExecutionState(ByVal esFlags As Integer) As Integer

    End Function 'SetThreadExecutionState

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The exception handlers are attached before anything else, so a failure while the saved
    ''' settings load is still logged. The timeout default is applied after the registry values are
    ''' read, so an empty or missing saved timeout becomes 20 seconds.
    ''' </summary>
    Private Sub Main_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Write details of unhandled exceptions to log file
        AddHandler AppDomain.CurrentDomain.UnhandledException, _
        New UnhandledExceptionEventHandler(AddressOf HandleUnhandledException)

        'Write details of unhandled threading exceptions to log file
        AddHandler Application.ThreadException, _
        New ThreadExceptionEventHandler(AddressOf HandleThreadException)

        Call GetEnteredValues()

        If txtTimeout.Text.Trim = "" Then
            txtTimeout.Text = "20"
        End If

        labVersion.Text = versionNumber

    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click

        Application.Exit()

    End Sub

    ''' <summary>
    ''' Runs the whole check synchronously on the UI thread. Every failed validation returns before
    ''' DisableFields, so the form stays editable. After DisableFields, each return path calls
    ''' EnableFields again.
    ''' </summary>
    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click

        If txtUrl.Text.Trim = "" Then
            MessageBox.Show("You must specify the Local Information System web site", "Missing data", MessageBoxButtons.OK, MessageBoxIcon.Error)
            txtUrl.Focus()
            Exit Sub
        End If

        ' A blank start or end field leaves its bound at 0, and that 0 is sent to GetWebReferences
        ' as is. A filled-in bound must be numeric and at least 1.
        Dim startAt As Integer = 0
        Dim endAt As Integer = 0

        If txtUserId.Text.Trim = "" Then
            MessageBox.Show("You must specify a user id", "Missing data", MessageBoxButtons.OK, MessageBoxIcon.Error)
            txtUserId.Focus()
            Exit Sub
        End If

        If txtPassword.Text.Trim = "" Then
            MessageBox.Show("You must specify a password", "Missing data", MessageBoxButtons.OK, MessageBoxIcon.Error)
            txtPassword.Focus()
            Exit Sub
        End If

        If txtStartFrom.Text.Trim <> "" Then
            If Not IsNumeric(txtStartFrom.Text.Trim) Then
                MessageBox.Show("You have specified a non-numeric start id", "Missing data", MessageBoxButtons.OK, MessageBoxIcon.Error)
                txtStartFrom.Focus()
                Exit Sub
            End If
            If CInt(txtStartFrom.Text.Trim) <= 0 Then
                MessageBox.Show("The start id must be greater than zero", "Missing data", MessageBoxButtons.OK, MessageBoxIcon.Error)
                txtStartFrom.Focus()
                Exit Sub
            End If
            startAt = CInt(txtStartFrom.Text.Trim)
        End If

        If txtEndAt.Text.Trim <> "" Then
            If Not IsNumeric(txtEndAt.Text.Trim) Then
                MessageBox.Show("You have specified a non-numeric end id", "Missing data", MessageBoxButtons.OK, MessageBoxIcon.Error)
                txtEndAt.Focus()
                Exit Sub
            End If
            If CInt(txtEndAt.Text.Trim) <= 0 Then
                MessageBox.Show("The end id must be greater than zero", "Missing data", MessageBoxButtons.OK, MessageBoxIcon.Error)
                txtEndAt.Focus()
                Exit Sub
            End If
            endAt = CInt(txtEndAt.Text.Trim)
        End If

        ' The blank timeout is defaulted again here, because the user may have cleared the field
        ' since the form loaded.
        If txtTimeout.Text.Trim = "" Then
            txtTimeout.Text = "20"
        End If
        ' OrElse skips CInt when the text is not numeric, which avoids a conversion exception. For
        ' example, "abc" and "0" are both rejected.
        If Not IsNumeric(txtTimeout.Text) OrElse CInt(txtTimeout.Text) <= 0 Then
            MessageBox.Show("Web timeout must be a positive number or leave blank", "Input error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            txtTimeout.Focus()
            Exit Sub
        End If

        Call DisableFields()

        ' The settings are saved only after every check has passed, so the registry holds only a
        ' URL and a positive timeout.
        Call SaveEnteredValues()

        Dim LinkFile As String
        Dim iCount As Integer
        Dim ix As Integer
        Dim webLinks() As LIS.WebReference
        Dim webService As LIS.LISService
        Dim webRequest As System.Net.HttpWebRequest
        Dim webResponse As System.Net.HttpWebResponse
        Dim outputFile As IO.FileStream
        Dim sw As IO.StreamWriter
        ' This fallback browser identity is used unless the registry supplies another one.
        Dim webClientUserAgent As String = "Mozilla/5.0 (Windows NT 6.1) AppleWebKit/537.11 (KHTML, like Gecko) Chrome/23.0.1271.91 Safari/537.11"
        Dim sCheckFile As String
        Dim LISLinksFound As Boolean

        Dim attachmentName As String

        'Set the user agent to Chrome on Windows 7 64-bit
        Try
            ' Reads an optional UserAgent value from a shared key under Software. If the key is
            ' missing, OpenSubKey returns Nothing and the next call throws. The empty Catch then
            ' keeps the default string.
            Dim RegistryKey As Microsoft.Win32.RegistryKey = Registry.CurrentUser.OpenSubKey("Software", False)
            RegistryKey = RegistryKey.OpenSubKey("SOLNETIXCommon", False)
            webClientUserAgent = RegistryKey.GetValue("UserAgent")

            RegistryKey = Nothing
        Catch
        End Try

        webService = New LIS.LISService

        'Set to the test url
        Try
            ' Assigning the proxy's Url can throw for a malformed address. That case is reported
            ' as a URL problem before any network call is made.
            webService.Url = txtUrl.Text
        Catch ex As Exception
            MessageBox.Show("The URL you entered is invalid" & Environment.NewLine & "Problem is: " & ex.Message, _
                "URL Problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
            txtUrl.Focus()
            Call EnableFields()
            Exit Sub
        End Try

        Call ShowProgress("Getting web links fron the web site")

        ' Makes the system default proxy, with the logged-on user's credentials, the global proxy.
        ' Both the service calls and the per-link requests below then go through it.
        Net.GlobalProxySelection.Select = WebProxy.GetDefaultProxy()
        Net.GlobalProxySelection.Select.Credentials = Net.CredentialCache.DefaultCredentials

        'Call webService
        Try
            webLinks = webService.GetWebReferences(txtUserId.Text.Trim, txtPassword.Text.Trim, startAt, endAt)
        Catch ex As Exception
            ' Failures are told apart only by their message text. If the message contains "invalid
            ' user", the credentials are blamed; any other failure is reported as a site problem.
            If ex.Message.ToLower.IndexOf("invalid user") >= 0 Then
                MessageBox.Show("Invalid user id and/or password.", "Invalid request", MessageBoxButtons.OK, MessageBoxIcon.Error)
                txtUserId.Focus()
                EnableFields()
                Exit Sub
            End If
            MessageBox.Show("Problem getting the web reference list from the web site" & Environment.NewLine & _
                "Problem is: " & ex.Message, "Web Site Problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
            txtUrl.Focus()
            EnableFields()
            Exit Sub
        End Try
        ' An empty list ends the run before the report file is created, so an earlier report stays
        ' on disk.
        If webLinks.Length < 1 Then
            MessageBox.Show("There are no references in the specified range", "Nothing to do", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Call EnableFields()
            Exit Sub
        End If

        iCount = 0
        Dim failedCount As Integer = 0

        labWebChecked.Text = "Web links checked: " & iCount.ToString
        labWebFailed.Text = "Web links failed: " & failedCount.ToString
        pbWebLinks.Minimum = 0
        ' The maximum equals the link count, and each pass sets Value to ix + 1. The bar therefore
        ' reaches full exactly on the last link and never goes past Maximum.
        pbWebLinks.Maximum = webLinks.Length
        pbWebLinks.Value = 0
        pbWebLinks.Visible = True

        LinkFile = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\LinkProblems.txt"
        Try
            ' FileMode.Create overwrites the report from the previous run, so the file only ever
            ' describes the latest check.
            outputFile = New FileStream(LinkFile, FileMode.Create)
            sw = New StreamWriter(outputFile, System.Text.ASCIIEncoding.ASCII)
        Catch ex As Exception
            MessageBox.Show("Problem creating output file: " & LinkFile & vbCrLf & _
                "Problem is: " & ex.Message, "Cannot create file", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Call EnableFields()
            Exit Sub
        End Try
        sw.WriteLine("Check links run at " & Format(Now(), "d MMMM yyyy HH:mm"))
        sw.WriteLine("Check made by CheckLIWebLinks " & versionNumber)
        sw.WriteLine("")
        LISLinksFound = False

        ' Lets HTTPS checks negotiate TLS 1.2, 1.1 or 1.0 instead of only the runtime's default
        ' protocols.
        Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12 Or Net.SecurityProtocolType.Tls11 Or Net.SecurityProtocolType.Tls

        ' Turns on the keep-awake ticks only for the long loop. They are turned off again once the
        ' report is closed.
        timerPreventSleep.Enabled = True
        Dim sExtraLocation As String

        For ix = 0 To webLinks.Length - 1
            ' A label treats & as a mnemonic marker, so each ampersand is doubled to show the URL
            ' as written.
            labProgress.Text = webLinks(ix).Url.Replace("&", "&&")

            pbWebLinks.Value = ix + 1
            Application.DoEvents()
            iCount = iCount + 1
            labWebChecked.Text = "Web links checked: " & iCount.ToString
            Application.DoEvents()

            sCheckFile = webLinks(ix).Url

            If Not sCheckFile.ToUpper.StartsWith("HTTP://") _
                    AndAlso Not sCheckFile.ToUpper.StartsWith("HTTPS://") _
                    AndAlso Not sCheckFile.ToUpper.StartsWith("DOCLIB:") Then
                sCheckFile = "http://" & sCheckFile
            End If

            ' The upper-cased internal prefix is exactly 15 characters long, so index 15 is the
            ' first character after it.
            If sCheckFile.ToUpper.StartsWith("HTTP://SOLNETIX") Then
                ' A ? right after the prefix marks a search link. It is skipped entirely, so it is
                ' neither counted as a failure nor written to the report.
                If sCheckFile.Length > 15 AndAlso sCheckFile.Substring(15, 1) = "?" Then
                    'Just runs a search so don't follow it
                    GoTo NextLink
                End If
                sExtraLocation = ""
                ' Copies everything after the prefix. For example, the prefix followed by 123
                ' gives "123", which is looked up as entry 123. The prefix alone gives "", and
                ' that is reported as a missing id.
                For ixExtract As Integer = 15 To sCheckFile.Length - 1
                    sExtraLocation = sExtraLocation & sCheckFile.Substring(ixExtract, 1)
                Next
                Dim sProblem As String = ""
                If sExtraLocation = "" OrElse Not IsNumeric(sExtraLocation) Then
                    sProblem = "Internal item reference: " & sCheckFile & " is missing its id, or it is not numeric"
                Else
                    ' Integer.Parse is reached only once IsNumeric has passed. The service then
                    ' decides whether the referenced item exists for these credentials.
                    If Not webService.IsEntryInDatabase(txtUserId.Text.Trim, txtPassword.Text.Trim, Integer.Parse(sExtraLocation)) Then
                        sProblem = "Problem getting item pointed to by the link: " & sCheckFile
                    End If
                End If
                If sProblem <> "" Then
                    sw.WriteLine("Database Id: {0} Item: {1}", webLinks(ix).ItemId.ToString, webLinks(ix).ItemTitle)
                    sw.WriteLine("   Internal web link problem: {0}", sProblem)
                    failedCount = failedCount + 1
                    labWebFailed.Text = "Web links failed: " & failedCount.ToString
                    Application.DoEvents()
                    LISLinksFound = True
                End If
            ElseIf sCheckFile.ToLower.StartsWith("doclib:") AndAlso sCheckFile.Length > 7 Then
                ' Length > 7 requires a name after "doclib:". For example, "doclib:minutes.doc"
                ' asks the service about "minutes.doc". A bare "doclib:" skips this branch and
                ' falls through to the HTTP check.
                If Not webService.IsAttachmentPresent(txtUserId.Text, txtPassword.Text, sCheckFile.Substring(7)) Then
                    sw.WriteLine("Database Id: {0} Item: {1}", webLinks(ix).ItemId.ToString, webLinks(ix).ItemTitle)
                    sw.WriteLine("   File: {0} doesn't exist in the document library", sCheckFile.Substring(7))
                    failedCount = failedCount + 1
                    labWebFailed.Text = "Web links failed: " & failedCount.ToString
                    Application.DoEvents()
                    LISLinksFound = True
                End If
                'GetAttachment.aspx?f=
            ElseIf sCheckFile.ToLower.IndexOf("getattachment.aspx?f=") >= 0 Then
                ' The pattern "getattachment.aspx?f=" is 21 characters long, so adding 21 to its
                ' position gives the file name. For example, ".../GetAttachment.aspx?f=report.pdf"
                ' yields "report.pdf". The search is case-insensitive.
                attachmentName = sCheckFile.Substring(sCheckFile.ToLower.IndexOf("getattachment.aspx?f=") + 21)
                If Not webService.IsAttachmentPresent(txtUserId.Text, txtPassword.Text, attachmentName) Then
                    sw.WriteLine("Database Id: {0} Item: {1}", webLinks(ix).ItemId.ToString, webLinks(ix).ItemTitle)
                    sw.WriteLine("   File: {0} doesn't exist in the document library", attachmentName)
                    failedCount = failedCount + 1
                    labWebFailed.Text = "Web links failed: " & failedCount.ToString
                    Application.DoEvents()
                    LISLinksFound = True
                End If
            Else
                webRequest = Nothing
                Try
                    ' Create throws for a URL it cannot parse or a scheme it does not support.
                    ' That counts as a failed link, and webRequest stays Nothing so no request is
                    ' sent.
                    webRequest = HttpWebRequest.Create(sCheckFile)
                Catch ex As Exception
                    sw.WriteLine("Database Id: {0} Item: {1}", webLinks(ix).ItemId.ToString, webLinks(ix).ItemTitle)
                    sw.WriteLine("   Web link: {0} {1} failed: {2}", webLinks(ix).SequenceNumber.ToString, webLinks(ix).Url, ex.Message)
                    failedCount = failedCount + 1
                    labWebFailed.Text = "Web links failed: " & failedCount.ToString
                    Application.DoEvents()
                    LISLinksFound = True
                End Try
                If Not webRequest Is Nothing Then
                    ' Set up protected web request
                    webRequest.UserAgent = webClientUserAgent
                    ' Uses HTTP/1.0 with keep-alive off, so each link gets its own connection.
                    ' Redirects are followed, so only the final target decides success.
                    webRequest.ProtocolVersion = HttpVersion.Version10
                    webRequest.KeepAlive = False
                    webRequest.AllowAutoRedirect = True
                    ' The form's timeout is in seconds, and the request timeout is in
                    ' milliseconds. For example, "20" becomes 20000.
                    webRequest.Timeout = CInt(txtTimeout.Text) * 1000
                    webRequest.Accept = "text/html,application/xhtml+xml,application/xml;q=0.9,*/*;q=0.8"
                    Try
                        ' GetResponse throws a WebException for an error status such as 404, for a
                        ' timeout, and for connection failures, so each of these is logged as a
                        ' failure. A successful response is closed at once without reading the
                        ' body.
                        webResponse = webRequest.GetResponse
                        webResponse.Close()
                    Catch ex As Exception
                        sw.WriteLine("Database Id: {0} Item: {1}", webLinks(ix).ItemId.ToString, webLinks(ix).ItemTitle)
                        sw.WriteLine("   Web link: {0} {1} failed: {2}", webLinks(ix).SequenceNumber.ToString, webLinks(ix).Url, ex.Message)
                        failedCount = failedCount + 1
                        labWebFailed.Text = "Web links failed: " & failedCount.ToString
                        Application.DoEvents()
                        LISLinksFound = True
                    End Try
                End If
            End If
' The search-link skip jumps here, so it goes straight to the next link with no report entry.
NextLink:
        Next

        sw.WriteLine("")
        sw.WriteLine("End of report")
        ' Closing flushes the report before it may be opened by the shell below.
        sw.Close()

        labProgress.Text = ""
        Application.DoEvents()

        timerPreventSleep.Enabled = False

        ' The report opens with the program associated with .txt files, and only when at least one
        ' link failed. Otherwise a message box replaces it.
        If LISLinksFound Then
            Try
                System.Diagnostics.Process.Start(LinkFile)
            Catch ex As Exception
                MessageBox.Show("Problem showing the problem report." & vbCrLf & _
                    "Problem is: " & ex.Message, "Cannot show problem report", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Else
            MessageBox.Show("No problems found.", "No problems", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

        Call EnableFields()
    End Sub

    Private Sub timerPreventSleep_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timerPreventSleep.Tick
        ' Called on each timer tick to reset the system idle timer while the check runs.
        SetThreadExecutionState(ES_SYSTEM_REQUIRED)
    End Sub

    ''' <summary>
    ''' Locks every input and both buttons during a run. Because the loop calls DoEvents, this stops
    ''' the Start button from starting a second run in the middle of the loop.
    ''' </summary>
    Sub DisableFields()

        txtUserId.Enabled = False
        txtPassword.Enabled = False
        txtUrl.Enabled = False
        txtStartFrom.Enabled = False
        txtEndAt.Enabled = False
        txtTimeout.Enabled = False
        btnStart.Enabled = False
        btnExit.Enabled = False

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
    End Sub
    ''' <summary>
    ''' Undoes DisableFields, control for control, and restores the normal cursor.
    ''' </summary>
    Sub EnableFields()

        txtUserId.Enabled = True
        txtPassword.Enabled = True
        txtUrl.Enabled = True
        txtStartFrom.Enabled = True
        txtEndAt.Enabled = True
        txtTimeout.Enabled = True
        btnStart.Enabled = True
        btnExit.Enabled = True

        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub
    ''' <summary>
    ''' Persists the URL and timeout under the current user's Software key, for GetEnteredValues to
    ''' read back on the next load. Any registry failure is silently ignored.
    ''' </summary>
    Sub SaveEnteredValues()

        Try
            Dim RegistryKey As Microsoft.Win32.RegistryKey = Registry.CurrentUser.OpenSubKey("Software", True)
            ' Creates the program's subkey on the first save, so the writable OpenSubKey calls
            ' below find it.
            If RegistryKey.OpenSubKey("CheckLIWebLinks") Is Nothing Then
                RegistryKey.CreateSubKey("CheckLIWebLinks")
            End If

            Dim UrlKey As Microsoft.Win32.RegistryKey = RegistryKey.OpenSubKey("CheckLIWebLinks", True)
            UrlKey.SetValue("Url", txtUrl.Text)
            UrlKey = Nothing

            Dim TimeoutKey As Microsoft.Win32.RegistryKey = RegistryKey.OpenSubKey("CheckLIWebLinks", True)
            TimeoutKey.SetValue("Timeout", txtTimeout.Text)
            TimeoutKey = Nothing

            RegistryKey = Nothing
        Catch
        End Try

    End Sub
    ''' <summary>
    ''' Restores the last saved URL and timeout. On the first run the key is missing, so the member
    ''' call throws and the empty Catch leaves both fields as they were.
    ''' </summary>
    Sub GetEnteredValues()

        Try
            Dim RegistryKey As Microsoft.Win32.RegistryKey = Registry.CurrentUser.OpenSubKey("Software", False)
            RegistryKey = RegistryKey.OpenSubKey("CheckLIWebLinks", False)
            txtUrl.Text = RegistryKey.GetValue("Url")
            txtTimeout.Text = RegistryKey.GetValue("Timeout")

            RegistryKey = Nothing
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' DoEvents repaints the label before the following blocking service call.
    ''' </summary>
    Sub ShowProgress(ByVal message As String)
        labProgress.Text = message
        Application.DoEvents()

    End Sub

#Region "Handle thread or unhandled exceptions"

    'Error handling subs and functions
    Private Sub HandleThreadException(ByVal Sender As Object, ByVal e As ThreadExceptionEventArgs)
        ErrorHandler(e.Exception)
    End Sub
    Private Sub HandleUnhandledException(ByVal Sender As Object, ByVal SuppliedException As System.UnhandledExceptionEventArgs)
        ' The AppDomain event supplies an Object, so it is cast to Exception for the shared
        ' handler.
        ErrorHandler(DirectCast(SuppliedException.ExceptionObject, System.Exception))
    End Sub
    ''' <summary>
    ''' Used for both thread and AppDomain exceptions. It appends details to SOLNETIXError.log in
    ''' Documents. The Finally runs after either message box, even with the Return statements, so
    ''' every unhandled exception closes the program.
    ''' </summary>
    Private Sub ErrorHandler(ByVal e As Exception)
        ' The message is captured before logging starts, so the fallback box can still show it if
        ' writing the log fails.
        Dim ErrMsg As String = e.Message

        Try
            Dim ProblemReportFile As String = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal) & _
                "\SOLNETIXError.log"
            ' FileMode.Append creates the log if it is absent and otherwise adds to the end of it,
            ' so earlier error records are kept.
            Dim ProblemFile As New FileStream(ProblemReportFile, FileMode.Append)
            Dim sw As New StreamWriter(ProblemFile, System.Text.ASCIIEncoding.ASCII)
            sw.WriteLine("=========================================================================================")
            sw.WriteLine("Please send this file to support@errors.example")
            sw.WriteLine("Thank you for your assistance and our apology")
            sw.WriteLine("for the inconvenience.")
            sw.WriteLine("")
            sw.WriteLine("Error encountered at " & Format(Now(), "d MMMM yyyy HH:mm"))
            sw.WriteLine("")
            sw.WriteLine("Check Local Information Web Links version: " & versionNumber)
            sw.WriteLine("")
            sw.WriteLine("Error was:")
            sw.WriteLine("  " & ErrMsg)
            sw.WriteLine("")
            sw.WriteLine("Error was in object: " & e.Source)
            sw.WriteLine("")
            sw.WriteLine("Stack trace follows:")
            sw.WriteLine(e.StackTrace)
            sw.WriteLine("")
            sw.WriteLine("")
            sw.Close()
            MessageBox.Show("We are sorry, but an unexpected problem has occurred in the Check Local Information Web Links program." & vbNewLine & vbNewLine & _
                "Details of the problem have been written to file:" & vbNewLine & ProblemReportFile & "." & _
                vbNewLine & vbNewLine & _
                "It would help us understand and correct the problem if you could send a copy of" & vbNewLine & _
                "this file to us at Email address support@errors.example" & vbNewLine & vbNewLine & _
                "The program will close when you click 'OK'.", "Unexpected Problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return

        Catch errorEx As Exception
            MessageBox.Show("We are sorry, but an unexpected problem has occurred in the Check Local Information Web Links program." & vbNewLine & vbNewLine & _
                "Unfortunately we have also been unable to log the error." & vbNewLine & vbNewLine & _
                "It would help us understand and correct the problem if you could Email us at support@errors.example with this detail:" & vbNewLine & vbNewLine & _
                "Original error:" & vbNewLine & ErrMsg & vbNewLine & _
                "Logging error:" & vbNewLine & errorEx.Message & vbNewLine & vbNewLine & _
                "The program will close when you click 'OK'.", "Unexpected Problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
            'Sounds like a really bad situation

            Return

        Finally
            Application.Exit()
        End Try
    End Sub

#End Region

End Class
