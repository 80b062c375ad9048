Option Strict On
Option Explicit On
Partial Public Class Main
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Set only at the end of Main_Load. Main_Resize checks it because the form can resize before
    ''' the LIUser table style exists, and looking that style up by name would then find nothing.
    ''' </summary>
    Private formInitialised As Boolean = False
    ''' <summary>
    ''' Pixels subtracted from the grid width before the rest is split evenly between the two
    ''' columns.
    ''' </summary>
    Private Const gridBorderWidth As Integer = 56
    ''' <summary>
    ''' Set by the caller before the form is shown, because Main_Load reads it to choose the LIUser
    ''' or LIWebUser table and the grid caption.
    ''' </summary>
    Public maintenanceUser As Boolean

    Private Sub Main_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        labVersionNumber.Text = versionNumber

        If maintenanceUser Then
            ' Both branches load into a data table named LIUser, so the binding and table style
            ' below work whichever source table is read. Only the web-user branch passes a CREATE
            ' TABLE statement for LIWebUser.
            database.CreateDataSet("Select UserId, Password From LIUser", "LIUser", "")
        Else
            database.CreateDataSet("Select UserId, Password From LIWebUser", "LIUser", "CREATE TABLE LIWebUser ([UserId] text(50) NOT NULL PRIMARY KEY, [Password] text(50) NOT NULL);")
        End If
        Me.gridUsers.SetDataBinding(database.DataSet, "LIUser")

        With Me.gridUsers

            If maintenanceUser Then
                .CaptionText = "Local Information System Maintainers"
            Else
                .CaptionText = "Local Information System Web Users"
            End If

            Dim tableStyle = New DataGridTableStyle
            With tableStyle
                .HeaderForeColor = Color.White
                .HeaderBackColor = Color.Blue
                ' Must match the data table name given to CreateDataSet, otherwise the grid
                ' ignores this style and shows its default columns.
                .MappingName = "LIUser"

                ' userid field
                Dim userIdField As New System.Windows.Forms.DataGridTextBoxColumn
                With userIdField
                    .HeaderText = "User Id"
                    .MappingName = "UserId"
                    .TextBox.Multiline = False
                    ' For example, a grid 457 pixels wide gives (457 - 56) / 2 = 200.5, which CInt
                    ' rounds to even, so each column is 200 pixels.
                    .Width = CInt((gridUsers.Width - gridBorderWidth) / 2)
                End With

                ' password id field
                Dim passwordField1 As New PasswordColumn
                With passwordField1
                    .HeaderText = "Password"
                    .MappingName = "Password"
                    .TextBox.Multiline = False
                    .Width = CInt((gridUsers.Width - gridBorderWidth) / 2)
                End With

                .GridColumnStyles.Add(userIdField)
                .GridColumnStyles.Add(passwordField1)
            End With

            ' Clearing first leaves only this style, the one Main_Resize later finds by the name
            ' LIUser.
            .TableStyles.Clear()
            .TableStyles.Add(tableStyle)
        End With

        formInitialised = True

    End Sub

    Private Sub Main_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        If formInitialised Then
            With Me.gridUsers
                ' Columns are looked up by their mapping names, so renaming UserId or Password in
                ' Main_Load must be matched here.
                .TableStyles("LIUser").GridColumnStyles("UserId").Width = CInt((.Width - gridBorderWidth) / 2)
                .TableStyles("LIUser").GridColumnStyles("Password").Width = CInt((.Width - gridBorderWidth) / 2)
                System.Windows.Forms.Application.DoEvents()
            End With
        End If

    End Sub

    Private Sub btnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStop.Click
        Me.Close()
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click

        If database.DataSet.HasChanges Then

            Dim indicator As Boolean = False ' this flag is used to see whether there is at least one row left in the table
            ' We don't want to delete the last row thereby removing web intranet access control completely
            For Each aUser As DataRow In database.DataSet.Tables(0).Rows
                ' Deleted rows do not count, so the indicator stays False when every row is marked
                ' for deletion or the table is empty.
                If aUser.RowState = DataRowState.Added OrElse aUser.RowState = DataRowState.Modified OrElse aUser.RowState = DataRowState.Unchanged Then
                    indicator = True
                End If

                If aUser.RowState = DataRowState.Added OrElse aUser.RowState = DataRowState.Modified Then
                    ' Column 0 is UserId, given the select order. New or edited ids are stored in
                    ' upper case, matching the upper-cased Windows user name that the startup
                    ' check looks up.
                    aUser(0) = CStr(aUser(0)).ToUpper
                End If
            Next

            If Not indicator Then
                ' Maintainers cannot save with no users at all. For web users the save goes ahead
                ' only if the user agrees.
                If Me.maintenanceUser Then
                    MessageBox.Show("This change would mean that there are no users left to log in." & ControlChars.NewLine & "You should leave at least one user in the system.", "No users", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                Else
                    If MessageBox.Show("This change will disable access control in the web site.  Are you sure?", "No users left", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                        Exit Sub
                    End If
                End If
            End If

            Dim message As String = ""
            Try
                ' If SaveDataSet throws, message stays empty, so the exception text is shown and
                ' then the error box below as well.
                message = database.SaveDataSet()
            Catch ex As Exception
                If ex.InnerException Is Nothing Then
                    MessageBox.Show(ex.Message)
                Else
                    MessageBox.Show(ex.Message & "  /  " & ex.InnerException.Message)
                End If
            End Try

            ' Only the exact string OK counts as success. Any other text from SaveDataSet is
            ' reported as a data error.
            If message = "OK" Then
                MessageBox.Show("Your changes have been saved", "Update done", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("There was at least one error in your data", "Problem found", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

        Else

            MessageBox.Show("There are no changes to save.", "Nothing to do", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End If

        ' The Cancel result is set here rather than on the button, so the grid closes after saving:
        ' under Mono a button's result closes the form, asking to abandon the changes, before this runs.
        Me.DialogResult = DialogResult.Cancel

    End Sub

    Private Sub Main_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        ' Reached from btnStop, from the Cancel result set after saving, and from the window's own
        ' close. Answering No keeps the form open with the changes intact.
        If database.DataSet.HasChanges Then
            If MessageBox.Show("Do you want to abandon your changes?", "Are you sure?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                e.Cancel = True
                Exit Sub
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns True when no row is Added, Modified or Unchanged, that is, when the table is empty
    ''' or every row is marked deleted. It stops at the first live row and uses the same test as
    ''' btnSave_Click.
    ''' </summary>
    Public Function TestForNoUsers() As Boolean

        Dim indicator As Boolean = False ' this flag is used to see whether there is at least one row left in the table
        ' We don't want to delete the last row thereby removing web intranet access control completely
        For Each aUser As DataRow In database.DataSet.Tables(0).Rows
            If aUser.RowState = DataRowState.Added OrElse aUser.RowState = DataRowState.Modified OrElse aUser.RowState = DataRowState.Unchanged Then
                indicator = True
                Exit For
            End If
        Next

        Return Not indicator

    End Function

End Class
