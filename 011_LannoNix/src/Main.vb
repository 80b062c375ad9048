' Runs a Windows Forms installer that places or upgrades a database and its supporting directories
' at a network location the user chooses. Handlers for the radio buttons and checkboxes enable or
' disable controls to match the chosen install type, search option and soft-button settings.
' btnInstall_Click reads those controls when the user commits: it validates them, copies or keeps
' the database, adds missing columns and tables through liDB, and copies the kit's directories
' with CreateAndCopy and RemoveReadOnly. Unless the user is upgrading, it then rewrites two XML
' parameter files through the UpDateNode and UpDateChildNode helpers. Handlers registered in
' Main_Load send unexpected exceptions to ErrorHandler, which logs them and ends the program.
Imports System.IO
Imports System.Threading

''' <summary>
''' The handlers keep no state of their own between calls; each one reads the current control values
''' when it runs.
''' </summary>
Public Class Main

    ' Program:      InstallSOLNETIX.frm
    ' Description:  Upgrades the local information system on a network install

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Lets the user choose where the new database file will go and writes the chosen path into
    ''' txtNewLocation. btnInstall_Click later uses that path for the database file and, through its
    ''' directory, as the target for the whole installation.
    ''' </summary>
    Private Sub btnSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveAs.Click

        With SaveFileDialog
            .AddExtension = True
            .CheckPathExists = True
            .CreatePrompt = False
            .DefaultExt = "mdb"
            ' A blank or whitespace-only box opens the dialog on the default file name instead of
            ' an empty one.
            If Me.txtNewLocation.Text.Trim = "" Then
                .FileName = "LocalInformation.mdb"
            Else
                .FileName = Me.txtNewLocation.Text
            End If
            .Filter = "Database file|*.mdb"
            ' There is no overwrite prompt here because btnInstall_Click asks about replacing an
            ' existing database later, and only for the two create options; keep and upgrade both
            ' need the file to exist already.
            .OverwritePrompt = False
            .Title = "Specify location for your database"
            .ValidateNames = True
            ' Only an accepted dialog changes the text box; cancelling leaves whatever the user
            ' had typed.
            If .ShowDialog <> Windows.Forms.DialogResult.Cancel Then
                Me.txtNewLocation.Text = .FileName
            End If
        End With


    End Sub

    ''' <summary>
    ''' Closes the form and then ends the application's message loop.
    ''' </summary>
    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click

        Me.Close()
        Application.Exit()

    End Sub

    ''' <summary>
    ''' Lets the user pick the existing database that the create-from-existing option will copy
    ''' from; the result goes into txtOldLocation.
    ''' </summary>
    Private Sub btnCopyFrom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopyFrom.Click

        With OpenFileDialog
            .AddExtension = False
            ' Unlike the save dialog, this one requires the file to exist, because the path
            ' becomes the source of a copy.
            .CheckFileExists = True
            .CheckPathExists = True
            .DefaultExt = "mdb"
            If Me.txtOldLocation.Text.Trim = "" Then
                .FileName = "LocalInformation.mdb"
            Else
                .FileName = Me.txtOldLocation.Text
            End If
            ' The 'All files' entry allows a source whose extension is not .mdb; the install step
            ' copies it under the new name unchanged.
            .Filter = "Database file|*.mdb|All files|*.*"
            .Title = "Select existing database"
            If .ShowDialog <> Windows.Forms.DialogResult.Cancel Then
                ' The chosen path goes into the source box, which btnInstall_Click checks for
                ' existence before copying.
                Me.txtOldLocation.Text = .FileName
            End If
        End With


    End Sub

    ''' <summary>
    ''' Keeps the form consistent with the selected install type. The source database controls are
    ''' needed only for create-from-existing. The configuration controls are disabled for upgrade
    ''' because btnInstall_Click does not rewrite the parameter files in that case.
    ''' </summary>
    Private Sub InstallTypeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbCreateBlank.CheckedChanged, rbCreateExisting.CheckedChanged, rbKeepDatabase.CheckedChanged

        ' Every option except create-from-existing disables the source database controls, since
        ' only that option copies from another file.
        If Me.rbCreateBlank.Checked OrElse Me.rbKeepDatabase.Checked OrElse Me.rbUpgrade.Checked Then
            Me.labExistingDB.Enabled = False
            Me.txtOldLocation.Enabled = False
            Me.btnCopyFrom.Enabled = False
        Else
            Me.labExistingDB.Enabled = True
            Me.txtOldLocation.Enabled = True
            Me.btnCopyFrom.Enabled = True
        End If
        ' An upgrade keeps the existing search, bureau, URL replacement, soft button and
        ' hide-references settings, so these controls are switched off and their values are not
        ' written during the install.
        If Me.rbUpgrade.Checked Then
            Me.grpSearchEngine.Enabled = False
            Me.labBureauName.Enabled = False
            Me.txtBureauName.Enabled = False
            Me.labReplace.Enabled = False
            Me.labReplaceWith.Enabled = False
            Me.txtDocumentURLReplacingText.Enabled = False
            Me.txtDocumentURLTextToReplace.Enabled = False
            Me.grpSoftButtonA.Enabled = False
            Me.grpSoftButtonB.Enabled = False
            Me.cbHideDocumentReferences.Enabled = False
            ' The location is filled in only when the box is blank, so a path the user has already
            ' typed or browsed to is never replaced.
            If Me.txtNewLocation.Text.Trim = "" Then
                ' See if we have an existing version 2.X
                If System.IO.File.Exists("C:\Program Files\WELTENOR\LordeNor\LocalInformation.xml") Then
                    Try
                        ' There is, so let's see if we can get the old location to copy from
                        Dim objOldLocationDoc As New Xml.XmlDocument
                        ' Load reads and parses the whole file; unreadable or malformed content
                        ' throws and is swallowed by the Catch below, which leaves the box blank.
                        objOldLocationDoc.Load("C:\Program Files\WELTENOR\LordeNor\LocalInformation.xml")
                        ' The directory element and the file name element must both exist directly
                        ' under the root and be non-blank after trimming; otherwise no path can be
                        ' built and the box is left alone.
                        If objOldLocationDoc.DocumentElement.SelectSingleNode("databaseDirectory") IsNot Nothing AndAlso objOldLocationDoc.DocumentElement.SelectSingleNode("databaseDirectory").InnerText.Trim <> "" AndAlso objOldLocationDoc.DocumentElement.SelectSingleNode("databaseName") IsNot Nothing AndAlso objOldLocationDoc.DocumentElement.SelectSingleNode("databaseName").InnerText.Trim <> "" Then
                            Dim strLocation As String = objOldLocationDoc.DocumentElement.SelectSingleNode("databaseDirectory").InnerText.Trim
                            ' The literal here is two backslash characters, so only a directory
                            ' ending in a doubled separator loses its last character, e.g.
                            ' 'S:\LI\\' becomes 'S:\LI\'.
                            If strLocation.EndsWith("\\") Then
                                strLocation = strLocation.Substring(0, strLocation.Length - 1)
                            End If
                            ' Path.Combine adds one separator when the directory lacks one, e.g.
                            ' 'S:\LI' and 'LocalInformation.mdb' give
                            ' 'S:\LI\LocalInformation.mdb'.
                            Me.txtNewLocation.Text = IO.Path.Combine(strLocation, objOldLocationDoc.DocumentElement.SelectSingleNode("databaseName").InnerText.Trim)
                        End If
                    Catch ex As Exception
                        ' Not a worry if this failed.  We just won't populate the data
                    End Try
                End If
            End If
        Else
            Me.grpSearchEngine.Enabled = True
            Me.labBureauName.Enabled = True
            Me.txtBureauName.Enabled = True
            Me.labReplace.Enabled = True
            Me.labReplaceWith.Enabled = True
            Me.txtDocumentURLReplacingText.Enabled = True
            Me.txtDocumentURLTextToReplace.Enabled = True
            Me.grpSoftButtonA.Enabled = True
            Me.grpSoftButtonB.Enabled = True
            Me.cbHideDocumentReferences.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Google and Bing fill in a fixed prefix, clear the suffix and lock both boxes, while None
    ''' clears and locks them. Other unlocks both boxes without changing their text, so whatever the
    ''' last preset wrote stays as a starting point the user can edit.
    ''' </summary>
    Private Sub SearchEngineChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbGoogle.CheckedChanged, rbMSN.CheckedChanged, rbNone.CheckedChanged, rbOther.CheckedChanged

        ' Sort out the state of controls when user selects a search option

        If Me.rbGoogle.Checked Then
            ' Choosing a preset overwrites any prefix the user typed while Other was selected.
            Me.txtSearchPrefix.Text = "http://www.google.co.uk/search?hl=en&q="
            Me.txtSearchSuffix.Text = ""
            Me.txtSearchPrefix.Enabled = False
            Me.txtSearchSuffix.Enabled = False
        ElseIf Me.rbMSN.Checked Then
            Me.txtSearchPrefix.Text = "http://www.bing.com/search?q="
            Me.txtSearchSuffix.Text = ""
            Me.txtSearchPrefix.Enabled = False
            Me.txtSearchSuffix.Enabled = False
        ElseIf Me.rbNone.Checked Then
            Me.txtSearchPrefix.Enabled = False
            Me.txtSearchSuffix.Enabled = False
            ' Clearing both texts matters later, because UpDateNode removes the searchPrefix and
            ' searchSuffix elements from the parameter file when it is given a blank value.
            Me.txtSearchPrefix.Text = ""
            Me.txtSearchSuffix.Text = ""
        Else
            Me.txtSearchPrefix.Enabled = True
            Me.txtSearchSuffix.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Does the whole installation in a fixed order: validate the form, check the target when
    ''' upgrading, prepare the database file, bring its schema up to date, copy the kit's
    ''' directories and, except for upgrade, rewrite the two parameter files. Each check shows one
    ''' message, focuses the offending control and returns, so the user sees only the first problem
    ''' found. Each later failure re-enables the Install button and restores the cursor before
    ''' returning; steps already completed stay done.
    ''' </summary>
    Private Sub btnInstall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInstall.Click

        ' Make sure our data seems right

        ' Check that we've got a valid new database location
        If Me.txtNewLocation.Text.Trim = "" Then
            ' A blank location stops everything, because every later path is derived from this
            ' one.
            MessageBox.Show("You must specify the location of the database.", "Missing database location", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.txtNewLocation.Focus()
            Exit Sub
        ElseIf (Me.rbKeepDatabase.Checked OrElse Me.rbUpgrade.Checked) AndAlso Not System.IO.File.Exists(Me.txtNewLocation.Text) Then
            MessageBox.Show("You have specified you want to keep the database at:" & vbCrLf & Me.txtNewLocation.Text & vbCrLf & "but there is no database at that location.", "Missing database location", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.txtNewLocation.Focus()
            Exit Sub
        End If

        ' Check that we've got a valid old database location
        If Me.rbCreateExisting.Checked AndAlso Me.txtOldLocation.Text.Trim = "" Then
            MessageBox.Show("You have selected the option to use an existing database but you" & vbCrLf & _
                                      "have not entered the location of the existing database.", "Missing database location", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.txtOldLocation.Focus()
            Exit Sub
        ElseIf Me.rbCreateExisting.Checked AndAlso Not System.IO.File.Exists(Me.txtOldLocation.Text) Then
            MessageBox.Show("You have selected the option to use an existing database but you" & vbCrLf & _
                                        "the location of the existing database you have specified is invalid.", "Invalid database location", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.txtOldLocation.Focus()
            Exit Sub
        End If

        ' Check that we've got a valid search engine address
        If Me.txtSearchPrefix.Text.Trim = "" AndAlso Me.rbOther.Checked Then
            ' A prefix is required only for the Other option; Google and Bing fill one in, and
            ' None leaves it blank on purpose.
            MessageBox.Show("You must specify a search engine prefix either by entering one directly," & vbCrLf & _
                                      "or selecting either 'Google',  'Bing' or 'None'.", "Search prefix missing", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.txtSearchPrefix.Focus()
            Exit Sub
        End If

        ' Check that we've got consistent document Url Text replacement parmaters
        If Me.txtDocumentURLReplacingText.Text <> "" AndAlso Me.txtDocumentURLTextToReplace.Text = "" Then
            ' Replacing text without any text to replace is rejected; the reverse, text to replace
            ' with empty replacing text, is accepted.
            MessageBox.Show("If you specify replacing text, you must also specify the text to replace.", "Text replacement error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.txtDocumentURLReplacingText.Focus()
            Exit Sub
        End If

        ' Make sure we have valid soft button data
        If Not Me.rbSoftAUnused.Checked AndAlso Me.txtSoftACaption.Text.Trim = "" Then
            ' Each active soft button needs a caption, tooltip and parameter. The checks run A
            ' before B, and caption, tooltip, parameter in that order, so focus lands on the first
            ' empty box. They run whatever install type is selected.
            MessageBox.Show("You must specify a caption for soft button A", "Missing Button A data", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.txtSoftACaption.Focus()
            Exit Sub
        End If
        If Not Me.rbSoftAUnused.Checked AndAlso Me.txtSoftATooltip.Text.Trim = "" Then
            MessageBox.Show("You must specify a tooltip for soft button A", "Missing Button A data", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.txtSoftATooltip.Focus()
            Exit Sub
        End If
        If Not Me.rbSoftAUnused.Checked AndAlso Me.txtSoftAParameter.Text.Trim = "" Then
            MessageBox.Show("You must specify a parameter for soft button A", "Missing Button A data", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.txtSoftAParameter.Focus()
            Exit Sub
        End If
        ' These are the same three checks for soft button B, driven by its own Unused option.
        If Not Me.rbSoftBUnused.Checked AndAlso Me.txtSoftBCaption.Text.Trim = "" Then
            MessageBox.Show("You must specify a caption for soft button B", "Missing Button B data", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.txtSoftBCaption.Focus()
            Exit Sub
        End If
        If Not Me.rbSoftBUnused.Checked AndAlso Me.txtSoftBTooltip.Text.Trim = "" Then
            MessageBox.Show("You must specify a tooltip for soft button B", "Missing Button B data", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.txtSoftBTooltip.Focus()
            Exit Sub
        End If
        If Not Me.rbSoftBUnused.Checked AndAlso Me.txtSoftBParameter.Text.Trim = "" Then
            MessageBox.Show("You must specify a parameter for soft button B", "Missing Button B data", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.txtSoftBParameter.Focus()
            Exit Sub
        End If

        ' Warn the user if they set the database location to a local drive
        If Me.txtNewLocation.Text.ToLower.StartsWith("c:") OrElse Me.txtNewLocation.Text.ToLower.StartsWith("d:") Then
            ' Only paths beginning with C: or D:, in either case, trigger this warning; a UNC path
            ' such as '\\server\share\LocalInformation.mdb' or any other drive letter passes
            ' without a question. Answering No returns the user to the location box.
            If MessageBox.Show("You seem to have specified the database is (to be) installed on a local drive." & vbCrLf & _
                                        "That is unlikely to be correct unless you are setting up a stand-alone" & vbCrLf & _
                                        "system, because the database location needs to be recognisable by" & vbCrLf & _
                                        "every PC on the network." & vbCrLf & _
                                        "Consider using a drive letter that is available to all the PCs on the" & vbCrLf & _
                                        "network or, better still, use the network name of the central PC." & vbCrLf & _
                                        "See the Installation Guide for more information." & vbCrLf & vbCrLf & _
                                        "Do you want to continue with the address you have specified?", "Are you sure?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                Me.txtNewLocation.Focus()
                Exit Sub
            End If
        End If

        ' Warn the user if they are about to overwrite an existing database
        If System.IO.File.Exists(Me.txtNewLocation.Text) AndAlso (Me.rbCreateBlank.Checked OrElse Me.rbCreateExisting.Checked) Then
            ' Only the two create options overwrite the file, so only they ask. Answering No
            ' abandons the install before anything has been changed.
            If MessageBox.Show("There is already a database at the location you have specified." & vbCrLf & _
                                        "Do you want to overwrite it?", "Are you sure?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                Me.txtNewLocation.Focus()
                Exit Sub
            End If
        End If

        ' Things look OK, continue installing the local information system.
        Dim boolVersionFilePresent As Boolean
        ' The kit's own directories, such as dataDirectory, systemInstall and systemObjects, are
        ' all found relative to the folder the installer runs from.
        Dim strAppStartupPath As String = Application.StartupPath
        Dim strVersionFileName As String = ""
        Dim fiVersion As System.IO.FileInfo

        ' Get the directory from the database location - This will be our target installation directory
        Dim fiDatabase As New System.IO.FileInfo(Me.txtNewLocation.Text)
        ' The installation target is the folder that holds the database, e.g.
        ' 'S:\LI\LocalInformation.mdb' gives target 'S:\LI' and database name
        ' 'LocalInformation.mdb'. All system directories are placed alongside the database.
        Dim strTargetInstallationDirectory As String = fiDatabase.DirectoryName
        Dim strDatabaseName As String = fiDatabase.Name

        ' When upgrading, make sure there is a complete version 2 installation at the target
        If Me.rbUpgrade.Checked Then
            ' An upgrade proceeds only when all four system directories and both XML parameter
            ' files are already present, because the upgrade path later keeps the existing XML
            ' files and never writes fresh ones.
            If Not Directory.Exists(IO.Path.Combine(strTargetInstallationDirectory, "systemDocumentation")) OrElse _
               Not Directory.Exists(IO.Path.Combine(strTargetInstallationDirectory, "systemInstall")) OrElse _
               Not Directory.Exists(IO.Path.Combine(strTargetInstallationDirectory, "systemLogs")) OrElse _
               Not Directory.Exists(IO.Path.Combine(strTargetInstallationDirectory, "systemObjects")) OrElse _
               Not System.IO.File.Exists(IO.Path.Combine(strTargetInstallationDirectory, "systemObjects\" & "LocalInformation.xml")) OrElse _
               Not System.IO.File.Exists(IO.Path.Combine(strTargetInstallationDirectory, "systemObjects\" & "LIMaintenance.xml")) Then
                MessageBox.Show("Either there is not a valid version 2 installation at the location you specified" & vbCrLf & _
                "or it is missing a key directory or file.  You cannot use the upgrade option with this installation." & vbCrLf & _
                "Use one of the full installation options instead.", "Invalid target installation", MessageBoxButtons.OK, _
                 MessageBoxIcon.Error)
                Exit Sub
            End If
        End If

        ' Change the cursor to indicate work is happening
        Me.Cursor = Cursors.WaitCursor
        ' The button stays disabled until a failure path re-enables it or the form closes after
        ' success.
        Me.btnInstall.Enabled = False

        ' Start by sorting out the database
        If Me.rbCreateBlank.Checked Then
            Try
                ' The blank template database ships in the kit's dataDirectory and is copied over
                ' any existing file, which the user has already agreed to overwrite.
                File.Copy(System.IO.Path.Combine(strAppStartupPath, "dataDirectory\LocalInformation.mdb"), _
                   Me.txtNewLocation.Text, True)
            Catch ex As Exception
                MessageBox.Show("Problem encountered copying the blank database.  Program cannot contine." & vbCrLf & _
                                  "Installation has failed." & vbCrLf & vbCrLf & _
                                  "Problem was: " & ex.Message, "Problem copying database", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.btnInstall.Enabled = True
                Me.Cursor = Cursors.Default
                Exit Sub
            End Try
        ElseIf Me.rbCreateExisting.Checked Then
            Try
                ' This is the same overwriting copy, but from the source database the user chose.
                File.Copy(Me.txtOldLocation.Text, Me.txtNewLocation.Text, True)
            Catch ex As Exception
                MessageBox.Show("Problem encountered copying the existing database " & Me.txtOldLocation.Text & "." & vbCrLf & _
                                   "Program cannot contine." & vbCrLf & _
                                   "Installation has failed." & vbCrLf & vbCrLf & _
                                   "Problem was: " & ex.Message, "Problem copying database", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.btnInstall.Enabled = True
                Me.Cursor = Cursors.Default
                Exit Sub
            End Try
        End If

        ' Now open the new database to update the structure
        Dim objLIDatabase As liDB = Nothing
        Try
            ' Keep and upgrade skip both copies and open the database already at the new location.
            ' The query on LIEntry loads the columns that the GetOrdinal probes below test, and it
            ' makes a missing or unreadable database fail here with a clear message.
            objLIDatabase = New liDB(Me.txtNewLocation.Text)
            objLIDatabase.ExecuteToResults("Select * From LIEntry")
        Catch ex As Exception
            MessageBox.Show("Problem encountered opening the database at " & Me.txtNewLocation.Text & "." & vbCrLf & _
                                "Program cannot contine." & vbCrLf & _
                                "Installation has failed." & vbCrLf & vbCrLf & _
                                "Problem was: " & ex.Message, "Problem opening database", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' objLIDatabase is still Nothing when the constructor itself threw, which is why it is
            ' checked before closing.
            If objLIDatabase IsNot Nothing Then objLIDatabase.Close()
            Me.btnInstall.Enabled = True
            Me.Cursor = Cursors.Default
            Exit Sub
        End Try

        ' If the database doesn't already have a field called 'Popularity, create it and load
        ' it with the data from the Popular field, before deleting the Popular field
        Dim boolPopularFieldFound As Boolean = False
        Dim lngPopularFieldNumber As Integer
        Try
            ' GetOrdinal throws when the column is absent, so reaching the next line means the old
            ' Popular column exists and its data must be migrated.
            lngPopularFieldNumber = objLIDatabase.GetOrdinal("Popular")
            boolPopularFieldFound = True
        Catch ex As Exception
            ' If it's not found, this will throw an error, hence the need for the catch
            ' We'll just ignore this
        End Try
        Dim lngNewFieldNumber As Integer
        Try
            ' This is the same probe for Popularity: success means the column already exists and
            ' nothing is added, so the Catch block is the path that adds it.
            lngNewFieldNumber = objLIDatabase.GetOrdinal("Popularity")
        Catch ex As Exception
            ' Add the new field if needed
            Try
                ' The open result set is closed before the ALTER TABLE runs against the same
                ' table.
                objLIDatabase.CloseResults()
                ' The column is NOT NULL with a default of 2, the same value the migration below
                ' gives to entries not marked Popular.
                objLIDatabase.ExecuteDirect("ALTER TABLE LIEntry ADD COLUMN Popularity Byte NOT NULL DEFAULT 2")
            Catch ex2 As Exception
                MessageBox.Show("Problem encountered adding field 'Popularity' to the database at " & Me.txtNewLocation.Text & "." & vbCrLf & _
                                    "Program cannot contine." & vbCrLf & _
                                    "Installation has failed." & vbCrLf & vbCrLf & _
                                    "Problem was: " & ex2.Message, "Problem adding field", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' Every failure after the database is open closes it before restoring the form and
                ' returning.
                objLIDatabase.Close()
                Me.btnInstall.Enabled = True
                Me.Cursor = Cursors.Default
                Exit Sub
            End Try
        End Try

        ' Migration runs whenever Popular exists, even if Popularity was already there. It ends by
        ' dropping Popular, so a second run finds nothing to migrate.
        If boolPopularFieldFound Then
            ' Update the Popularity field using the data from the Popular field
            Try
                ' True maps to 1 and other values to 2, e.g. a row with Popular = true ends with
                ' Popularity 1. Rows where Popular is null match neither comparison and keep their
                ' current Popularity.
                objLIDatabase.ExecuteDirect("UPDATE LIEntry SET Popularity = 2 WHERE Popular <> true")
                objLIDatabase.ExecuteDirect("UPDATE LIEntry SET Popularity = 1 WHERE Popular = true")
            Catch ex3 As Exception
                MessageBox.Show("Problem encountered updating field 'Popularity' from the 'Popular' field in the database at " & Me.txtNewLocation.Text & "." & vbCrLf & _
                                       "Program cannot contine." & vbCrLf & _
                                       "Installation has failed." & vbCrLf & vbCrLf & _
                                       "Problem was: " & ex3.Message, "Problem updating field", MessageBoxButtons.OK, MessageBoxIcon.Error)
                objLIDatabase.Close()
                Me.btnInstall.Enabled = True
                Me.Cursor = Cursors.Default
                Exit Sub
            End Try
            ' Remove the 'Popular field altogether
            Try
                ' Popular is dropped only after both updates have succeeded, so its data is copied
                ' before the column goes.
                objLIDatabase.ExecuteDirect("ALTER TABLE LIEntry DROP COLUMN Popular")
            Catch ex3 As Exception
                MessageBox.Show("Problem encountered deleting field 'Popular' from the database at " & Me.txtNewLocation.Text & "." & vbCrLf & _
                                       "Program cannot contine." & vbCrLf & _
                                       "Installation has failed." & vbCrLf & vbCrLf & _
                                       "Problem was: " & ex3.Message, "Problem deleting field", MessageBoxButtons.OK, MessageBoxIcon.Error)
                objLIDatabase.Close()
                Me.btnInstall.Enabled = True
                Me.Cursor = Cursors.Default
                Exit Sub
            End Try
        End If

        ' If the database doesn't already have a field called 'RequiresPTag', create it and load
        ' it with 'true' values
        Dim lngPTagFieldNumber As Integer
        ' Read the columns afresh: the result set above may have been closed to add Popularity.
        objLIDatabase.CloseResults()
        objLIDatabase.ExecuteToResults("Select * From LIEntry")
        Try
            ' An existing RequiresPTags column is left as it is. Either way the result set is
            ' closed before the table creation below.
            lngPTagFieldNumber = objLIDatabase.GetOrdinal("RequiresPTags")
            objLIDatabase.CloseResults()
        Catch ex As Exception
            ' Add the new field if needed
            Try
                objLIDatabase.CloseResults()
                ' The yes/no column is added without a default, so the following UPDATE sets every
                ' existing row to -1, the value Access stores for true.
                objLIDatabase.ExecuteDirect("ALTER TABLE LIEntry ADD COLUMN RequiresPTags yesno")
                objLIDatabase.ExecuteDirect("UPDATE LIEntry Set RequiresPTags = -1")
            Catch ex2 As Exception
                MessageBox.Show("Problem encountered adding field 'RequiresPTags' to the database at " & Me.txtNewLocation.Text & "." & vbCrLf & _
                                    "Program cannot contine." & vbCrLf & _
                                    "Installation has failed." & vbCrLf & vbCrLf & _
                                    "Problem was: " & ex2.Message, "Problem adding field", MessageBoxButtons.OK, MessageBoxIcon.Error)
                objLIDatabase.Close()
                Me.btnInstall.Enabled = True
                Me.Cursor = Cursors.Default
                Exit Sub
            End Try
        End Try

        ' Now make sure that we have the database structure to handle the 'Hide' capability
        Dim strProcessToExecute As String = "CREATE TABLE LIGroup (GroupId varchar(10), GroupDescription varchar(50) NOT NULL, ShowMore yesno NOT NULL, ShowSoftKeys yesno NOT NULL, ShowLogin yesno NOT NULL, ShowChangePassword yesno NOT NULL, PRIMARY KEY(GroupId));"
        Try
            ' LIGroup is created first because LIWebUser and LIHide both declare foreign keys to
            ' its GroupId. Any failure here is ignored, not only one caused by an existing table.
            objLIDatabase.ExecuteDirect(strProcessToExecute)
        Catch
            ' Ignore the error if the table already exists
        End Try
        Dim boolUserTableCreated As Boolean = False
        strProcessToExecute = "CREATE TABLE LIWebUser ([UserId] text(50) NOT NULL PRIMARY KEY, [Password] text(50) NOT NULL, GroupId varchar(10) REFERENCES LIGroup (GroupId));"
        ' boolUserTableCreated becomes True only when this CREATE succeeds, meaning the table was
        ' just made and already has a GroupId column. It stays False when the table was already
        ' there, which is what sends the code into the GroupId check below.
        Try
            objLIDatabase.ExecuteDirect(strProcessToExecute)
            boolUserTableCreated = True
        Catch
            ' Ignore the error if the table already exists
        End Try
        ' An existing LIWebUser table may lack GroupId, so its columns are probed the same way as
        ' those of LIEntry, and the column is added when absent.
        If Not boolUserTableCreated Then
            ' Make sure the LIWebUser table has GroupId data
            objLIDatabase.ExecuteToResults("Select * From LIWebUser")
            ' This is the same GetOrdinal probe used for LIEntry: a throw means GroupId is
            ' missing.
            Try
                Dim lngGroupIdordinal As Integer = objLIDatabase.GetOrdinal("GroupId")
                objLIDatabase.CloseResults()
            Catch ex As Exception
                ' If it fails, we need to add a GroupID field to this table...
                objLIDatabase.CloseResults()
                ' This ALTER TABLE runs inside the Catch block with no Try of its own, so an
                ' exception from it reaches the handlers registered in Main_Load.
                objLIDatabase.ExecuteDirect("ALTER TABLE LIWebUser ADD COLUMN GroupId varchar(10) REFERENCES LIGroup (GroupId)")
            End Try
        End If
        ' LIHide links an entry to a group, with one row per pair because of the composite primary
        ' key. It references both LIEntry and LIGroup, so it is created after them.
        strProcessToExecute = "CREATE TABLE LIHide (ItemId int REFERENCES LIEntry(ItemId), GroupId varchar(10) NOT NULL REFERENCES LIGroup(GroupId), PRIMARY KEY(ItemId, GroupId))"
        Try
            objLIDatabase.ExecuteDirect(strProcessToExecute)
        Catch
            ' Ignore the error if the table already exists
        End Try

        ' The database is closed before any files are copied into its directory.
        objLIDatabase.Close()
        objLIDatabase = Nothing

        ' OK, database is updated / (un)installed, now copy over our new system stuff

        ' Find the version file name in the installation kit and see whether the target
        ' already has a file of that name
        Dim diDataDirectoryFiles As New DirectoryInfo(System.IO.Path.Combine(strAppStartupPath, "dataDirectory"))
        ' Takes the first file in the kit's dataDirectory whose name starts with VERSION, in the
        ' order GetFiles returns them; if none matches, the name stays empty.
        For Each fiVersion In diDataDirectoryFiles.GetFiles
            ' ToUpper makes the match ignore case, so 'version.txt' and 'VERSION2.TXT' both
            ' qualify.
            If fiVersion.Name.ToUpper.StartsWith("VERSION") Then
                strVersionFileName = fiVersion.Name
                Exit For
            End If
        Next
        ' This is worked out before the copy below replaces matching files at the target, so it
        ' records whether the target had a file of that name beforehand. An empty name always
        ' gives False.
        boolVersionFilePresent = strVersionFileName <> "" AndAlso System.IO.File.Exists(System.IO.Path.Combine(strTargetInstallationDirectory, strVersionFileName))

        ' Copy the version file to the target (from the source installation kit), remove any
        ' existing version file and then clear the read-only flags on the target directory files
        If Not CreateAndCopy(strTargetInstallationDirectory, System.IO.Path.Combine(strAppStartupPath, "dataDirectory"), "Version", "", False) Then
            ' CreateAndCopy has already shown its own message, so this path only restores the
            ' button and cursor. With the 'Version' prefix, it deleted target files starting with
            ' 'version' in any case and copied only such files from the kit; a kit with none
            ' counts as a failure.
            Me.btnInstall.Enabled = True
            Me.Cursor = Cursors.Default
            Exit Sub
        End If
        ' Clears the read-only flag on files directly in the target directory, including the
        ' database itself; subdirectories are handled by the later CreateAndCopy calls.
        If Not RemoveReadOnly(strTargetInstallationDirectory) Then
            Me.btnInstall.Enabled = True
            Me.Cursor = Cursors.Default
            Exit Sub
        End If
        ' If we have an existing version file (i.e. an old version file), rename it
        ' to ensure we keep it for posterity
        If boolVersionFilePresent Then
            ' Rename is the Visual Basic runtime file rename, and appending 'a' changes the whole
            ' name, e.g. 'Version3.txt' becomes 'Version3.txta'. It runs outside any Try.
            Rename(System.IO.Path.Combine(strTargetInstallationDirectory, strVersionFileName), System.IO.Path.Combine(strTargetInstallationDirectory, strVersionFileName & "a"))
        End If

        ' Copy over the install directory from the source to the target
        If Not CreateAndCopy(System.IO.Path.Combine(strTargetInstallationDirectory, "systemInstall"), System.IO.Path.Combine(strAppStartupPath, "systemInstall"), "", "", False) Then
            Me.btnInstall.Enabled = True
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        ' Remove the out-of-date batch files that have been copied ...
        Try
            ' Four named batch files are deleted from the target's systemObjects directory after
            ' systemInstall is copied and before systemObjects is refreshed. One Try covers all
            ' four, so an error on one skips the deletions after it.
            If System.IO.File.Exists(System.IO.Path.Combine(strTargetInstallationDirectory, "systemObjects\" & "SOLNETIXCheckVersion.bat")) Then
                System.IO.File.Delete(System.IO.Path.Combine(strTargetInstallationDirectory, "systemObjects\" & "SOLNETIXCheckVersion.bat"))
            End If
            If System.IO.File.Exists(System.IO.Path.Combine(strTargetInstallationDirectory, "systemObjects\" & "CABLIMCheckVersion.bat")) Then
                System.IO.File.Delete(System.IO.Path.Combine(strTargetInstallationDirectory, "systemObjects\" & "CABLIMCheckVersion.bat"))
            End If
            If System.IO.File.Exists(System.IO.Path.Combine(strTargetInstallationDirectory, "systemObjects\" & "SOLNETIXCopyNew.bat")) Then
                System.IO.File.Delete(System.IO.Path.Combine(strTargetInstallationDirectory, "systemObjects\" & "SOLNETIXCopyNew.bat"))
            End If
            If System.IO.File.Exists(System.IO.Path.Combine(strTargetInstallationDirectory, "systemObjects\" & "CABLIMCopyNew.bat")) Then
                System.IO.File.Delete(System.IO.Path.Combine(strTargetInstallationDirectory, "systemObjects\" & "CABLIMCopyNew.bat"))
            End If
        Catch ex As Exception
            ' Ignore the error
        End Try

        ' Then the object directory
        If Me.rbUpgrade.Checked Then
            ' An upgrade copies every systemObjects file except those ending in .xml, so the
            ' target's existing LocalInformation.xml and LIMaintenance.xml, checked for earlier,
            ' keep their settings.
            If Not CreateAndCopy(System.IO.Path.Combine(strTargetInstallationDirectory, "systemObjects"), System.IO.Path.Combine(strAppStartupPath, "systemObjects"), "", ".xml", False) Then
                Me.btnInstall.Enabled = True
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
        Else
            ' A full install copies everything, including fresh XML parameter files that the steps
            ' below then fill in.
            If Not CreateAndCopy(System.IO.Path.Combine(strTargetInstallationDirectory, "systemObjects"), System.IO.Path.Combine(strAppStartupPath, "systemObjects"), "", "", False) Then
                Me.btnInstall.Enabled = True
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
        End If
        ' Then the log directory
        If Not CreateAndCopy(System.IO.Path.Combine(strTargetInstallationDirectory, "systemLogs"), System.IO.Path.Combine(strAppStartupPath, "systemLogs"), "", "", True) Then
            ' The logs and documentation copies pass AllowNoFiles True, so an empty kit directory
            ' is accepted for these two.
            Me.btnInstall.Enabled = True
            Me.Cursor = Cursors.Default
            Exit Sub
        End If
        ' Finally (!), the documentation directory
        If Not CreateAndCopy(System.IO.Path.Combine(strTargetInstallationDirectory, "systemDocumentation"), System.IO.Path.Combine(strAppStartupPath, "systemDocumentation"), "", "", True) Then
            Me.btnInstall.Enabled = True
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        ' Now we'll sort out the default configuration data...
        ' ... but first, if we are upgrading an existing version 2 system, do not perform these updates.
        If Not Me.rbUpgrade.Checked Then
            ' ... start by 'upgrading' (really setting) the parameter file.

            ' Create and load an XML Document objects
            Dim objParameters As New Xml.XmlDocument
            Dim objMaintenace As New Xml.XmlDocument
            ' Loading is outside any Try, so a missing or malformed parameter file reaches the
            ' form's exception handlers instead of a message here.
            objParameters.Load(System.IO.Path.Combine(strTargetInstallationDirectory, "systemObjects\LocalInformation.xml"))

            ' Update the default parameters
            UpDateNode(objParameters, "databaseName", strDatabaseName)
            ' Directory values are stored with a trailing backslash: a root target such as 'S:\'
            ' already has one, while 'S:\LI' becomes 'S:\LI\'.
            If strTargetInstallationDirectory.EndsWith("\") Then
                UpDateNode(objParameters, "databaseDirectory", strTargetInstallationDirectory)
            Else
                UpDateNode(objParameters, "databaseDirectory", strTargetInstallationDirectory & "\")
            End If
            ' The log directory is written without a trailing separator, e.g. 'S:\LI\systemLogs'.
            UpDateNode(objParameters, "logDirectory", System.IO.Path.Combine(strTargetInstallationDirectory, "systemLogs"))
            ' A blank value removes the element rather than writing an empty one, so choosing None
            ' leaves no searchPrefix or searchSuffix in the file.
            UpDateNode(objParameters, "searchPrefix", Me.txtSearchPrefix.Text)
            UpDateNode(objParameters, "searchSuffix", Me.txtSearchSuffix.Text)
            UpDateNode(objParameters, "BureauName", Me.txtBureauName.Text)
            ' The Boolean overload is chosen here: a checked box makes sure an empty
            ' hideDocReferences element exists and an unchecked one removes it, so the element's
            ' presence alone carries the setting.
            UpDateNode(objParameters, "hideDocReferences", Me.cbHideDocumentReferences.Checked)
            UpDateNode(objParameters, "documentURLTextToReplace", Me.txtDocumentURLTextToReplace.Text)
            UpDateNode(objParameters, "documentURLReplacingText", Me.txtDocumentURLReplacingText.Text)

            ' Do soft button A
            UpDateNode(objParameters, "softButtonA", (Me.rbSoftAIndex.Checked OrElse Me.rbSoftAWeb.Checked OrElse Me.rbSoftADocument.Checked))
            ' The Boolean UpDateNode call just above makes sure the softButtonA element exists
            ' before any child is written, which UpDateChildNode needs because it works inside
            ' that parent.
            If Me.rbSoftAIndex.Checked OrElse Me.rbSoftAWeb.Checked OrElse Me.rbSoftADocument.Checked Then
                UpDateChildNode(objParameters, "softButtonA", "caption", Me.txtSoftACaption.Text)
                UpDateChildNode(objParameters, "softButtonA", "tooltip", Me.txtSoftATooltip.Text)
                UpDateChildNode(objParameters, "softButtonA", "parameter", Me.txtSoftAParameter.Text)
                ' The spin box value is written as a whole number, e.g. 14 gives '14'. It is saved
                ' for all three actions, even though the box is enabled only for Index lookup.
                UpDateChildNode(objParameters, "softButtonA", "numberOfDaysForNew", Me.nupdSoftA.Value.ToString("#0"))
                ' Document lookup is the fallback, because reaching this branch means one of the
                ' three active options is checked and Index and Web have been ruled out.
                If Me.rbSoftAIndex.Checked Then
                    UpDateChildNode(objParameters, "softButtonA", "action", "Index lookup")
                ElseIf Me.rbSoftAWeb.Checked Then
                    UpDateChildNode(objParameters, "softButtonA", "action", "Web lookup")
                Else
                    UpDateChildNode(objParameters, "softButtonA", "action", "Document lookup")
                End If
            End If

            ' Do soft button B
            UpDateNode(objParameters, "softButtonB", (Me.rbSoftBIndex.Checked OrElse Me.rbSoftBWeb.Checked OrElse Me.rbSoftBDocument.Checked))
            ' Soft button B follows the same steps as A, with its own controls and element.
            If Me.rbSoftBIndex.Checked OrElse Me.rbSoftBWeb.Checked OrElse Me.rbSoftBDocument.Checked Then
                UpDateChildNode(objParameters, "softButtonB", "caption", Me.txtSoftBCaption.Text)
                UpDateChildNode(objParameters, "softButtonB", "tooltip", Me.txtSoftBTooltip.Text)
                UpDateChildNode(objParameters, "softButtonB", "parameter", Me.txtSoftBParameter.Text)
                UpDateChildNode(objParameters, "softButtonB", "numberOfDaysForNew", Me.nupdSoftB.Value.ToString("#0"))
                If Me.rbSoftBIndex.Checked Then
                    UpDateChildNode(objParameters, "softButtonB", "action", "Index lookup")
                ElseIf Me.rbSoftBWeb.Checked Then
                    UpDateChildNode(objParameters, "softButtonB", "action", "Web lookup")
                Else
                    UpDateChildNode(objParameters, "softButtonB", "action", "Document lookup")
                End If
            End If

            ' Save the new version of the document
            Try
                ' The parameter changes exist only in memory until this save writes them back over
                ' the file just copied in.
                objParameters.Save(System.IO.Path.Combine(strTargetInstallationDirectory, "systemObjects\LocalInformation.xml"))
            Catch ex As Exception
                MessageBox.Show("Unable to save the changes to the Local Information parameter file" & vbCrLf & _
                                "(" & System.IO.Path.Combine(strTargetInstallationDirectory, "systemObjects\LocalInformation.xml") & ")." & vbCrLf & _
                            "Installation has failed." & vbCrLf & vbCrLf & _
                            "Problem is: " & ex.Message, "Problem updating data", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' These restores match every other failure path; the database changes and files
                ' copied so far remain.
                Me.btnInstall.Enabled = True
                Me.Cursor = Cursors.Default
                Exit Sub
            End Try

            ' Now do the Maintenance parameter file
            objMaintenace.Load(System.IO.Path.Combine(strTargetInstallationDirectory, "systemObjects\LIMaintenance.xml"))

            ' Update the default parameters
            UpDateNode(objMaintenace, "databaseName", strDatabaseName)
            ' LIMaintenance.xml receives only the database name and directory, formatted the same
            ' way as in the main parameter file.
            If strTargetInstallationDirectory.EndsWith("\") Then
                UpDateNode(objMaintenace, "databaseDirectory", strTargetInstallationDirectory)
            Else
                UpDateNode(objMaintenace, "databaseDirectory", strTargetInstallationDirectory & "\")
            End If

            ' Save the new version of the document
            Try
                objMaintenace.Save(System.IO.Path.Combine(strTargetInstallationDirectory, "systemObjects\LIMaintenance.xml"))
            Catch ex As Exception
                MessageBox.Show("Unable to save the changes to the Local Information parameter file" & vbCrLf & _
                                "(" & System.IO.Path.Combine(strTargetInstallationDirectory, "systemObjects\LIMaintenance.xml") & ")." & vbCrLf & _
                            "Installation has failed." & vbCrLf & vbCrLf & _
                            "Problem is: " & ex.Message, "Problem updating data", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.btnInstall.Enabled = True
                Me.Cursor = Cursors.Default
                Exit Sub
            End Try
        End If

        ' Finish up
        Me.Cursor = Cursors.Default
        ' After success the program closes itself; the user does not return to the form once an
        ' install has completed.
        MessageBox.Show("Network install has completed successfully." & vbCrLf & vbCrLf & _
                          "Click OK to shut this program down.", "Success!", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Me.Close()
        Application.Exit()

    End Sub

    ''' <summary>
    ''' Clears the read-only attribute on every file directly inside PathToClear, but not in its
    ''' subdirectories. At the first file it cannot change, it shows a message and returns False,
    ''' leaving later files untouched; otherwise it returns True, including for an empty directory.
    ''' </summary>
    Private Function RemoveReadOnly(ByVal PathToClear As String) As Boolean

        Dim dirTarget As New IO.DirectoryInfo(PathToClear)
        ' GetFiles lists only files directly in the directory, and throws if the directory does
        ' not exist.
        Dim fileList As IO.FileInfo() = dirTarget.GetFiles

        ' Unset any 'read-only' flags on the files.
        For Each fFileToClear As IO.FileInfo In fileList
            ' The And mask tests only the ReadOnly bit, so only files that have it set are
            ' touched.
            If (fFileToClear.Attributes And FileAttributes.ReadOnly) <> 0 Then
                Try
                    ' Xor flips the bit, and since it is known to be set here, this clears it and
                    ' keeps the other attributes, e.g. ReadOnly plus Archive becomes Archive.
                    fFileToClear.Attributes = fFileToClear.Attributes Xor FileAttributes.ReadOnly
                Catch ex As Exception
                    MessageBox.Show("Unable to unset the read-only flag on file " & fFileToClear.FullName & vbCrLf & _
                                       "Installation has failed." & vbCrLf & vbCrLf & _
                                       "Problem was: " & ex.Message, "Problem unsetting read-only", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End Try
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' When IncludeFilePrefix is not empty, it limits both the deletion and the copy to names
    ''' starting with it. When SkipFileSuffix is not empty, it excludes names ending with it from
    ''' the copy only. Both comparisons ignore case, and only files directly in SourcePath are
    ''' copied. Every failure shows its own message and returns False, so callers only need to
    ''' restore the form.
    ''' </summary>
    Private Function CreateAndCopy(ByVal TargetPath As String, ByVal SourcePath As String, ByVal IncludeFilePrefix As String, ByVal SkipFileSuffix As String, ByVal AllowNoFiles As Boolean) As Boolean

        ' Paths are full paths...
        ' Either TargetPath exists, in which case we need to delete the matching files,
        ' or it doesn't exist in which case we can create it
        ' Then for all the files in SourcePath, copy them to TargetPath

        If Not IO.Directory.Exists(TargetPath) Then
            ' CreateDirectory also builds any missing parent directories.
            IO.Directory.CreateDirectory(TargetPath)
        End If

        ' Delete the existing target files
        If IncludeFilePrefix <> "" Then
            ' ... but only for the specified files
            Dim fiTargetFile As System.IO.FileInfo
            Dim diTarget As New DirectoryInfo(TargetPath)
            For Each fiTargetFile In diTarget.GetFiles
                ' Deletion happens only when a prefix is given. Without one, target files the kit
                ' does not contain stay in place, and files with the same name are overwritten by
                ' the copy.
                If fiTargetFile.Name.ToUpper.StartsWith(IncludeFilePrefix.ToUpper) Then
                    Try
                        fiTargetFile.Delete()
                    Catch ex As Exception
                        MessageBox.Show("Problem encountered deleting file " & fiTargetFile.FullName & "," & vbCrLf & _
                                               "Program cannot contine." & vbCrLf & _
                                               "Installation has failed." & vbCrLf & vbCrLf & _
                                               "Problem was: " & ex.Message, "Problem deleting a file", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return False
                    End Try
                End If
            Next fiTargetFile
        End If

        ' Then do the copying
        Dim diSource As DirectoryInfo
        Dim fiSource As System.IO.FileInfo
        Dim intFileCount As Integer = 0
        diSource = New DirectoryInfo(SourcePath)
        For Each fiSource In diSource.GetFiles
            ' A file is copied only when it passes both filters, e.g. with SkipFileSuffix '.xml',
            ' 'LocalInformation.xml' is skipped while 'Setup.exe' is copied.
            If IncludeFilePrefix = "" OrElse fiSource.Name.ToUpper.StartsWith(IncludeFilePrefix.ToUpper) Then
                If SkipFileSuffix = "" OrElse Not fiSource.Name.ToUpper.EndsWith(SkipFileSuffix.ToUpper) Then
                    Try
                        ' Overwriting is allowed, and intFileCount counts only copies that
                        ' succeeded, which drives the empty-source check below.
                        File.Copy(System.IO.Path.Combine(SourcePath, fiSource.Name), System.IO.Path.Combine(TargetPath, fiSource.Name), True)
                        intFileCount += 1
                    Catch ex As Exception
                        MessageBox.Show("Problem encountered copying file " & System.IO.Path.Combine(SourcePath, fiSource.Name) & " to" & vbCrLf & _
                                      "directory " & TargetPath & "." & vbCrLf & _
                                          "Program cannot contine." & vbCrLf & _
                                          "Installation has failed." & vbCrLf & vbCrLf & _
                                          "Problem was: " & ex.Message, "Problem copying files", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return False
                    End Try
                End If
            End If
        Next
        ' Check we actually copied some files
        If Not AllowNoFiles AndAlso intFileCount = 0 Then
            ' When AllowNoFiles is False, copying nothing is a failure, and the message names the
            ' prefix when one was used.
            If IncludeFilePrefix = "" Then
                MessageBox.Show("No files found to copy between " & SourcePath & vbCrLf & "and " & TargetPath & "." & vbCrLf & _
                                      "Program cannot contine." & vbCrLf & _
                                      "Installation has failed.", "Problem copying files", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                MessageBox.Show("No files found starting with '" & IncludeFilePrefix & "' to copy between " & SourcePath & " and" & vbCrLf & TargetPath & "." & vbCrLf & _
                                      "Program cannot contine." & vbCrLf & _
                                      "Installation has failed.", "Problem copying files", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            Return False
        End If

        ' Now sort out the read-only flag on the target files
        Return RemoveReadOnly(TargetPath)

    End Function

    ''' <summary>
    ''' When the child is missing and the value is non-blank, a new element is appended at the end
    ''' of the root. A value that is blank after trimming does nothing if the child is already
    ''' absent, and non-blank values are stored untrimmed. NodeName is used as an XPath expression
    ''' relative to the root, so only direct children match.
    ''' </summary>
    Private Sub UpDateNode(ByVal Document As Xml.XmlDocument, ByVal NodeName As String, ByVal NewValue As String)

        ' Updates the XML document passed, by changing the value of the first occurence of the node
        ' Setting the NewValue to blank will remove the node instead.
        Dim objNode As Xml.XmlNode
        With Document.DocumentElement
            If NewValue.Trim = "" AndAlso .SelectSingleNode(NodeName) Is Nothing Then
                Return
            Else
                If NewValue.Trim = "" Then
                    ' Only the first matching child is removed; any others with the same name
                    ' stay.
                    .RemoveChild(.SelectSingleNode(NodeName))
                ElseIf .SelectSingleNode(NodeName) Is Nothing Then
                    objNode = Document.CreateElement(NodeName)
                    objNode.InnerText = NewValue
                    .AppendChild(objNode)
                Else
                    .SelectSingleNode(NodeName).InnerText = NewValue
                End If
            End If
        End With

    End Sub

    ''' <summary>
    ''' Treats an element as a flag whose presence is the value. An element that is already there
    ''' keeps its content and children, e.g. a softButtonA element keeps its caption when Add is
    ''' True; a new one is appended empty at the end of the root.
    ''' </summary>
    Private Sub UpDateNode(ByVal Document As Xml.XmlDocument, ByVal NodeName As String, ByVal Add As Boolean)

        ' Updates the XML document passed, by adding the node if it is missing
        ' or removing it when Add is false.
        Dim objNode As Xml.XmlNode
        With Document.DocumentElement
            If Add AndAlso .SelectSingleNode(NodeName) IsNot Nothing Then
                Return
            ElseIf Not Add AndAlso .SelectSingleNode(NodeName) IsNot Nothing Then
                .RemoveChild(.SelectSingleNode(NodeName))
            ElseIf Add AndAlso .SelectSingleNode(NodeName) Is Nothing Then
                objNode = Document.CreateElement(NodeName)
                .AppendChild(objNode)
            End If
        End With

    End Sub

    ''' <summary>
    ''' Follows the same rules as the string UpDateNode, but inside the first child of the root
    ''' named ParentNode instead of the root itself. The parent must already exist, which
    ''' btnInstall_Click ensures by calling the Boolean UpDateNode first.
    ''' </summary>
    Private Sub UpDateChildNode(ByVal Document As Xml.XmlDocument, ByVal ParentNode As String, ByVal NodeName As String, ByVal NewValue As String)

        ' Updates the XML document passed, by changing the value of the first occurence of the node
        ' Setting the NewValue to blank will remove the node instead.
        Dim objNode As Xml.XmlNode
        ' SelectSingleNode returns the first direct child of the root with that name, or Nothing.
        Dim objParent As Xml.XmlNode = Document.DocumentElement.SelectSingleNode(ParentNode)
        With objParent
            If NewValue.Trim = "" AndAlso .SelectSingleNode(NodeName) Is Nothing Then
                Return
            Else
                If NewValue.Trim = "" Then
                    .RemoveChild(.SelectSingleNode(NodeName))
                ElseIf .SelectSingleNode(NodeName) Is Nothing Then
                    objNode = Document.CreateElement(NodeName)
                    objNode.InnerText = NewValue
                    .AppendChild(objNode)
                Else
                    .SelectSingleNode(NodeName).InnerText = NewValue
                End If
            End If
        End With

    End Sub

    ' Error handing stuff from here on
    Private Sub HandleThreadException(ByVal Sender As System.Object, ByVal e As System.Threading.ThreadExceptionEventArgs)

        ' Receives exceptions raised on the form's UI thread, such as those from event handlers,
        ' and passes them to the shared logger.
        ErrorHandler(e.Exception)

    End Sub

    Private Sub HandleUnhandledException(ByVal Sender As System.Object, ByVal SuppliedException As System.UnhandledExceptionEventArgs)

        ' ExceptionObject is typed as Object; the cast treats it as an Exception, which
        ' ErrorHandler needs for Message, Source and StackTrace.
        ErrorHandler(CType(SuppliedException.ExceptionObject, System.Exception))

    End Sub

    ''' <summary>
    ''' Appends a report to Error.log in the installer's folder, then tells the user where it is. If
    ''' writing the log throws, a second message shows both the first error and the logging error.
    ''' Either way the Finally block ends the application, so any unexpected exception ends the run.
    ''' </summary>
    Private Sub ErrorHandler(ByVal e As System.Exception)

        ' The message is captured first so the fallback text in the Catch can still show it if
        ' logging fails.
        Dim strErrorText As String = e.Message
        Try
            Dim objLogFile As FileStream
            Dim strLogFileName As String = System.IO.Path.Combine(Application.StartupPath, "Error.log")
            ' FileMode.Append creates the log when it is missing and otherwise adds to the end, so
            ' earlier reports are kept.
            objLogFile = New FileStream(strLogFileName, System.IO.FileMode.Append)
            ' ASCII encoding turns any non-ASCII character in the message or stack trace into '?'.
            Dim ostreamErrorFile As StreamWriter = New StreamWriter(objLogFile, System.Text.Encoding.ASCII)
            ostreamErrorFile.WriteLine("=========================================================================================")
            ostreamErrorFile.WriteLine("Please send this file to errors@vendor.example")
            ostreamErrorFile.WriteLine("Thank you for your assistance and our apology")
            ostreamErrorFile.WriteLine("for the inconvenience.")
            ostreamErrorFile.WriteLine("")
            ' The timestamp uses the Visual Basic Format function with a custom pattern: day, full
            ' month name, four-digit year and 24-hour time.
            ostreamErrorFile.WriteLine("Error encountered at " & Format(Now, "d MMMM yyyy HH:mm"))
            ostreamErrorFile.WriteLine("")
            ostreamErrorFile.WriteLine("Local Information network installer version: " & versionNumber)
            ostreamErrorFile.WriteLine("")
            ostreamErrorFile.WriteLine("Error was:")
            ostreamErrorFile.WriteLine("  " & strErrorText)
            ostreamErrorFile.WriteLine("")
            ostreamErrorFile.WriteLine("Error was in object: " & e.Source)
            ostreamErrorFile.WriteLine("")
            ostreamErrorFile.WriteLine("Stack trace follows:")
            ostreamErrorFile.WriteLine(e.StackTrace)
            ostreamErrorFile.WriteLine("")
            ostreamErrorFile.WriteLine("")
            ' The writer is closed before the message box appears, so the complete report is on
            ' disk while the user reads it.
            ostreamErrorFile.Close()

            MessageBox.Show("We are sorry, but an unexpected problem has occurred in the network installation program." & vbCrLf & vbCrLf & _
             "Details of the problem have been written to file:" & vbCrLf & strLogFileName & "." & vbCrLf & vbCrLf & _
             "It would help us understand and correct the problem if you could send a copy of" & vbCrLf & _
             "this file to us at Email address errors@vendor.example" & vbCrLf & vbCrLf & _
             "The program will close when you click 'OK'.", "Unexpected Problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            MessageBox.Show("We are sorry, but an unexpected problem has occurred in the network installation program." & vbCrLf & vbCrLf & _
                            "Unfortunately we have also been unable to log the error." & vbCrLf & vbCrLf & _
                            "It would help us understand and correct the problem if you could Email us at errors@vendor.example with this detail:" & vbCrLf & vbCrLf & _
            "Original error:" & vbCrLf & strErrorText & vbCrLf & _
            "Logging error:" & vbCrLf & ex.Message & vbCrLf & vbCrLf & _
                            "The database will close when you click 'OK'.", "Unexpected Problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' This runs after either message, so the program exits once an error has been
            ' reported.
            Application.Exit()
        End Try

    End Sub

    ''' <summary>
    ''' Registers the exception handlers first, so anything that fails later, including the rest of
    ''' this handler, is logged. It then shows the installer version and asks whether the user is
    ''' ready; No ends the program before the form is used.
    ''' </summary>
    Private Sub Main_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Intercept any errors and show the user a modified message
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf HandleUnhandledException
        ' ThreadException covers exceptions on the UI thread, and the AppDomain event covers those
        ' that escape elsewhere.
        AddHandler System.Windows.Forms.Application.ThreadException, AddressOf HandleThreadException

        Me.labVersion.Text = versionNumber
        If MessageBox.Show("This installation program is supplied with an" & vbCrLf & _
                                      "Installation Guide that explains how to" & vbCrLf & _
                                      "install and upgrade the local information system." & vbCrLf & vbCrLf & _
                                      "You can get a copy of the Guide from:" & vbCrLf & _
                                      "- The systemDocumentation folder of the" & vbCrLf & _
                                      "   installation CD or zip file" & vbCrLf & _
                                      "- Web address..." & vbCrLf & _
                                      "   www.vendor.example/InstallationGuide.pdf" & vbCrLf & vbCrLf & _
                                      "Are you ready to run the installation program?", "Are you ready to proceed?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
            ' Application.Exit alone would let this Load handler run on; the End statement after
            ' it stops the process at once.
            Application.Exit()
            End
        End If

    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click

        ' Opens the help file from the installer's folder at its table of contents, with this form
        ' as its owner.
        Help.ShowHelp(Me, System.IO.Path.Combine(Application.StartupPath, "LannoNix.chm"), HelpNavigator.TableOfContents)

    End Sub

    ''' <summary>
    ''' Unused disables every input for soft button A. Choosing any other option re-enables the text
    ''' boxes, while the days box follows only the Index option.
    ''' </summary>
    Private Sub rbSoftAUnused_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSoftAUnused.CheckedChanged

        If Me.rbSoftAUnused.Checked Then
            Me.txtSoftACaption.Enabled = False
            Me.txtSoftAParameter.Enabled = False
            Me.txtSoftATooltip.Enabled = False
            Me.nupdSoftA.Enabled = False
        Else
            Me.txtSoftACaption.Enabled = True
            Me.txtSoftAParameter.Enabled = True
            Me.txtSoftATooltip.Enabled = True
            ' The days box applies only to Index lookup, so it stays off for the Web and Document
            ' options.
            Me.nupdSoftA.Enabled = Me.rbSoftAIndex.Checked
        End If

    End Sub

    ''' <summary>
    ''' Mirrors the soft button A handler, for button B.
    ''' </summary>
    Private Sub rbSoftBUnused_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSoftBUnused.CheckedChanged

        If Me.rbSoftBUnused.Checked Then
            Me.txtSoftBCaption.Enabled = False
            Me.txtSoftBParameter.Enabled = False
            Me.txtSoftBTooltip.Enabled = False
            Me.nupdSoftB.Enabled = False
        Else
            Me.txtSoftBCaption.Enabled = True
            Me.txtSoftBParameter.Enabled = True
            Me.txtSoftBTooltip.Enabled = True
            Me.nupdSoftB.Enabled = Me.rbSoftBIndex.Checked
        End If

    End Sub

    ''' <summary>
    ''' Switching between the active options changes only the days box; the text boxes are handled
    ''' by the Unused handler.
    ''' </summary>
    Private Sub rbSoftAIndex_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSoftAIndex.CheckedChanged

        Me.nupdSoftA.Enabled = Me.rbSoftAIndex.Checked

    End Sub

    ''' <summary>
    ''' Mirrors the handler above, for soft button B.
    ''' </summary>
    Private Sub rbSoftBIndex_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSoftBIndex.CheckedChanged

        Me.nupdSoftB.Enabled = Me.rbSoftBIndex.Checked

    End Sub

End Class
