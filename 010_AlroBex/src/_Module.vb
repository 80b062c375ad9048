Option Strict On
Imports System.IO
Imports System.Text
Imports System.Threading
Imports System.Windows.Forms
Imports System.Xml

Module _Module
    ''' <summary>
    ''' Filled only when the startup user is not found in LIUser, from the settings file, for the
    ''' User dialog to read.
    ''' </summary>
    Public xmlControlData As XmlDocument
    Public database As liDB
    ''' <summary>
    ''' Holds the Windows user name as returned, not upper-cased. It is set here only when that name
    ''' is found in LIUser.
    ''' </summary>
    Public currentUser As String
    Public versionNumber As String = "v5.0"
    Public currentScaleFactor As Double = 1.0

    <STAThread()> _
    Public Sub Main()

        ' This sets up the event code for unexpected errors.
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf HandleUnhandledException
        AddHandler Application.ThreadException, AddressOf HandleThreadException

        ' show initial data box
        Dim dataLocation As New DatabaseLocation()
        ' Any result other than Abort goes straight on to query database, so that dialog must
        ' leave it ready to use.
        If dataLocation.ShowDialog = DialogResult.Abort Then Exit Sub

        ' check database has an LIUser table in it
        Try
            ' The name is upper-cased to match the ids saved by the grid, and each single quote is
            ' doubled to stay inside the SQL literal, so a user o'neil is looked up as 'O''NEIL'.
            database.ExecuteToResults("Select Password From LIUser Where [UserId] = '" & System.Environment.UserName.ToUpper.Replace("'", "''") & "'")
        Catch ex As Exception
            MessageBox.Show("Problem checking current user id.  Program cannot continue." & ControlChars.CrLf & "Problem is: " & ex.Message, "Database problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

        ' The result set is closed on both branches before any other query runs on database.
        If database.HasRows Then
            currentUser = System.Environment.UserName
            database.CloseResults()
        Else
            database.CloseResults()
            ' If user not in data, ask for password to over-ride. The User dialog takes its window
            ' settings from the settings file that DatabaseLocation reads; missing ones stay blank.
            xmlControlData = New XmlDocument
            ' With no resolver, Load does not fetch external resources, such as a DTD, that the
            ' settings file refers to.
            xmlControlData.XmlResolver = Nothing
            Try
                ' The file beside the executable takes priority over the fixed install path. A
                ' missing or unreadable file at either place falls back to an empty
                ' LocalInformation root.
                If File.Exists(Application.StartupPath & "\LocalInformation.xml") Then
                    xmlControlData.Load(Application.StartupPath & "\LocalInformation.xml")
                Else
                    xmlControlData.Load("C:\Program Files\WELTENOR\LordeNor\LocalInformation.xml")
                End If
            Catch ex As Exception
                xmlControlData.LoadXml("<LocalInformation />")
            End Try
            For Each setting As String In New String() {"formWidth", "formTop", "formLeft"}
                ' Adds each missing element as an empty child of the root, so the User dialog
                ' finds a node for each of these three names.
                If xmlControlData.DocumentElement.SelectSingleNode(setting) Is Nothing Then xmlControlData.DocumentElement.AppendChild(xmlControlData.CreateElement(setting))
            Next
            Dim selectUser As New User()
            ' Abort ends the program before the type selection is shown. Any other result carries
            ' on as if the user had been found.
            If selectUser.ShowDialog = DialogResult.Abort Then Exit Sub
        End If

        ' show form
        Dim selectTypeForm As New SelectType
        ' Each pass builds a fresh Main form. Yes selects maintainers, any other result except
        ' Cancel selects web users, and Cancel leaves the loop.
        While selectTypeForm.ShowDialog <> DialogResult.Cancel

            ' edit tables
            Dim form1 As New Main
            Dim proceed As Boolean = True

            form1.maintenanceUser = (selectTypeForm.DialogResult = DialogResult.Yes)

            ' Only the web-user path checks for groups. If the LIGroup query throws, the error is
            ' ignored and proceed stays True.
            If Not form1.maintenanceUser Then

                Try
                    database.ExecuteToResults("Select GroupId From LIGroup")
                    If database.HasRows Then
                        proceed = False
                        proceed = (MsgBox("You are working with a database that contains at least one user group" & System.Environment.NewLine _
                                      & "This utility does not work with user groups, instead they are normally" & System.Environment.NewLine _
                                      & "maintained in the intranet version because groups are ignored by the desktop version." & System.Environment.NewLine _
                                      & "You should proceed only if you have good reason to update web users locally." & System.Environment.NewLine _
                                      & "Do you want to go ahead?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Are you sure?") = MsgBoxResult.Yes)
                    End If
                Catch ex As Exception

                End Try

                ' Runs whether or not the query succeeded, so no result set is left open while the
                ' form loads its own data.
                database.CloseResults()

            End If

            If proceed Then
                form1.ShowDialog()
            End If
            ' The form is disposed on each pass, including when the user declined to proceed and
            ' it was never shown.
            form1.Dispose()

        End While

        ' Application.Exit closes any open forms, and End then stops the process at once.
        Application.Exit()
        End

    End Sub

    ''' <summary>
    ''' Catches exceptions that escape Windows Forms event handlers on the UI thread and sends them
    ''' to the same logging as other unhandled errors.
    ''' </summary>
    Private Sub HandleThreadException(ByVal Sender As Object, ByVal e As System.Threading.ThreadExceptionEventArgs)
        'an error would have been logged in Windows error log but an unexpected error (bug)
        'otherwise vanishes silently. We want to try to avoid that
        ErrorHandler(e.Exception)
    End Sub

    ''' <summary>
    ''' Covers exceptions on any thread. ExceptionObject is cast to Exception before logging.
    ''' </summary>
    Private Sub HandleUnhandledException(ByVal Sender As Object, ByVal SuppliedException As UnhandledExceptionEventArgs)
        'an error would have been logged in Windows error log but an unexpected error (bug)
        'otherwise vanishes silently. We want to try to avoid that
        ErrorHandler(CType(SuppliedException.ExceptionObject, Exception))
    End Sub

    ''' <summary>
    ''' Appends a report in ASCII to Error.log beside the executable and tells the user where it is.
    ''' If writing fails, a second message carries both errors instead. In either case the
    ''' application exits.
    ''' </summary>
    Private Sub ErrorHandler(ByVal e As Exception)

        ' Captured before the Try so the fallback message can still show the first error if
        ' logging fails.
        Dim MessageText As String = e.Message
        Try

            Dim ErrorFileName As String = Application.StartupPath & "\Error.log"
            Dim ErrorFile As New IO.FileStream(ErrorFileName, IO.FileMode.Append)
            Dim sw As New IO.StreamWriter(ErrorFile, System.Text.Encoding.ASCII)
            sw.WriteLine("=========================================================================================")
            sw.WriteLine("Please send this file to helpdesk@vendor.example")
            sw.WriteLine("Thank you for your assistance and our apology")
            sw.WriteLine("for the inconvenience.")
            sw.WriteLine("")
            sw.WriteLine("Error encountered at " & Format(Now, "d MMMM yyyy HH:mm"))
            sw.WriteLine("")
            sw.WriteLine("Local Information Access maintenance version: " & versionNumber)
            sw.WriteLine("")
            sw.WriteLine("Error was:")
            sw.WriteLine("  " & MessageText)
            sw.WriteLine("")
            sw.WriteLine("Error was in object: " & e.Source)
            sw.WriteLine("")
            sw.WriteLine("Stack trace follows:")
            sw.WriteLine(e.StackTrace)
            sw.WriteLine("")
            sw.WriteLine("")
            'Close the StreamWriter object.
            sw.Close()

            MessageBox.Show("We are sorry, but an unexpected problem has occurred in the access maintenance program." & ControlChars.CrLf & ControlChars.CrLf & "Details of the problem have been written to file:" & ControlChars.CrLf & ErrorFileName & "." & ControlChars.CrLf & ControlChars.CrLf & "It would help us understand and correct the problem if you could send a copy of" & ControlChars.CrLf & "this file to us at Email address helpdesk@vendor.example" & ControlChars.CrLf & ControlChars.CrLf & "The program will close when you click 'OK'.", "Unexpected Problem", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Catch error2 As Exception
            MessageBox.Show("We are sorry, but an unexpected problem has occurred in the access maintenance program." & ControlChars.CrLf & ControlChars.CrLf & "Unfortunately we have also been unable to log the error." & ControlChars.CrLf & ControlChars.CrLf & "It would help us understand and correct the problem if you could Email us at helpdesk@vendor.example with this detail:" & ControlChars.CrLf & ControlChars.CrLf & "Original error:" & ControlChars.CrLf & MessageText & ControlChars.CrLf & "Logging error:" & ControlChars.CrLf & error2.Message & ControlChars.CrLf & ControlChars.CrLf & "The database will close when you click 'OK'.", "Unexpected Problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs after either message box, so the program exits whether or not the log was
            ' written.
            Application.Exit()
        End Try

    End Sub

End Module
