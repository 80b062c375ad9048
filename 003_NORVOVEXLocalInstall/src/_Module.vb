Imports System.Xml
Imports System.IO
Imports ICSharpCode.SharpZipLib.Zip                  'The .DLL file
''' <summary>
''' Holds the installer's shared state in module-level fields. LoadControlFile and TestDirectory
''' fill them, and UpdateNeeded and UpdateLocalCopy read them, so they must be filled before
''' UpdateLocalCopy runs.
''' </summary>
Module _Module
    ''' <summary>
    ''' LoadControlFile fills this by joining databaseDirectory and databaseName as plain text. If
    ''' it is still empty after the GetDataDirectory dialog, main quits without installing.
    ''' </summary>
    Public dbFullPath As String = ""                       'Local database full path
    Public databaseName As String = ""                     'The database name
    ''' <summary>
    ''' Root of the shared data location. UpdateLocalCopy copies from its systemObjects subfolder,
    ''' and TestDirectory requires both that subfolder and a VERSION file in this directory.
    ''' </summary>
    Public databaseDirectory As String = ""                'Directory to get from the control file
    Public versionNumber As String = "2.5"                 'The release number of this program.  Will be written to error logs. etc.
    ''' <summary>
    ''' Acts as the update marker. TestDirectory sets it to the name of the shared VERSION file,
    ''' UpdateNeeded looks for a local file with the same name, and UpdateLocalCopy writes an empty
    ''' local file of that name once copying ends. For example, shared Version.7 against local
    ''' Version.6 gives no match, so an update runs.
    ''' </summary>
    Public databaseDirectoryVersion As String = ""         'The filename of the version file in the shared directory

    ''' <summary>
    ''' Windows Forms dialogs and the Windows Script Host COM object used for shortcuts need a
    ''' single-threaded apartment on this main thread.
    ''' </summary>
    <STAThread()> _
    Public Sub main()
        ' These handlers are registered before anything else, so a failure anywhere below is
        ' logged and ends the program through ErrorHandler.
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf HandleUnhandledException
        AddHandler Application.ThreadException, AddressOf HandleThreadException
        ' Command() is the raw argument text, trimmed and upper-cased here, so "l" and " L " both
        ' match. The shortcuts written by UpdateLocalCopy pass L or M. Any other argument,
        ' including none, falls to the install-only branch.
        If Command().Trim().ToUpper = "L" Then
            ' OrElse stops at the first failing test. So LoadControlFile, which sets the shared
            ' fields and shows its own error boxes, runs only when the program executable and the
            ' control file are both present. Any failure offers a reinstall.
            If File.Exists(Path.Combine(Application.StartupPath, "LordeNor.exe")) = False OrElse _
                     File.Exists(Path.Combine(Application.StartupPath, "LocalInformation.xml")) = False OrElse _
                          LoadControlFile(Path.Combine(Application.StartupPath, "LocalInformation.xml")) = False Then

                ' Answering No skips the launch, and main falls through to Application.Exit.
                If MessageBox.Show("It appears that either you have not yet installed the Local Information system on this PC" & Chr(13) & Chr(10) & _
                                   "or the installation is corrupt." & Chr(13) & Chr(10) & _
                                   Chr(13) & Chr(10) & "Do you want to install/reinstall now?", _
                                   "Needs update", _
                                   MessageBoxButtons.YesNo, _
                                   MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    ' ShowDialog blocks until the dialog closes. Only dbFullPath is checked
                    ' afterwards, but UpdateLocalCopy also needs databaseDirectory and
                    ' databaseDirectoryVersion to be set by then.
                    Dim directoryForm As New GetDataDirectory
                    directoryForm.ShowDialog()
                    If dbFullPath = "" Then
                        Application.Exit()
                        Exit Sub
                    End If
                    ' This call is forced, so files are copied without consulting UpdateNeeded and
                    ' the user is then offered new shortcuts.
                    UpdateLocalCopy(True)
                    MessageBox.Show("Local installation is complete.  Click OK to run the program.", "Success!", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Shell starts the program and returns without waiting, so this installer
                    ' exits while the launched program keeps running.
                    Shell(Path.Combine(Application.StartupPath, "LordeNor.exe"), AppWinStyle.NormalFocus)
                End If
            Else
                ' LoadControlFile succeeded, so TestDirectory has just set
                ' databaseDirectoryVersion. Only a marker mismatch triggers a copy, and this
                ' non-forced call skips the shortcut prompt.
                If UpdateNeeded() Then UpdateLocalCopy(False)
                Shell(Path.Combine(Application.StartupPath, "LordeNor.exe"), AppWinStyle.NormalFocus)
            End If
        ElseIf Command().Trim().ToUpper = "M" Then
            ' Mirrors the L branch with the maintenance executable and its own control file; both
            ' control files are read with the same node names.
            If File.Exists(Path.Combine(Application.StartupPath, "ValvaRio.exe")) = False OrElse _
                     File.Exists(Path.Combine(Application.StartupPath, "LIMaintenance.xml")) = False OrElse _
                          LoadControlFile(Path.Combine(Application.StartupPath, "LIMaintenance.xml")) = False Then
                If MessageBox.Show("It appears that either you have not yet installed the Local Information Maintenence system on this PC" & Chr(13) & Chr(10) & _
                                   "or the installation is corrupt." & Chr(13) & Chr(10) & _
                                   Chr(13) & Chr(10) & "Do you want to install/reinstall now?", _
                                   "Needs update", _
                                   MessageBoxButtons.YesNo, _
                                   MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

                    Dim directoryForm As New GetDataDirectory
                    directoryForm.ShowDialog()
                    If dbFullPath = "" Then
                        Application.Exit()
                        Exit Sub
                    End If
                    UpdateLocalCopy(True)
                    MessageBox.Show("Local installation is complete.  Click OK to run the program.", "Success!", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Shell(Path.Combine(Application.StartupPath, "ValvaRio.exe"), AppWinStyle.NormalFocus)
                End If
            Else
                If UpdateNeeded() Then UpdateLocalCopy(False)
                Shell(Path.Combine(Application.StartupPath, "ValvaRio.exe"), AppWinStyle.NormalFocus)
            End If
        Else
            ' With no recognised argument the installer only installs: it asks for the directory,
            ' forces a full copy and launches nothing.
            Dim directoryForm As New GetDataDirectory
            directoryForm.ShowDialog()
            If dbFullPath = "" Then
                Application.Exit()
                Exit Sub
            End If
            UpdateLocalCopy(True)
            MessageBox.Show("Local installation is complete.", "Success!", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        ' Every branch that did not already exit ends here; programs started by Shell are
        ' unaffected.
        Application.Exit()
    End Sub

    ''' <summary>
    ''' Returns False after showing its own message box, so callers only decide whether to offer a
    ''' reinstall. The three path fields are assigned before the directory test, so they stay set
    ''' even when that test fails.
    ''' </summary>
    Private Function LoadControlFile(ByVal FileName As String) As Boolean
        'Open and read control file
        Dim xmlDoc As XmlDocument = New XmlDocument
        ' A missing file, an unreadable file and malformed XML are all caught here.
        ' XmlDocument.Load only succeeds when there is a root element, so DocumentElement below is
        ' not Nothing.
        Try
            xmlDoc.Load(FileName)
        Catch ex As Exception
            MessageBox.Show("Unable to find control file: '" & FileName & "'." & Chr(13) & Chr(10) & _
                            "or file is invalid." & Chr(13) & Chr(10) & _
                            "Problem is: " & ex.Message & _
                             Chr(13) & Chr(10) & Chr(13) & Chr(10) & "Program cannot continue.", _
                            "Missing control file", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Error)
            Return False
        End Try
        ' SelectSingleNode with a bare name matches only direct child elements of the root. A node
        ' holding just whitespace is rejected as missing.
        Dim controlElement As XmlElement = xmlDoc.DocumentElement

        'Both the database name and the database directory are required.
        If controlElement.SelectSingleNode("databaseName") Is Nothing OrElse controlElement.SelectSingleNode("databaseName").InnerText.Trim = "" Then
            MessageBox.Show("Control file '" & FileName & _
                            "' is missing node 'databaseName'." & Chr(13) & Chr(10) & _
                            "Program cannot continue.", _
                            "Missing node", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Error)
            Return False
        End If
        If controlElement.SelectSingleNode("databaseDirectory") Is Nothing OrElse controlElement.SelectSingleNode("databaseDirectory").InnerText.Trim = "" Then
            MessageBox.Show("Control file '" & FileName & _
                            "' is missing node 'databaseDirectory'." & Chr(13) & Chr(10) & _
                            "Program cannot continue.", _
                            "Missing node", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Error)
            Return False
        End If
        databaseDirectory = controlElement.SelectSingleNode("databaseDirectory").InnerText
        databaseName = controlElement.SelectSingleNode("databaseName").InnerText
        ' Plain concatenation with no separator added, so the directory text must end with one.
        ' "D:\Data\" and "Info.mdb" give "D:\Data\Info.mdb", while "D:\Data" would give
        ' "D:\DataInfo.mdb".
        dbFullPath = databaseDirectory & databaseName
        controlElement = Nothing

        ' Besides validating the directory, TestDirectory sets databaseDirectoryVersion, which
        ' UpdateNeeded relies on afterwards.
        Dim ErrorMessage As String = TestDirectory(databaseDirectory)
        If ErrorMessage <> "" Then
            MessageBox.Show("The database does not seem to be set up correctly.  You might need to install/reinstall the system." & Chr(13) & Chr(10) & _
                            "See the installation Guide at www.installguide.example/NORVOVEX for more information." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & _
                            "Problem is:" & Chr(13) & Chr(10) & ErrorMessage, _
                            "Problem with the selected directory", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Error)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns an empty string when the directory passes and a user-facing message otherwise. As a
    ''' side effect it clears databaseDirectoryVersion and, on success, sets it to the name of the
    ''' file it found.
    ''' </summary>
    Public Function TestDirectory(ByVal DirectoryName As String) As String
        Dim thisDirectory As DirectoryInfo
        Try
            ' The DirectoryInfo constructor rejects malformed paths but not missing ones; a
            ' missing directory fails the systemObjects check below instead.
            thisDirectory = New DirectoryInfo(DirectoryName)
        Catch ex As Exception
            Return "Problem opening directory '" & DirectoryName & "'." & Chr(13) & Chr(10) & _
                   "Problem is: " & ex.Message
        End Try

        'A database directory must contain :
        '       systemObjects folder
        '       Version.Nnn file
        If Directory.Exists(Path.Combine(DirectoryName, "systemObjects")) = False Then
            Return "Cannot find systemObjects subdirectory to directory '" & DirectoryName & "'."
        End If

        ' Cleared first so that any failure below leaves no stale marker from an earlier call.
        databaseDirectoryVersion = ""
        Dim thisFile As FileInfo
        ' Matching is a case-insensitive prefix test, and the first hit wins. GetFiles gives no
        ' guaranteed order, so with several VERSION files the choice is not fixed. GetFiles cannot
        ' fail on a missing directory here, because its systemObjects subfolder was just found.
        For Each thisFile In thisDirectory.GetFiles()
            If thisFile.Name.ToUpper.StartsWith("VERSION") Then
                databaseDirectoryVersion = thisFile.Name
                Exit For
            End If
        Next
        If databaseDirectoryVersion = "" Then
            Return "Cannot find the Version.xxx file in directory '" & DirectoryName & "'."
        End If
        Return ""
    End Function

    ''' <summary>
    ''' This is an equality test only, not a newer-or-older comparison. Any local file whose name
    ''' matches databaseDirectoryVersion, ignoring case, means the copy is up to date; otherwise it
    ''' returns True. Local Version.6 against shared Version.7 returns True, and so would local
    ''' Version.8.
    ''' </summary>
    Private Function UpdateNeeded() As Boolean
        Dim startupDirectory As DirectoryInfo = New DirectoryInfo(Application.StartupPath)
        Dim thisFile As FileInfo
        For Each thisFile In startupDirectory.GetFiles()
            If thisFile.Name.ToUpper = databaseDirectoryVersion.ToUpper Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Runs its steps in a fixed order: write test, copy from systemObjects, unzip, replace the
    ''' version marker, close the progress form, then the shortcut prompt, which appears only when
    ''' ForcedUpdate is True. The marker is written last, so an interrupted run leaves a mismatch
    ''' and the next UpdateNeeded call retries.
    ''' </summary>
    Private Sub UpdateLocalCopy(ByVal ForcedUpdate As Boolean)
        'The databseDirectory is correct and the systemObjects sub-folder exists.
        'If the Local directory version matches the master then no updates are done

        'Is not much goes happening, so show an information dialog
        Dim f As New ShowUpdateProgress
        ' Show is modeless and no message loop runs on this thread, so each Application.DoEvents
        ' call below is what lets the label repaint.
        f.Show()

        Dim masterDirectory As DirectoryInfo
        Dim thisFile As FileInfo
        With f
            'Test our authority
            .labProgress.Text = "Testing authority to write files"
            Application.DoEvents()
            Try
                ' Clears any leftover test file. Kill throws when the file is absent, and that
                ' error is ignored.
                Kill(Path.Combine(Application.StartupPath, "TestWrite.txt"))
            Catch ex As Exception

            End Try

            Try
                ' Creating, writing and deleting a file in the startup directory proves write
                ' access before any real file is touched; any failure lands in the Catch.
                Dim sw As StreamWriter = File.CreateText(Path.Combine(Application.StartupPath, "TestWrite.txt"))
                sw.WriteLine("Test text")
                sw.Close()
                Kill(Path.Combine(Application.StartupPath, "TestWrite.txt"))
            Catch ex As Exception
                MessageBox.Show("There is a new version of the local information system." & Chr(13) & Chr(10) & _
                                "Unfortunately, you do not have the authority needed to install it." & Chr(13) & Chr(10) & _
                                "You need to either:" & Chr(13) & Chr(10) & _
                                "  1. Switch to a Windows id that has administrator access and re-run the" & Chr(13) & Chr(10) & _
                                "        local information system; or" & Chr(13) & Chr(10) & _
                                "  2. Ask someone with administrator access to do that for you." & Chr(13) & Chr(10) & _
                                "  Note that if you are using Vista, you need to right click" & Chr(13) & Chr(10) & _
                                "  the program icon and run this program as administrator." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & _
                                "In the mean time, access to the local information system is disabled.", _
                                "Access control problem", _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Warning)
                ' End stops the process at once, so neither the rest of the caller nor any program
                ' launch after this call runs.
                Application.Exit()
                End
            End Try

            'Find out what files are in the shared systemObjects directory.
            .labProgress.Text = "Loading directory information"
            Application.DoEvents()
            ' Points at the shared systemObjects folder here; the same variable is reused later
            ' for the local directory.
            masterDirectory = New DirectoryInfo(Path.Combine(databaseDirectory, "systemObjects"))
            Dim zipFiles() As String
            Dim zipCount As Integer = 0
            For Each thisFile In masterDirectory.GetFiles
                ' These two names, compared upper-cased, are never copied, so their local copies
                ' are left as they are. All other files are copied flat, because GetFiles returns
                ' no subfolders.
                If thisFile.Name.ToUpper <> "CABLOCALINSTALL.EXE" AndAlso thisFile.Name.ToUpper <> "INTEROP.IWSHRUNTIMELIBRARY.DLL" Then
                    .labProgress.Text = "Copying file " & thisFile.Name & " from " & masterDirectory.FullName & " to " & Application.StartupPath & "."
                    Application.DoEvents()
                    ' Overwrite is True, so existing local files with the same name are replaced.
                    File.Copy(thisFile.FullName, Path.Combine(Application.StartupPath, thisFile.Name), True)
                    If thisFile.Extension.ToLower = ".zip" Then
                        zipCount += 1
                        ' ReDim sets the upper bound to zipCount, one slot more than needed. The
                        ' first zip gives bounds 0 to 1 with its name at 0, and the second gives
                        ' bounds 0 to 2 with its name at 1. Only indices 0 to zipCount - 1 are
                        ' read below.
                        ReDim Preserve zipFiles(zipCount)
                        zipFiles(zipCount - 1) = thisFile.Name
                    End If
                End If
            Next

            'Now unzip any zip-files in our local directory
            If zipCount > 0 Then
                ' Archives are unpacked from their local copies into the startup directory, only
                ' after every plain file has been copied.
                Dim ZipClass As New FastZip
                Dim I As Integer
                For I = 0 To zipCount - 1
                    .labProgress.Text = "Unzipping file " & zipFiles(I) & " to " & Application.StartupPath & "."
                    Application.DoEvents()
                    ZipClass.ExtractZip(Path.Combine(Application.StartupPath, zipFiles(I)), _
                                         Application.StartupPath, _
                                         "")
                Next
            End If

            'Lastly, update the local version file
            .labProgress.Text = "Updating local Version.xxx file."
            Application.DoEvents()
            ' Every local file whose name starts with VERSION, ignoring case, is deleted so that
            ' only the new marker remains.
            masterDirectory = New DirectoryInfo(Application.StartupPath)
            For Each thisFile In masterDirectory.GetFiles
                If thisFile.Name.ToUpper.StartsWith("VERSION") Then
                    File.Delete(thisFile.FullName)
                End If
            Next
            ' File.Create returns an open FileStream. Closing it at once leaves an empty marker
            ' file that is not held open.
            File.Create(Path.Combine(Application.StartupPath, databaseDirectoryVersion)).Close()
            ' The progress form is closed and disposed before the shortcut prompt appears.
            .Close()
            .Dispose()
        End With

        ' Only calls with ForcedUpdate True, which are the three install paths in main, offer to
        ' rebuild shortcuts.
        If ForcedUpdate Then
            If MessageBox.Show("The program can try to reset your program icons so they point to the" & Chr(13) & Chr(10) & _
                               "new versions of the programs.  This might not work because of" & Chr(13) & Chr(10) & _
                               "Windows security issues.  Unfortunately there's no way for the" & Chr(13) & Chr(10) & _
                               "program to tell whether this has worked, or not.  If it doesn't work," & Chr(13) & Chr(10) & _
                               "you will have to create the icons manually (see Installation Guide" & Chr(13) & Chr(10) & _
                               "at www.installguide.example/NORVOVEX for more information)." & Chr(13) & Chr(10) & _
                               Chr(13) & Chr(10) & "Do you want to try to reset your icons?", _
                               "Do you want to reset your icons?", _
                               MessageBoxButtons.YesNo, _
                               MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

                ' Shortcuts are built with the Windows Script Host COM shell through the
                ' IWshRuntimeLibrary interop types.
                Dim wsh As IWshRuntimeLibrary.WshShell = New IWshRuntimeLibrary.WshShellClass()
                ' These SpecialFolders names select the all-users and current-user desktop and
                ' Start menu folders.
                Dim allUsersDesktop As String = CStr(wsh.SpecialFolders.Item("AllUsersDesktop"))
                Dim desktop As String = CStr(wsh.SpecialFolders.Item("Desktop"))
                Dim allUsersProgramsDirectory As String = Path.Combine(CStr(wsh.SpecialFolders.Item("AllUsersStartMenu")), "Programs")
                Dim programsDirectory As String = Path.Combine(CStr(wsh.SpecialFolders.Item("StartMenu")), "Programs")

                'First the desktop shortcut
                If File.Exists(Path.Combine(allUsersDesktop, "Local Information Database.lnk")) Then File.Delete(Path.Combine(allUsersDesktop, "Local Information Database.lnk"))
                ' The old shortcut is removed from both the all-users and the current-user
                ' desktop, then recreated only for all users, so no duplicate remains.
                If File.Exists(Path.Combine(desktop, "Local Information Database.lnk")) Then File.Delete(Path.Combine(desktop, "Local Information Database.lnk"))

                ' CreateShortcut returns a generic object, hence the DirectCast, and the .lnk file
                ' is written only on Save. The target is this installer with argument L, so each
                ' launch from the shortcut passes through main's update check before the program
                ' starts.
                Dim desktopShortCut As IWshRuntimeLibrary.IWshShortcut = DirectCast(wsh.CreateShortcut(Path.Combine(allUsersDesktop, "Local Information Database.lnk")), IWshRuntimeLibrary.IWshShortcut)
                With desktopShortCut
                    .Description = "Helps you search our local information database for information that might be useful to clients"
                    .IconLocation = Application.ExecutablePath
                    .TargetPath = Application.ExecutablePath
                    .Arguments = "L"
                    .WorkingDirectory = Application.StartupPath
                    .Save()
                End With

                'Next the start menu shortcuts.  Say they're already there
                If File.Exists(Path.Combine(allUsersProgramsDirectory, "Local Information Database.lnk")) Then File.Delete(Path.Combine(allUsersProgramsDirectory, "Local Information Database.lnk"))
                If File.Exists(Path.Combine(programsDirectory, "Local Information Database.lnk")) Then File.Delete(Path.Combine(programsDirectory, "Local Information Database.lnk"))

                ' Same pattern for the Start menu Programs folder, again created only under all
                ' users.
                Dim startMenuLI As IWshRuntimeLibrary.IWshShortcut = DirectCast(wsh.CreateShortcut(Path.Combine(allUsersProgramsDirectory, "Local Information Database.lnk")), IWshRuntimeLibrary.IWshShortcut)
                With startMenuLI
                    .Description = "Helps you search our local information database for information that might be useful to clients"
                    .IconLocation = Application.ExecutablePath
                    .TargetPath = Application.ExecutablePath
                    .Arguments = "L"
                    .WorkingDirectory = Application.StartupPath
                    .Save()
                End With

                'Next the start menu shortcuts.  Say they're already there
                If File.Exists(Path.Combine(allUsersProgramsDirectory, "Local Information Maintenance.lnk")) Then File.Delete(Path.Combine(allUsersProgramsDirectory, "Local Information Maintenance.lnk"))
                If File.Exists(Path.Combine(programsDirectory, "Local Information Maintenance.lnk")) Then File.Delete(Path.Combine(programsDirectory, "Local Information Maintenance.lnk"))

                ' The maintenance shortcut passes M and is placed only in the Start menu, with no
                ' desktop copy.
                Dim startMenuMaint As IWshRuntimeLibrary.IWshShortcut = DirectCast(wsh.CreateShortcut(Path.Combine(allUsersProgramsDirectory, "Local Information Maintenance.lnk")), IWshRuntimeLibrary.IWshShortcut)
                With startMenuMaint
                    .Description = "Helps authorised people update and manage our local information database"
                    .IconLocation = Application.ExecutablePath
                    .TargetPath = Application.ExecutablePath
                    .Arguments = "M"
                    .WorkingDirectory = Application.StartupPath
                    .Save()
                End With

            End If
        End If
    End Sub

    ''' <summary>
    ''' Receives exceptions raised on the Windows Forms UI thread and hands them to the shared
    ''' ErrorHandler.
    ''' </summary>
    Private Sub HandleThreadException(ByVal Sender As Object, ByVal e As System.Threading.ThreadExceptionEventArgs)
        ' All thread exceptions will show up 
        ' here.
        ErrorHandler(e.Exception)
    End Sub

    ''' <summary>
    ''' Receives exceptions that no other handler caught. ExceptionObject is typed as Object, so it
    ''' is cast before logging.
    ''' </summary>
    Private Sub HandleUnhandledException(ByVal Sender As Object, ByVal SuppliedException As UnhandledExceptionEventArgs)
        ' All unhandled exceptions will show 
        ' up here.
        ErrorHandler(CType(SuppliedException.ExceptionObject, Exception))
    End Sub

    ''' <summary>
    ''' Appends a report to a log in the user's Documents folder, then tells the user where to find
    ''' it. The message is captured before the Try so the fallback box can still show it, and the
    ''' Finally exits whether or not logging worked.
    ''' </summary>
    Private Sub ErrorHandler(ByVal e As Exception)
        Dim ErrorMessage As String = e.Message
        Try
            Dim errorFN As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "SOLNETIXError.log")
            ' FileMode.Append creates the log if it is missing and otherwise adds to its end, so
            ' reports pile up, each opened by a line of equals signs. ASCII encoding turns any
            ' non-ASCII character into a question mark.
            Dim fs As FileStream = New FileStream(errorFN, FileMode.Append)
            Dim log As StreamWriter = New StreamWriter(fs, System.Text.Encoding.ASCII)

            log.WriteLine("=========================================================================================")
            log.WriteLine("Please send this file to errors@installer.example")
            log.WriteLine("Thank you for your assistance and our apology")
            log.WriteLine("for the inconvenience.")
            log.WriteLine("")
            ' The time is written as day, full month name, four-digit year, and 24-hour hours and
            ' minutes.
            log.WriteLine("Error encountered at " & _
                          Format(Now(), "d MMMM yyyy HH:mm"))
            log.WriteLine("")
            log.WriteLine("Local Information local installer version: " & versionNumber)
            log.WriteLine("")
            log.WriteLine("Error was:")
            log.WriteLine("  " & ErrorMessage)
            log.WriteLine("")
            log.WriteLine("Error was in object: " & e.Source)
            log.WriteLine("")
            log.WriteLine("Stack trace follows:")
            log.WriteLine(e.StackTrace)
            log.WriteLine("")
            log.WriteLine("")
            'End our log file
            log.Close()
            MessageBox.Show("We are sorry, but an unexpected problem has occurred in the local installation program." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & _
                            "Details of the problem have been written to file:" & Chr(13) & Chr(10) & errorFN & "." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & _
                            "It would help us understand and correct the problem if you could send a copy of" & Chr(13) & Chr(10) & _
                            "this file to us at Email address errors@installer.example" & Chr(13) & Chr(10) & Chr(13) & Chr(10) & _
                            "The program will close when you click 'OK'.", _
                            "Unexpected Problem", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Error)
        Catch ex As Exception
            ' Reached when the log cannot be opened or written; the box shows both the original
            ' error and the logging error instead.
            MessageBox.Show("We are sorry, but an unexpected problem has occurred in the local installation program." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & _
                            "Unfortunately we have also been unable to log the error." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & _
                            "It would help us understand and correct the problem if you could Email us at errors@installer.example with this detail:" & _
                            Chr(13) & Chr(10) & Chr(13) & Chr(10) & "Original error:" & Chr(13) & Chr(10) & ErrorMessage & _
                            Chr(13) & Chr(10) & "Logging error:" & Chr(13) & Chr(10) & ex.Message & _
                            Chr(13) & Chr(10) & Chr(13) & Chr(10) & "The database will close when you click 'OK'.", _
                            "Unexpected Problem", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Error)
        Finally
            ' Runs after either message box, so every exception that reaches ErrorHandler ends the
            ' program.
            Application.Exit()
        End Try
    End Sub
End Module
