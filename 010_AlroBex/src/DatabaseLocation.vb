' Lets the user pick an existing .mdb database, opens it, and closes with OK only when the open
' succeeds. On load it pre-fills the path from a LocalInformation.xml found beside the application
' or in a fixed install folder. The ErrorProvider message on the text box serves as the validity
' flag. Load and Validating set it, Browse clears it, and OK does nothing while it is non-empty.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports System.IO
Imports System.Xml
Public Class DatabaseLocation

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click

        With OpenFileDialog
            .AddExtension = False
            ' With Option Strict Off the 1 converts to True, so only files that already exist can
            ' be chosen.
            .CheckFileExists = 1
            .CheckPathExists = True
            .DefaultExt = "mdb"
            If txtDatabaseLocation.Text.Trim = "" Then
                ' With an empty box the dialog proposes the default database name instead of a
                ' blank file name.
                .FileName = "LocalInformation.mdb"
            Else
                .FileName = txtDatabaseLocation.Text
            End If
            .Filter = "Database file|*.mdb|All files|*.*"
            .Title = "Select existing database"
            ' Any result other than Cancel counts as acceptance of the chosen file.
            If .ShowDialog <> DialogResult.Cancel Then
                txtDatabaseLocation.Text = .FileName
                ' A file picked here is known to exist, so the "Requires an entry" flag is
                ' cleared.
                ErrorProvider.SetError(txtDatabaseLocation, "")
            End If
        End With

        ' The designer gives this button no dialog result, so the form stays open after browsing;
        ' under Mono a result on it would start closing the dialog before this handler ran.

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        ' Abort marks an explicit Cancel click, while closing the window frame of a modal form
        ' yields Cancel instead.
        DialogResult = DialogResult.Abort
        Me.Close()

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        ' A pending error means the path is empty, so no open is attempted.
        If ErrorProvider.GetError(txtDatabaseLocation) <> "" Then
            Exit Sub
        End If

        Try
            ' On failure the message is shown and the form stays open, so the user can correct the
            ' path.
            database = New liDB(txtDatabaseLocation.Text)
        Catch ex As Exception
            MessageBox.Show("Problem opening this database " & txtDatabaseLocation.Text & "." & ControlChars.CrLf & "Problem is: " & ex.Message, "Startup Problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

        DialogResult = DialogResult.OK
        Me.Close()

    End Sub

    Private Sub DatabaseLocation_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        labVersionNumber.Text = versionNumber
        Dim sourceFile As String = ""
        If File.Exists(System.Windows.Forms.Application.StartupPath & "\LocalInformation.xml") Then
            sourceFile = System.Windows.Forms.Application.StartupPath & "\LocalInformation.xml"
        ElseIf File.Exists("C:\Program Files\WELTENOR\LordeNor\LocalInformation.xml") Then
            sourceFile = "C:\Program Files\WELTENOR\LordeNor\LocalInformation.xml"
        End If

        If sourceFile <> "" Then
            ' An unreadable or malformed file is silently ignored and leaves the box as it was.
            Try
                Dim sourceLocalInfo As New XmlDocument
                ' With no resolver, external DTDs or entities referenced by the file are not
                ' fetched.
                sourceLocalInfo.XmlResolver = Nothing
                sourceLocalInfo.Load(sourceFile)
                If Not sourceLocalInfo.DocumentElement.SelectSingleNode("databaseDirectory") Is Nothing AndAlso sourceLocalInfo.DocumentElement.SelectSingleNode("databaseDirectory").InnerText.Trim <> "" Then
                    If Not sourceLocalInfo.DocumentElement.SelectSingleNode("databaseName") Is Nothing AndAlso sourceLocalInfo.DocumentElement.SelectSingleNode("databaseName").InnerText.Trim <> "" Then
                        ' The two values are joined with no separator, so the directory must end
                        ' with one: "D:\data\" and "x.mdb" give "D:\data\x.mdb".
                        txtDatabaseLocation.Text = sourceLocalInfo.DocumentElement.SelectSingleNode("databaseDirectory").InnerText.Trim & sourceLocalInfo.DocumentElement.SelectSingleNode("databaseName").InnerText.Trim
                    End If
                End If
            Catch ex As Exception

            End Try
        End If

        ' Validating only runs when focus leaves the box, so an empty path is flagged here to stop
        ' OK from passing on first show.
        If txtDatabaseLocation.Text.Trim = "" Then
            ErrorProvider.SetError(txtDatabaseLocation, "Requires an entry")
        End If

    End Sub

    Private Sub txtDatabaseLocation_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtDatabaseLocation.Validating

        ' Late-bound access works on the sender because Option Strict is Off, and only text that
        ' is exactly empty is flagged.
        If sender.text = "" Then
            ErrorProvider.SetError(sender, "Requires an entry")
        Else
            ErrorProvider.SetError(sender, "")
        End If

    End Sub

End Class
