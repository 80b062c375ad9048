' A Windows Forms tool that finds a data directory, loads the two XML parameter files in its
' systemObjects folder into the form, lets the user edit them, and writes them back together with
' a Version marker file. At startup, a control file in the program folder names the directory, and
' TestDirectory checks that directory's layout and fills the controls. Get Data reruns the same
' check on a path the user supplies. Update validates the inputs, edits the two documents through
' UpDateNode and UpDateChildNode, saves them, replaces the Version file and exits.
' ClearAndDisableData is the common reset: any failed check or path edit clears the fields and
' disables Update, so saving needs a fully successful TestDirectory first.
Option Strict On
Option Explicit On

Imports System.Xml
Imports System.IO
Imports System.Threading
Imports System.Text
Imports System.Reflection
Imports Microsoft.Win32

''' <summary>
''' The single form of the tool, which also supplies its Shared entry point and the XML helper
''' routines used when saving.
''' </summary>
Public Class Main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds systemObjects\LocalInformation.xml from the last TestDirectory call; btnUpdate edits
    ''' this same in-memory document and saves it back to the same relative path.
    ''' </summary>
    Dim liParameterFile As XmlDocument = New XmlDocument
    ''' <summary>
    ''' Holds systemObjects\LIMaintenance.xml; only its databaseName and databaseDirectory nodes are
    ''' rewritten on update, and the rest of its content is saved back as loaded.
    ''' </summary>
    Dim limParameterFile As XmlDocument = New XmlDocument

    ''' <summary>
    ''' Windows Forms needs a single-threaded apartment for the common dialogs such as
    ''' OpenFileDialog and for help display.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main()
        ' Runs the message loop until the form closes or Application.Exit is called.
        Application.Run(New Main)
    End Sub

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        ' Closing the form and then calling Application.Exit ends the message loop started in the
        ' Shared Main.
        Me.Close()
        Application.Exit()
    End Sub

    ''' <summary>
    ''' Works out a default data directory without user input, so the form opens already filled in
    ''' when the program sits beside a valid control file.
    ''' </summary>
    Private Sub Main_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The handlers are attached before any file work, so an unexpected exception later in this
        ' load, or anywhere after it, is logged by ErrorHandler and then ends the program.
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf HandleUnhandledException
        AddHandler Application.ThreadException, AddressOf HandleThreadException

        labVersion.Text = versionNumber

        Dim DirectoryToUse As String = ""

        Dim xmlDoc As XmlDocument = New XmlDocument

        ' LocalInformation.xml in the program folder is preferred; LIMaintenance.xml is consulted
        ' only when it is absent, and both must carry a non-blank databaseDirectory element under
        ' the root.
        If File.Exists(Path.Combine(Application.StartupPath, "LocalInformation.xml")) Then
            Try
                xmlDoc.Load(Path.Combine(Application.StartupPath, "LocalInformation.xml"))

            Catch xmlExcpt As Exception
                ' IsLoading is True here, so the user gets the gentler default-location message;
                ' CantDefault also clears the form, and Return leaves the path box empty for
                ' manual entry.
                CantDefault("Control file '" + Path.Combine(Application.StartupPath, "LocalInformation.xml") + "' is invalid." + vbCrLf + "Problem is: " + xmlExcpt.Message, True)
                Return
            End Try

            ' A blank or whitespace-only databaseDirectory counts as missing, because the
            ' directory could not be tested.
            If xmlDoc.DocumentElement.SelectSingleNode("databaseDirectory") Is Nothing OrElse xmlDoc.DocumentElement.SelectSingleNode("databaseDirectory").InnerText.Trim = "" Then
                CantDefault("The databaseDirectory node is missing from control file" + vbCrLf + "'" + Path.Combine(Application.StartupPath, "LocalInformation.xml") + "'.", True)
                Return
            End If

            DirectoryToUse = xmlDoc.DocumentElement.SelectSingleNode("databaseDirectory").InnerText.Trim

        ElseIf DirectoryToUse = "" AndAlso File.Exists(Path.Combine(Application.StartupPath, "LIMaintenance.xml")) Then
            Try
                xmlDoc.Load(Path.Combine(Application.StartupPath, "LIMaintenance.xml"))

            Catch xmlExcpt As Exception
                CantDefault("Control file '" + Path.Combine(Application.StartupPath, "LIMaintenance.xml") + "' is invalid." + vbCrLf + "Problem is: " + xmlExcpt.Message, True)
                Return
            End Try

            If xmlDoc.DocumentElement.SelectSingleNode("databaseDirectory") Is Nothing OrElse xmlDoc.DocumentElement.SelectSingleNode("databaseDirectory").InnerText.Trim = "" Then
                CantDefault("The databaseDirectory node is missing from control file" + vbCrLf + "'" + Path.Combine(Application.StartupPath, "LIMaintenance.xml") + "'.", True)
                Return
            End If

            DirectoryToUse = xmlDoc.DocumentElement.SelectSingleNode("databaseDirectory").InnerText.Trim

        Else
            ' With neither control file present there is nothing to start from, so the user must
            ' browse for the database.
            CantDefault("Can't find either LocalInformation.xml or LIMaintenance.xml" + vbCrLf + "in directory '" + Application.StartupPath + "'.", True)
            Return
        End If

        ' Strips one trailing backslash so later messages and comparisons use the bare folder,
        ' e.g. "X:\Data\" becomes "X:\Data".
        If DirectoryToUse.EndsWith("\") Then DirectoryToUse = DirectoryToUse.Substring(0, DirectoryToUse.Length - 1)

        ' The database file itself is checked before the folder layout, because TestDirectory only
        ' inspects the folder and always records this fixed file name.
        If Not File.Exists(Path.Combine(DirectoryToUse, "LocalInformation.mdb")) Then
            CantDefault("Candidate data directory '" + DirectoryToUse + "' does not contain file 'LocalInformation.mdb'.", True)
            Return
        End If

        ' On success the caret goes to the version box, the field most often changed; on failure
        ' it goes to the path box.
        If TestDirectory(DirectoryToUse, True) Then
            txtVersion.Focus()
        Else
            txtDbFileName.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Checks the folder layout in a fixed order: systemObjects, a Version.* file, the two XML
    ''' files, systemLogs, then that both XML files parse. The first failure is reported through
    ''' CantDefault, which clears the form, and the function returns False. Only after every check
    ''' passes are the controls filled and enabled from liParameterFile. IsLoading only selects the
    ''' wording of the failure message.
    ''' </summary>
    Private Function TestDirectory(ByVal TryDirectory As String, ByVal IsLoading As Boolean) As Boolean
        Dim DirectoryList As String() = Directory.GetDirectories(TryDirectory)

        Dim DirectoryFound As Boolean = False
        For Each dirFound As String In DirectoryList
            ' The full paths are compared in upper case, so a subfolder named "systemObjects",
            ' "SystemObjects" or "SYSTEMOBJECTS" all match.
            If dirFound.ToUpper = Path.Combine(TryDirectory, "SYSTEMOBJECTS").ToUpper Then
                DirectoryFound = True
                Exit For
            End If
        Next

        If Not DirectoryFound Then
            CantDefault("Candidate data directory '" + TryDirectory + "' does not contain subdirectory 'systemObjects'.", IsLoading)
            Return False
        End If

        Dim dirInfo As DirectoryInfo = New DirectoryInfo(TryDirectory)
        ' Only the first file whose name starts with "VERSION." in any case is used; the order
        ' returned by GetFiles decides which one that is when several exist.
        Dim fileList As FileInfo() = dirInfo.GetFiles
        Dim versionFile As String = ""
        For Each fileFound As FileInfo In fileList
            If fileFound.Name.ToUpper.StartsWith("VERSION.") Then
                versionFile = fileFound.Name
                Exit For
            End If
        Next
        If versionFile = "" Then
            CantDefault("Candidate data directory '" + TryDirectory + "' does not contain file 'Version.xxx'.", IsLoading)
            Return False
        End If

        ' The two parameter files are checked for existence here, and parsed separately below, so
        ' the message can say which problem occurred.
        If Not File.Exists(Path.Combine(TryDirectory, "systemObjects\LocalInformation.xml")) Then
            CantDefault("Candidate systemObjects directory '" + Path.Combine(TryDirectory, "systemObjects\LocalInformation.xml") + "' does not contain file 'LocalInformation.xml'.", IsLoading)
            Return False
        End If

        If Not File.Exists(Path.Combine(TryDirectory, "systemObjects\LIMaintenance.xml")) Then
            CantDefault("Candidate systemObjects directory '" + Path.Combine(TryDirectory, "systemObjects\LIMaintenance.xml") + "' does not contain file 'LIMaintenance.xml'.", IsLoading)
            Return False
        End If

        ' systemLogs must exist because btnUpdate writes its path into the logDirectory node.
        If Not Directory.Exists(Path.Combine(TryDirectory, "systemLogs")) Then
            CantDefault("Candidate data directory '" + TryDirectory + "' does not contain subdirectory 'systemLogs'.", IsLoading)
            Return False
        End If

        Dim LocalInformationLoaded As Boolean = False

        Try
            ' Load replaces whatever the field document held before, so a failure on the second
            ' file can leave liParameterFile already holding this folder's data, even though
            ' Update stays disabled.
            liParameterFile.Load(Path.Combine(TryDirectory, "systemObjects\LocalInformation.xml"))
            LocalInformationLoaded = True
        Catch xmlExcpt As Exception
            CantDefault("Candidate parameter file '" + Path.Combine(TryDirectory, "systemObjects\LocalInformation.xml") + "' is not a valid xml file." + vbCrLf + "Error is: " + xmlExcpt.Message, IsLoading)
            Return False
        End Try

        If Not LocalInformationLoaded Then
            Return False
        End If

        Dim LIMaintenanceLoaded As Boolean = False

        Try
            ' Same treatment as LocalInformation.xml; both documents must parse before any control
            ' is filled.
            limParameterFile.Load(Path.Combine(TryDirectory, "systemObjects\LIMaintenance.xml"))
            LIMaintenanceLoaded = True
        Catch xmlExcpt As Exception
            CantDefault("Candidate parameter file '" + Path.Combine(TryDirectory, "systemObjects\LIMaintenance.xml") + "' is not a valid xml file." + vbCrLf + "Error is: " + xmlExcpt.Message, IsLoading)
            Return False
        End Try

        If Not LIMaintenanceLoaded Then
            Return False
        End If

        ' Setting the path text fires txtDbFileName_TextChanged, which clears every field, so this
        ' assignment has to come before the controls are filled below.
        txtDbFileName.Text = Path.Combine(TryDirectory, "LocalInformation.mdb")
        ' databaseName is always set to the fixed file name here, and databaseDirectory becomes
        ' the folder just tested; btnUpdate writes both into the two XML files.
        databaseName = "LocalInformation.mdb"
        databaseDirectory = TryDirectory

        ' Everything after the first full stop becomes the version, e.g. "Version.3.1a" gives
        ' "3.1a".
        If versionFile.ToUpper.StartsWith("VERSION.") Then txtVersion.Text = versionFile.Substring(versionFile.IndexOf(".") + 1)
        ' This baseline lets btnUpdate warn when the version was left unchanged.
        lastVersionNumberRetrieved = txtVersion.Text
        txtVersion.Enabled = True

        ' A missing node loads as an empty box, and UpDateNode later leaves a blank value out of
        ' the file.
        If Not liParameterFile.DocumentElement.SelectSingleNode("searchPrefix") Is Nothing Then
            txtSearchPrefix.Text = liParameterFile.DocumentElement.SelectSingleNode("searchPrefix").InnerText
        Else
            txtSearchPrefix.Text = ""
        End If
        If Not liParameterFile.DocumentElement.SelectSingleNode("searchSuffix") Is Nothing Then
            txtSearchSuffix.Text = liParameterFile.DocumentElement.SelectSingleNode("searchSuffix").InnerText
        Else
            txtSearchSuffix.Text = ""
        End If
        ' Known prefixes are matched case-insensitively and only with an empty suffix. Either the
        ' Bing prefix or the MSN one selects the MSN/Bing button, and the other known prefix
        ' selects Google. Two empty values select None, and anything else selects Other with both
        ' boxes editable.
        If (txtSearchPrefix.Text.ToUpper = "HTTP://SEARCH.MSN.CO.UK/RESULTS.ASPX?Q=" OrElse txtSearchPrefix.Text.ToUpper = "HTTP://WWW.BING.COM/SEARCH?Q=") AndAlso txtSearchSuffix.Text = "" Then
            rbMSN.Checked = True
            txtSearchSuffix.Enabled = False
            txtSearchPrefix.Enabled = False
            ' The MSN prefix is rewritten to the Bing prefix, so the next save stores the Bing
            ' form.
            txtSearchPrefix.Text = "http://www.bing.com/search?q="
        ElseIf txtSearchPrefix.Text.ToUpper = "HTTP://WWW.GOOGLE.CO.UK/SEARCH?HL=EN&Q=" AndAlso txtSearchSuffix.Text = "" Then
            rbGoogle.Checked = True
            txtSearchSuffix.Enabled = False
            txtSearchPrefix.Enabled = False
        ElseIf txtSearchPrefix.Text = "" AndAlso txtSearchSuffix.Text = "" Then
            rbNone.Checked = True
            txtSearchSuffix.Enabled = False
            txtSearchPrefix.Enabled = False
        Else
            rbOther.Checked = True
            txtSearchSuffix.Enabled = True
            txtSearchPrefix.Enabled = True
        End If

        grpSearchEngine.Enabled = True

        ' BureauName is read as plain text; a missing node loads as blank.
        If Not liParameterFile.DocumentElement.SelectSingleNode("BureauName") Is Nothing Then
            txtBureauName.Text = liParameterFile.DocumentElement.SelectSingleNode("BureauName").InnerText
        Else
            txtBureauName.Text = ""
        End If
        txtBureauName.Enabled = True

        If Not liParameterFile.DocumentElement.SelectSingleNode("documentURLTextToReplace") Is Nothing Then
            txtDocumentURLTextToReplace.Text = liParameterFile.DocumentElement.SelectSingleNode("documentURLTextToReplace").InnerText
        Else
            txtDocumentURLTextToReplace.Text = ""
        End If
        If Not liParameterFile.DocumentElement.SelectSingleNode("documentURLReplacingText") Is Nothing Then
            txtDocumentURLReplacingText.Text = liParameterFile.DocumentElement.SelectSingleNode("documentURLReplacingText").InnerText
        Else
            txtDocumentURLReplacingText.Text = ""
        End If

        btnUpdate.Enabled = True

        cbHideDocumentReferences.Enabled = True
        ' hideDocReferences is a presence flag: the element's existence, not its text, means
        ' checked, matching the Boolean UpDateNode overload used on save.
        If Not liParameterFile.DocumentElement.SelectSingleNode("hideDocReferences") Is Nothing Then
            cbHideDocumentReferences.Checked = True
        Else
            cbHideDocumentReferences.Checked = False
        End If

        Dim xn As XmlNode

        ' A missing softButtonA element means the button is unused. When it is present, its
        ' caption, tooltip, parameter and action children are read directly, and so is
        ' numberOfDaysForNew for an index lookup.
        grpSoftButtonA.Enabled = True
        If liParameterFile.DocumentElement.SelectSingleNode("softButtonA") Is Nothing Then
            rbSoftAUnused.Checked = True
        Else
            xn = liParameterFile.DocumentElement.SelectSingleNode("softButtonA")
            txtSoftACaption.Text = xn.SelectSingleNode("caption").InnerText
            txtSoftATooltip.Text = xn.SelectSingleNode("tooltip").InnerText
            txtSoftAParameter.Text = xn.SelectSingleNode("parameter").InnerText
            ' The action text is compared exactly. "Index lookup" and "Document lookup" are
            ' recognised, and any other value selects Web.
            If xn.SelectSingleNode("action").InnerText = "Index lookup" Then
                rbSoftAIndex.Checked = True
                ' The day count is read only for an index lookup; the other actions reset the
                ' spinner to 0.
                nupdSoftA.Value = CInt(xn.SelectSingleNode("numberOfDaysForNew").InnerText)
            ElseIf xn.SelectSingleNode("action").InnerText = "Document lookup" Then
                rbSoftADocument.Checked = True
                nupdSoftA.Value = 0
            Else
                rbSoftAWeb.Checked = True
                nupdSoftA.Value = 0
            End If
            xn = Nothing
        End If

        ' Soft button B is loaded by the same rules as soft button A.
        grpSoftButtonB.Enabled = True
        If liParameterFile.DocumentElement.SelectSingleNode("softButtonB") Is Nothing Then
            rbSoftBUnused.Checked = True
        Else
            xn = liParameterFile.DocumentElement.SelectSingleNode("softButtonB")
            txtSoftBCaption.Text = xn.SelectSingleNode("caption").InnerText
            txtSoftBTooltip.Text = xn.SelectSingleNode("tooltip").InnerText
            txtSoftBParameter.Text = xn.SelectSingleNode("parameter").InnerText
            If xn.SelectSingleNode("action").InnerText = "Index lookup" Then
                rbSoftBIndex.Checked = True
                nupdSoftB.Value = CInt(xn.SelectSingleNode("numberOfDaysForNew").InnerText)
            ElseIf xn.SelectSingleNode("action").InnerText = "Document lookup" Then
                rbSoftBDocument.Checked = True
                nupdSoftB.Value = 0
            Else
                rbSoftBWeb.Checked = True
                nupdSoftB.Value = 0
            End If
            xn = Nothing
        End If

        ' True tells the caller the form is filled and Update is enabled.
        Return True

    End Function


    ''' <summary>
    ''' Reports a failed directory check and resets the form. IsLoading True gives an information
    ''' box about the automatic search; False gives an error box about the user's own path.
    ''' </summary>
    Private Sub CantDefault(ByVal DiagnosticMessage As String, ByVal IsLoading As Boolean)
        Dim Msg As String

        If IsLoading Then
            Msg = "This program has attempted to find the Local Information database" + vbCrLf + _
                  "using the directory this program was run from." + vbCrLf + vbCrLf + _
                  "Unfortunately this did not work.  You need to specify the database location manually." + vbCrLf + vbCrLf + _
                  "The problem was:" + vbCrLf + DiagnosticMessage
            MessageBox.Show(Msg, "Cannot find database from default locations", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            Msg = "This program has attempted to find the data it needs starting with" + vbCrLf + _
                  "the Local Information database address you specified." + vbCrLf + vbCrLf + _
                  "Unfortunately this did not work.  You need to specify a different database location." + vbCrLf + _
                  "Alternatively you might need to re-install the system." + vbCrLf + vbCrLf + _
                  "The problem was:" + vbCrLf + DiagnosticMessage
            MessageBox.Show(Msg, "Problem finding data", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

        ' The reset is done here, so every failure path in Main_Load and TestDirectory leaves the
        ' form cleared and Update disabled.
        ClearAndDisableData()
    End Sub

    ''' <summary>
    ''' Pre-fills the dialog with the current path. A chosen file only changes the path box, which
    ''' clears the form, so Get Data must be pressed afterwards.
    ''' </summary>
    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click

        OpenFileDialog.FileName = txtDbFileName.Text
        OpenFileDialog.DereferenceLinks = True
        OpenFileDialog.ValidateNames = True
        If OpenFileDialog.ShowDialog = DialogResult.OK Then
            txtDbFileName.Text = OpenFileDialog.FileName
        End If

    End Sub

    ''' <summary>
    ''' Runs the directory checks on the path the user typed or browsed to, with the error wording
    ''' for a user-supplied location.
    ''' </summary>
    Private Sub btnGetData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetData.Click

        ' A blank or missing path is rejected here, before TestDirectory, which would otherwise
        ' fail on the folder listing.
        If txtDbFileName.Text.Trim = "" Then
            MessageBox.Show("You must specify the address of the Local Information database.", "Missing address", MessageBoxButtons.OK, MessageBoxIcon.Error)
            txtDbFileName.Focus()
            Exit Sub
        End If

        If Not File.Exists(txtDbFileName.Text) Then
            MessageBox.Show("The address you specified is invalid.", "Invalid address", MessageBoxButtons.OK, MessageBoxIcon.Error)
            txtDbFileName.Focus()
            Exit Sub
        End If

        ' FileInfo splits the path, e.g. "X:\Data\LI.mdb" gives the name "LI.mdb" and the folder
        ' "X:\Data".
        Dim dbFileInfo As New FileInfo(txtDbFileName.Text)
        databaseName = dbFileInfo.Name
        databaseDirectory = dbFileInfo.DirectoryName
        ' The folder of the chosen file is tested, not the file itself, so any file in a valid
        ' folder passes this step.
        If TestDirectory(dbFileInfo.DirectoryName, False) Then
            txtVersion.Focus()
        Else
            txtDbFileName.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Keeps the prefix and suffix boxes consistent with the chosen search engine: fixed values
    ''' with locked boxes for Google, MSN/Bing and None, and editable boxes otherwise.
    ''' </summary>
    Private Sub SearchEngineChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbGoogle.CheckedChanged, rbMSN.CheckedChanged, rbNone.CheckedChanged, rbMSN.CheckedChanged
        If rbGoogle.Checked Then
            txtSearchPrefix.Text = "http://www.google.co.uk/search?hl=en&q="
            txtSearchSuffix.Text = ""
            txtSearchPrefix.Enabled = False
            txtSearchSuffix.Enabled = False
        ElseIf rbMSN.Checked Then
            txtSearchPrefix.Text = "http://www.bing.com/search?q="
            txtSearchSuffix.Text = ""
            txtSearchPrefix.Enabled = False
            txtSearchSuffix.Enabled = False
        ElseIf rbNone.Checked Then
            txtSearchPrefix.Enabled = False
            txtSearchSuffix.Enabled = False
            txtSearchPrefix.Text = ""
            txtSearchSuffix.Text = ""
        Else
            ' For the remaining choice the boxes are unlocked but keep their current text, so the
            ' user edits from the last value.
            txtSearchPrefix.Enabled = True
            txtSearchSuffix.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Runs the checks in order and stops at the first that fails, with focus on the offending
    ''' control: drive warning, version, search engine, URL replacement, soft buttons, then the
    ''' unchanged-version prompt. It then writes LocalInformation.xml, then LIMaintenance.xml, then
    ''' the Version file, and exits after success.
    ''' </summary>
    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        ' Only paths beginning with C: or D: in either case trigger the warning, and the user may
        ' still choose to go on.
        If txtDbFileName.Text.ToLower.StartsWith("c:") OrElse txtDbFileName.Text.ToLower.StartsWith("d:") Then
            If MessageBox.Show("You seem to have specified the database is on a local drive." + Chr(13) + Chr(10) + _
                "That is unlikely to be correct unless you are setting up a stand-alone" + Chr(13) + Chr(10) + _
                "system, because the database location needs to be recognisable by" + Chr(13) + Chr(10) + _
                "every PC on the network." + Chr(13) + Chr(10) + _
                "Consider using a drive letter that is available to all the PCs on the" + Chr(13) + Chr(10) + _
                "network or, better still, use the network name of the central PC." + Chr(13) + Chr(10) + _
                "See the Installation Guide for more information." + Chr(13) + Chr(10) + Chr(13) + Chr(10) + _
                "Do you want to continue with the address you have specified?", "Are you sure?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                txtDbFileName.Focus()
                Exit Sub
            End If
        End If

        ' ValidVersionNumber and ValidateSearchEngine return an empty string for valid input, or
        ' else the message to show.
        Dim ErrMsg As String = ValidVersionNumber()
        If ErrMsg <> "" Then
            MessageBox.Show(ErrMsg, "Invalid version number", MessageBoxButtons.OK, MessageBoxIcon.Error)
            txtVersion.Focus()
            Exit Sub
        End If

        ErrMsg = ValidateSearchEngine()
        If ErrMsg <> "" Then
            MessageBox.Show(ErrMsg, "Invalid search engine data", MessageBoxButtons.OK, MessageBoxIcon.Error)
            grpSearchEngine.Focus()
            Exit Sub
        End If

        ' Replacing text without a target is rejected; a target without replacing text is allowed.
        If txtDocumentURLReplacingText.Text <> "" AndAlso txtDocumentURLTextToReplace.Text = "" Then
            MessageBox.Show("If you specify replacing text, you must also specify the text to replace.", "Text replacement error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            txtDocumentURLReplacingText.Focus()
            Exit Sub
        End If

        ' Caption, tooltip and parameter are required only for Index and Web lookup; Document
        ' lookup and Unused skip these checks.
        If rbSoftAIndex.Checked OrElse rbSoftAWeb.Checked Then
            If txtSoftACaption.Text.Trim = "" Then
                MessageBox.Show("You must specify a caption for soft button A", "Invalid soft button A data", MessageBoxButtons.OK, MessageBoxIcon.Error)
                txtSoftACaption.Focus()
                Exit Sub
            ElseIf txtSoftATooltip.Text.Trim = "" Then
                MessageBox.Show("You must specify a tooltip for soft button A", "Invalid soft button A data", MessageBoxButtons.OK, MessageBoxIcon.Error)
                txtSoftATooltip.Focus()
                Exit Sub
            ElseIf txtSoftAParameter.Text.Trim = "" Then
                MessageBox.Show("You must specify a parameter for soft button A", "Invalid soft button A data", MessageBoxButtons.OK, MessageBoxIcon.Error)
                txtSoftAParameter.Focus()
                Exit Sub
            End If
        End If
        If rbSoftBIndex.Checked OrElse rbSoftBWeb.Checked Then
            If txtSoftBCaption.Text.Trim = "" Then
                MessageBox.Show("You must specify a caption for soft button B", "Invalid soft button B data", MessageBoxButtons.OK, MessageBoxIcon.Error)
                txtSoftBCaption.Focus()
                Exit Sub
            ElseIf txtSoftBTooltip.Text.Trim = "" Then
                MessageBox.Show("You must specify a tooltip for soft button B", "Invalid soft button B data", MessageBoxButtons.OK, MessageBoxIcon.Error)
                txtSoftBTooltip.Focus()
                Exit Sub
            ElseIf txtSoftBParameter.Text.Trim = "" Then
                MessageBox.Show("You must specify a parameter for soft button B", "Invalid soft button B data", MessageBoxButtons.OK, MessageBoxIcon.Error)
                txtSoftBParameter.Focus()
                Exit Sub
            End If
        End If

        ' An unchanged version is allowed after confirmation, but then the existing Version file
        ' is kept as it is.
        If txtVersion.Text = lastVersionNumberRetrieved Then
            If MessageBox.Show("You have not changed the version number.  This means that your change(s)" + Chr(13) + Chr(10) + _
            "Will not be distributed to PCs in the network automatically." + Chr(13) + Chr(10) + _
            "If you change the version number (for example: incrementing it or adding a suffix)" + Chr(13) + Chr(10) + _
            "PCs in the network will see there is a change and will update themselves." + Chr(13) + Chr(10) + _
            Chr(13) + Chr(10) + "Do you want to proceed without changing the version number?", "Are you sure?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                txtVersion.Focus()
                Exit Sub
            End If
        End If

        ' Each value goes through the string UpDateNode overload, so a blank box removes its
        ' element instead of saving it empty.
        UpDateNode(liParameterFile, "BureauName", txtBureauName.Text)

        UpDateNode(liParameterFile, "searchPrefix", txtSearchPrefix.Text)
        UpDateNode(liParameterFile, "searchSuffix", txtSearchSuffix.Text)

        ' databaseDirectory is always stored with one trailing backslash, e.g. "X:\Data" is saved
        ' as "X:\Data\".
        UpDateNode(liParameterFile, "databaseName", databaseName)
        If databaseDirectory.EndsWith("\") Then
            UpDateNode(liParameterFile, "databaseDirectory", databaseDirectory)
        Else
            UpDateNode(liParameterFile, "databaseDirectory", databaseDirectory + "\")
        End If
        ' Path.Combine inserts the separator itself, so logDirectory comes out as
        ' "X:\Data\systemLogs" whether or not the directory ends in a backslash.
        UpDateNode(liParameterFile, "logDirectory", Path.Combine(databaseDirectory, "systemLogs"))
        ' The Boolean overload adds an empty hideDocReferences element when checked and removes it
        ' when unchecked.
        UpDateNode(liParameterFile, "hideDocReferences", cbHideDocumentReferences.Checked)

        UpDateNode(liParameterFile, "documentURLTextToReplace", txtDocumentURLTextToReplace.Text)
        UpDateNode(liParameterFile, "documentURLReplacingText", txtDocumentURLReplacingText.Text)

        ' The softButtonA container is created or removed first, because UpDateChildNode expects
        ' the parent element to exist already.
        UpDateNode(liParameterFile, "softButtonA", rbSoftAIndex.Checked OrElse rbSoftAWeb.Checked OrElse rbSoftADocument.Checked)
        If rbSoftAIndex.Checked OrElse rbSoftAWeb.Checked OrElse rbSoftADocument.Checked Then
            UpDateChildNode(liParameterFile, "softButtonA", "caption", txtSoftACaption.Text)
            UpDateChildNode(liParameterFile, "softButtonA", "tooltip", txtSoftATooltip.Text)
            UpDateChildNode(liParameterFile, "softButtonA", "parameter", txtSoftAParameter.Text)
            ' The "#0" format writes 0 as "0" rather than an empty string, so numberOfDaysForNew
            ' is kept for every action, e.g. 7 becomes "7".
            UpDateChildNode(liParameterFile, "softButtonA", "numberOfDaysForNew", nupdSoftA.Value.ToString("#0"))
            If rbSoftAIndex.Checked Then
                UpDateChildNode(liParameterFile, "softButtonA", "action", "Index lookup")
            ElseIf rbSoftAWeb.Checked Then
                UpDateChildNode(liParameterFile, "softButtonA", "action", "Web lookup")
            Else
                UpDateChildNode(liParameterFile, "softButtonA", "action", "Document lookup")
            End If
        End If

        UpDateNode(liParameterFile, "softButtonB", rbSoftBIndex.Checked OrElse rbSoftBWeb.Checked OrElse rbSoftBDocument.Checked)
        If rbSoftBIndex.Checked OrElse rbSoftBWeb.Checked OrElse rbSoftBDocument.Checked Then
            UpDateChildNode(liParameterFile, "softButtonB", "caption", txtSoftBCaption.Text)
            UpDateChildNode(liParameterFile, "softButtonB", "tooltip", txtSoftBTooltip.Text)
            UpDateChildNode(liParameterFile, "softButtonB", "parameter", txtSoftBParameter.Text)
            UpDateChildNode(liParameterFile, "softButtonB", "numberOfDaysForNew", nupdSoftB.Value.ToString("#0"))
            If rbSoftBIndex.Checked Then
                UpDateChildNode(liParameterFile, "softButtonB", "action", "Index lookup")
            ElseIf rbSoftBWeb.Checked Then
                UpDateChildNode(liParameterFile, "softButtonB", "action", "Web lookup")
            Else
                UpDateChildNode(liParameterFile, "softButtonB", "action", "Document lookup")
            End If
        End If

        ' LocalInformation.xml is saved first. If this fails, nothing on disk has changed, which
        ' is what the message tells the user.
        Try
            liParameterFile.Save(Path.Combine(databaseDirectory, "systemObjects\LocalInformation.xml"))
        Catch xmlExcpt As Exception
            MessageBox.Show("Unable to save the changes to the Local Information parameter file" + Chr(13) + Chr(10) + _
                "(" + Path.Combine(databaseDirectory, "systemObjects\LocalInformation.xml") + ")." + vbCrLf + "Problem is: " + xmlExcpt.Message + vbCrLf + vbCrLf + _
                "No changes made.", "Problem updating data", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

        ' Only the two location nodes are updated in the maintenance file; its other content is
        ' saved back as loaded by TestDirectory.
        UpDateNode(limParameterFile, "databaseName", databaseName)
        If databaseDirectory.EndsWith("\") Then
            UpDateNode(limParameterFile, "databaseDirectory", databaseDirectory)
        Else
            UpDateNode(limParameterFile, "databaseDirectory", databaseDirectory + "\")
        End If
        ' A failure here comes after LocalInformation.xml was already saved, so the user is told
        ' the update is incomplete.
        Try
            limParameterFile.Save(Path.Combine(databaseDirectory, "systemObjects\LIMaintenance.xml"))
        Catch xmlExcpt As Exception
            MessageBox.Show("Unable to save the changes to the Local Information maintenance parameter file" + Chr(13) + Chr(10) + _
                "(" + Path.Combine(databaseDirectory, "systemObjects\LIMaintenance.xml") + ")." + vbCrLf + "Problem is: " + xmlExcpt.Message + vbCrLf + vbCrLf + _
                "Update is incomplete.", "Problem updating data", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

        ' Every other Version.* file is deleted and the one matching the new version is kept. E.g.
        ' with "Version.3.1" on disk and version 3.2 entered, "Version.3.1" is deleted and
        ' "Version.3.2" is created.
        Dim versionFileFound As Boolean = False

        Dim dirInfo As DirectoryInfo = New DirectoryInfo(databaseDirectory)
        Dim fileList As FileInfo() = dirInfo.GetFiles
        For Each fileFound As FileInfo In fileList
            ' The match ignores case, so "version.3.2" already on disk satisfies version "3.2" and
            ' is not recreated.
            If fileFound.Name.ToUpper = "VERSION." + txtVersion.Text.ToUpper Then
                versionFileFound = True
            ElseIf fileFound.Name.ToUpper.StartsWith("VERSION.") Then
                fileFound.Delete()
            End If
        Next

        If Not versionFileFound Then
            Try
                ' The empty marker file is closed at once so its handle is not held open.
                File.Create(Path.Combine(databaseDirectory, "Version." + txtVersion.Text)).Close()
            Catch fileExcpt As Exception
                MessageBox.Show("Unable to create version file '" + Path.Combine(databaseDirectory, "Version." + txtVersion.Text) + "'" + vbCrLf + _
                   "Program cannot continue" + vbCrLf + _
                   "Problem is: " + fileExcpt.Message + vbCrLf + vbCrLf + _
                   "Update is incomplete.", "Problem updating data", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try
        End If

        ' After success the program shuts down instead of returning to the form.
        MessageBox.Show("Your changes have been implemented." + Chr(13) + Chr(10) + Chr(13) + Chr(10) + "Click OK to shut this program down.", "Success!", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Me.Close()
        Application.Exit()
    End Sub

    ''' <summary>
    ''' Any edit to the path, whether typed, browsed or set by TestDirectory, invalidates the loaded
    ''' data until it is checked again.
    ''' </summary>
    Private Sub txtDbFileName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDbFileName.TextChanged
        ClearAndDisableData()
    End Sub

    ''' <summary>
    ''' Empties and disables every data control and disables Update. The search prefix and suffix
    ''' are cleared, but their own Enabled state is left alone because their group is disabled.
    ''' </summary>
    Private Sub ClearAndDisableData()
        txtVersion.Text = ""
        txtVersion.Enabled = False
        grpSearchEngine.Enabled = False
        txtSearchPrefix.Text = ""
        txtSearchSuffix.Text = ""
        txtBureauName.Text = ""
        txtBureauName.Enabled = False
        cbHideDocumentReferences.Enabled = False
        cbHideDocumentReferences.Checked = False
        grpSoftButtonA.Enabled = False
        txtSoftACaption.Text = ""
        txtSoftATooltip.Text = ""
        txtSoftAParameter.Text = ""
        nupdSoftA.Value = 0
        grpSoftButtonB.Enabled = False
        txtSoftBCaption.Text = ""
        txtSoftBTooltip.Text = ""
        txtSoftBParameter.Text = ""
        nupdSoftB.Value = 0
        btnUpdate.Enabled = False
    End Sub

    ''' <summary>
    ''' Checks the version in this order: not blank, at most 15 characters, no "..", then letters A
    ''' to Z in either case, digits and full stops only. E.g. "3.2b" passes, "3..2" fails on the
    ''' double stop and "3-2" fails on the character check.
    ''' </summary>
    Private Function ValidVersionNumber() As String

        If txtVersion.Text.Trim = "" Then
            Return "You must specify a version number.  This ensures your changes are distributed to the PCs attached to the network."
        End If

        ' The length limit counts the untrimmed text, spaces included.
        If txtVersion.Text.Length > 15 Then
            Return "The version number cannot be more than 15 characters."
        End If

        If txtVersion.Text.IndexOf("..") >= 0 Then
            Return "You cannot have two consecutive full stops in a version number."
        End If

        ' Each character is tested as a one-character string against the ranges A to Z after
        ' upper-casing, then 0 to 9, then ".", and the first character outside all three ends the
        ' check with an error.
        For i As Integer = 0 To txtVersion.Text.Length - 1
            If txtVersion.Text.Substring(i, 1).ToUpper < "A" OrElse txtVersion.Text.Substring(i, 1).ToUpper > "Z" Then
                If txtVersion.Text.Substring(i, 1) < "0" OrElse txtVersion.Text.Substring(i, 1) > "9" Then
                    If txtVersion.Text.Substring(i, 1) <> "." Then
                        Return "Version number must be made up from alphabetic characters, numbers and full stops."
                    End If
                End If
            End If
        Next

        Return ""

    End Function

    ''' <summary>
    ''' For the Other engine only a prefix is required; the suffix may stay blank.
    ''' </summary>
    Private Function ValidateSearchEngine() As String

        If Not rbGoogle.Checked AndAlso Not rbMSN.Checked AndAlso Not rbNone.Checked AndAlso txtSearchPrefix.Text.Trim() = "" Then
            Return "You must specify a prefix that, when placed in front of a search term, generates a search engine URL."
        End If

        Return ""

    End Function


    ''' <summary>
    ''' Both global handlers pass the exception to ErrorHandler, which logs it and ends the program.
    ''' </summary>
    Private Sub HandleThreadException(ByVal Sender As Object, ByVal e As ThreadExceptionEventArgs)
        ErrorHandler(e.Exception)
    End Sub

    ''' <summary>
    ''' ExceptionObject is cast to Exception so that ErrorHandler has one signature for both
    ''' sources.
    ''' </summary>
    Private Sub HandleUnhandledException(ByVal Sender As Object, ByVal SuppliedException As UnhandledExceptionEventArgs)
        ErrorHandler(CType(SuppliedException.ExceptionObject, Exception))
    End Sub

    ''' <summary>
    ''' Appends a report to Error.log in the program folder and shows a message. If writing the log
    ''' throws, a second message includes both the original and the logging error. The Finally block
    ''' exits the program either way.
    ''' </summary>
    Private Sub ErrorHandler(ByVal e As Exception)
        Dim ErrorMessage As String = e.Message
        Try
            Dim FileName As String = Path.Combine(Application.StartupPath, "Error.log")
            ' FileMode.Append creates Error.log when it is missing and otherwise adds to the end,
            ' so earlier reports are kept.
            Dim LogFileStream As FileStream = New FileStream(FileName, FileMode.Append)
            Dim ErrorWriter As StreamWriter = New StreamWriter(LogFileStream, System.Text.Encoding.ASCII)

            ErrorWriter.WriteLine("=========================================================================================")
            ErrorWriter.WriteLine("Please send this file to errors@helpdesk.example")
            ErrorWriter.WriteLine("Thank you for your assistance and our apology")
            ErrorWriter.WriteLine("for the inconvenience.")
            ErrorWriter.WriteLine("")
            ' Timestamps use the day, full month name, year and 24-hour time, e.g. "5 March 2021
            ' 14:07".
            ErrorWriter.WriteLine("Error encountered at " + Format(Now, "d MMMM yyyy HH:mm"))
            ErrorWriter.WriteLine("")
            ErrorWriter.WriteLine("Local Information Updater version: " + versionNumber)
            ErrorWriter.WriteLine("")
            ErrorWriter.WriteLine("Error was:")
            ErrorWriter.WriteLine("  " + ErrorMessage)
            ErrorWriter.WriteLine("")
            ErrorWriter.WriteLine("Error was in object: " + e.Source)
            ErrorWriter.WriteLine("")
            ErrorWriter.WriteLine("Stack trace follows:")
            ErrorWriter.WriteLine(e.StackTrace)
            ErrorWriter.WriteLine("")
            ErrorWriter.WriteLine("")
            ' Closing the writer flushes the text and also closes the underlying FileStream.
            ErrorWriter.Close()


            MessageBox.Show("We are sorry, but an unexpected problem has occurred in the Local Information Updater program." + vbCrLf + vbCrLf + _
                            "Details of the problem have been written to file:" + vbCrLf + FileName + "." + vbCrLf + vbCrLf + _
                            "It would help us understand and correct the problem if you could send a copy of" + vbCrLf + _
                            "this file to us at Email address errors@helpdesk.example" + vbCrLf + vbCrLf + _
                            "The program will close when you click 'OK'.", _
                            "Unexpected Problem", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Catch IgnoreExceptionIfCantLog As Exception
            MessageBox.Show("We are sorry, but an unexpected problem has occurred in the Local Information Updater program." + vbCrLf + vbCrLf + _
                            "Unfortunately we have also been unable to log the error." + vbCrLf + vbCrLf + _
                            "It would help us understand and correct the problem if you could Email us at errors@helpdesk.example with this detail:" + vbCrLf + vbCrLf + _
                            "Original error:" + vbCrLf + ErrorMessage + vbCrLf + _
                            "Logging error:" + vbCrLf + IgnoreExceptionIfCantLog.Message + vbCrLf + vbCrLf + _
                            "The database will close when you click 'OK'.", _
                            "Unexpected Problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The program always exits after an unexpected exception, whether or not the log was
            ' written.
            Application.Exit()
        End Try

    End Sub


    ''' <summary>
    ''' Keeps a direct child of the root element in step with a text value. A non-blank value
    ''' updates the element, or appends it when missing. A blank or whitespace value removes an
    ''' existing element. A blank value with no element present does nothing, so empty elements are
    ''' never created.
    ''' </summary>
    Private Sub UpDateNode(ByVal Document As XmlDocument, ByVal NodeName As String, ByVal NewValue As String)
        Dim newChild As XmlNode
        Dim docElement As XmlElement = Document.DocumentElement

        ' The outer test skips only the case of a blank value and no existing element.
        If NewValue.Trim <> "" OrElse docElement.SelectSingleNode(NodeName) IsNot Nothing Then
            If NewValue.Trim = "" Then
                docElement.RemoveChild(docElement.SelectSingleNode(NodeName))
            ElseIf docElement.SelectSingleNode(NodeName) Is Nothing Then
                newChild = Document.CreateElement(NodeName)
                newChild.InnerText = NewValue
                docElement.AppendChild(newChild)
            Else
                docElement.SelectSingleNode(NodeName).InnerText = NewValue
            End If
        End If

        docElement = Nothing
    End Sub

    ''' <summary>
    ''' Treats a direct child of the root as a flag: True appends an empty element if none exists,
    ''' and False removes the element if present. Existing content is left untouched when True, so
    ''' it keeps any child nodes.
    ''' </summary>
    Private Sub UpDateNode(ByVal Document As XmlDocument, ByVal NodeName As String, ByVal Add As Boolean)
        Dim newChild As XmlNode
        Dim docElement As XmlElement = Document.DocumentElement

        If Add Then
            If docElement.SelectSingleNode(NodeName) Is Nothing Then
                newChild = Document.CreateElement(NodeName)
                docElement.AppendChild(newChild)
            End If
        Else
            If docElement.SelectSingleNode(NodeName) IsNot Nothing Then
                docElement.RemoveChild(docElement.SelectSingleNode(NodeName))
            End If
        End If

        docElement = Nothing
    End Sub

    ''' <summary>
    ''' The same add, update or remove rules as the string UpDateNode, applied one level down under
    ''' the named parent element.
    ''' </summary>
    Private Sub UpDateChildNode(ByVal Document As XmlDocument, ByVal ParentNode As String, ByVal NodeName As String, ByVal NewValue As String)
        Dim newChild As XmlNode
        ' The parent must already exist, which is why btnUpdate calls the Boolean UpDateNode for
        ' the soft button container before setting its children.
        Dim parentXmlNode As XmlNode = Document.DocumentElement.SelectSingleNode(ParentNode)

        If NewValue.Trim <> "" OrElse parentXmlNode.SelectSingleNode(NodeName) IsNot Nothing Then
            If NewValue.Trim = "" Then
                parentXmlNode.RemoveChild(parentXmlNode.SelectSingleNode(NodeName))
            ElseIf parentXmlNode.SelectSingleNode(NodeName) Is Nothing Then
                newChild = Document.CreateElement(NodeName)
                newChild.InnerText = NewValue
                parentXmlNode.AppendChild(newChild)
            Else
                parentXmlNode.SelectSingleNode(NodeName).InnerText = NewValue
            End If
        End If

        parentXmlNode = Nothing
    End Sub

    ''' <summary>
    ''' The help file is expected in the program folder and opens at its table of contents.
    ''' </summary>
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Help.ShowHelp(Me, Path.Combine(Application.StartupPath, "MelvaRio.chm"), HelpNavigator.TableOfContents)
    End Sub

    ''' <summary>
    ''' An unused soft button locks all of its inputs. Choosing any other action unlocks the text
    ''' boxes, and the day counter only for Index lookup.
    ''' </summary>
    Private Sub rbSoftAUnused_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSoftAUnused.CheckedChanged
        If rbSoftAUnused.Checked Then
            txtSoftACaption.Enabled = False
            txtSoftAParameter.Enabled = False
            txtSoftATooltip.Enabled = False
            nupdSoftA.Enabled = False
        Else
            txtSoftACaption.Enabled = True
            txtSoftAParameter.Enabled = True
            txtSoftATooltip.Enabled = True
            ' The day counter follows the Index choice because only an index lookup reads
            ' numberOfDaysForNew back from the file.
            nupdSoftA.Enabled = rbSoftAIndex.Checked
        End If
    End Sub

    Private Sub rbSoftBUnused_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSoftBUnused.CheckedChanged
        If rbSoftBUnused.Checked Then
            txtSoftBCaption.Enabled = False
            txtSoftBParameter.Enabled = False
            txtSoftBTooltip.Enabled = False
            nupdSoftB.Enabled = False
        Else
            txtSoftBCaption.Enabled = True
            txtSoftBParameter.Enabled = True
            txtSoftBTooltip.Enabled = True
            nupdSoftB.Enabled = rbSoftBIndex.Checked
        End If
    End Sub

    ''' <summary>
    ''' The day counter is enabled exactly while Index lookup is selected for soft button A; soft
    ''' button B follows the same rule below.
    ''' </summary>
    Private Sub rbSoftAIndex_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSoftAIndex.CheckedChanged
        nupdSoftA.Enabled = rbSoftAIndex.Checked
    End Sub

    Private Sub rbSoftBIndex_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSoftBIndex.CheckedChanged
        nupdSoftB.Enabled = rbSoftBIndex.Checked
    End Sub


End Class
