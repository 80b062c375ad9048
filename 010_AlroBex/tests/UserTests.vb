Imports System.IO
Imports System.Xml
Imports AlroBex
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class UserTests

    ''' <summary>A working copy of the blank database holding one maintenance user, opened as the program opens it.</summary>
    Friend Shared Function OpenCopy() As String
        ' A GUID in the name keeps every copy separate. The source is the blank database in the
        ' test output folder.
        Dim file As String = Path.Combine(Path.GetTempPath(), "alrobex" & Guid.NewGuid().ToString("N") & ".mdb")
        IO.File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LocalInformation.mdb"), file)
        ' Opens the copy through the DatabaseLocation form as a user would. ValidateChildren runs
        ' the validators that clicking does not trigger, and an OK result confirms the database
        ' opened.
        Dim location As New DatabaseLocation
        location.Show()
        Dialogs.Find(Of TextBox)(location, "txtDatabaseLocation").Text = file
        location.ValidateChildren()
        Dialogs.Find(Of Button)(location, "btnOK").PerformClick()
        Assert.Equal(DialogResult.OK, location.DialogResult)
        ' Inserts the ADMIN/secret row that MainTests' expected strings ("ADMIN=secret",
        ' "ADMIN=changed") count on.
        _Module.database.ExecuteDirect("INSERT INTO LIUser (UserId, Password) VALUES ('ADMIN', 'secret')")
        Return file
    End Function

    ''' <summary>
    ''' Joins the first two columns of each row as "id=password", separated by spaces, for example
    ''' "ADMIN=changed ALICE=a1". The results are closed after all rows are read.
    ''' </summary>
    Friend Shared Function ReadBack(sql As String) As String
        _Module.database.ExecuteToResults(sql)
        Dim rows As New List(Of String)
        While _Module.database.Read()
            rows.Add(_Module.database.GetString(0) & "=" & _Module.database.GetString(1))
        End While
        _Module.database.CloseResults()
        Return String.Join(" ", rows)
    End Function

    <Fact>
    Public Sub BrowsingKeepsTheDialogOpenAndAMissingFileIsRefused()
        Dim blank As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LocalInformation.mdb")
        Dialogs.OnOwnThread(
            Sub()
                ' The file dialog is cancelled once, then given a file. Browse has no result of its own,
                ' which under Mono would close the dialog (shown modally) as it browsed.
                Using answers As New Dialogs(DialogResult.Cancel, New Action(Of Form)(Sub(f)
                                                                                         ' Replaces the file name in the open-file dialog's
                                                                                         ' combo box with the full blank path, then clicks
                                                                                         ' Open.
                                                                                         f.Controls.OfType(Of ComboBox)().First(Function(c) c.Text = "LocalInformation.mdb").Text = blank
                                                                                         f.Controls.OfType(Of Button)().First(Function(b) b.Text = "Open").PerformClick()
                                                                                     End Sub))
                    Dim location As New DatabaseLocation
                    location.Show()
                    Assert.Equal(DialogResult.None, Dialogs.Find(Of Button)(location, "btnBrowse").DialogResult)
                    ' The first browse is answered with Cancel and leaves the text unchanged; the
                    ' second fills in the chosen file.
                    Dialogs.Find(Of Button)(location, "btnBrowse").PerformClick()
                    Dialogs.Find(Of Button)(location, "btnBrowse").PerformClick()
                    Assert.Equal(blank, Dialogs.Find(Of TextBox)(location, "txtDatabaseLocation").Text)
                    ' A path inside a missing folder must draw "Problem opening this database" and
                    ' must not end with OK.
                    Dialogs.Find(Of TextBox)(location, "txtDatabaseLocation").Text = Path.Combine(Path.GetTempPath(), "nowhere", "LocalInformation.mdb")
                    location.ValidateChildren()
                    Dialogs.Find(Of Button)(location, "btnOK").PerformClick()
                    Assert.Contains("Problem opening this database", answers.AllText)
                    Assert.NotEqual(DialogResult.OK, location.DialogResult)
                    location.Close()
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub ThreeWrongPasswordsEndIt()
        Dialogs.OnOwnThread(
            Sub()
                OpenCopy()
                ' The User form is shown while xmlControlData holds empty formWidth, formTop and
                ' formLeft nodes.
                _Module.xmlControlData = New XmlDocument
                _Module.xmlControlData.LoadXml("<LocalInformation><formWidth/><formTop/><formLeft/></LocalInformation>")
                Using answers As New Dialogs()
                    Dim login As New User
                    login.Show()
                    ' Only the password differs from the seeded ADMIN/secret row; the id is typed
                    ' in lower case.
                    Dialogs.Find(Of TextBox)(login, "txtUserId").Text = "admin"
                    Dialogs.Find(Of TextBox)(login, "txtPassword").Text = "wrong"
                    login.ValidateChildren()
                    ' After the third failed OK the form must say it is closing and end with
                    ' Abort.
                    For i As Integer = 1 To 3
                        Dialogs.Find(Of Button)(login, "btnOK").PerformClick()
                    Next
                    Assert.Contains("Program closing", answers.AllText)
                    Assert.Equal(DialogResult.Abort, login.DialogResult)
                End Using
            End Sub)
    End Sub
End Class
