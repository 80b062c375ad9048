Imports System.ComponentModel

Public Class User

    Private NumberOfTriesLeft As Integer = 3

    Private Sub User_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim temporaryNumber As String

        HelpProvider.HelpNamespace = Application.StartupPath + "/ValvaRio.chm"

        With xmlControlData.DocumentElement
            If .SelectSingleNode("formWidth").InnerText.ToUpper <> "MAX" Then
                temporaryNumber = .SelectSingleNode("formTop").InnerText
                If temporaryNumber <> "" Then
                    If CLng(temporaryNumber) < 0 Then Me.Top = 0 Else Me.Top = temporaryNumber
                End If

                temporaryNumber = .SelectSingleNode("formLeft").InnerText
                If temporaryNumber <> "" Then
                    If CLng(temporaryNumber) < 0 Then Me.Left = 0 Else Me.Left = temporaryNumber
                End If
            End If
        End With

        'Do the scaling of the form in case user's resolution is greater than 800x600
        ScaleForm(Me, currentScaleFactor, False)

        ErrorProvider.SetError(txtUserId, "Requires an entry")
        ErrorProvider.SetError(Me.txtPassword, "Requires an entry")
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Abort
        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        'Check that both a username and password are both entered.  Do not
        'perform further checks if both are not present.
        If ErrorProvider.GetError(txtUserId) <> "" Then Exit Sub
        If ErrorProvider.GetError(txtPassword) <> "" Then Exit Sub

        'Change the user name to upper case to ensure the database has upper case
        'user names (for clarity in reports etc.).
        txtUserId.Text = txtUserId.Text.ToUpper
        Try
            database.ExecuteToResults("Select Password From LIUser Where [UserId] = '" + txtUserId.Text.ToUpper.Replace("'", "''") + "'")
        Catch ex As Exception
            MessageBox.Show("Problem checking user id and password." + vbCrLf + _
            "Problem is: " + ex.Message, "Database problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

        If database.HasRows Then
            database.Read()
            If database.GetString(database.GetOrdinal("Password")) = txtPassword.Text Then
                Me.DialogResult = Windows.Forms.DialogResult.OK
                CurrentUser = txtUserId.Text
                database.CloseResults()
                Exit Sub
            End If
        End If
        database.CloseResults()

        'Make several attempts to get the User ID and password correct.  The number
        'of attempts is given by the variable NumberOfTriesLeft.
        NumberOfTriesLeft -= 1
        If NumberOfTriesLeft = 0 Then
            MessageBox.Show("Invalid user id and password.  Program closing.", "Invalid Id and password", MessageBoxButtons.OK, MessageBoxIcon.Error)

            'Since they have not been able to enter the correct user name or password,
            'do not log them into the system (as they are not a user).
            Me.DialogResult = Windows.Forms.DialogResult.Abort
            Me.Close()
        Else
            MessageBox.Show("Invalid user id and password.  Please try again.", "Invalid Id and password", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

    End Sub

    Private Sub txtUserId_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtUserId.Validating, txtPassword.Validating
        If sender.text = "" Then
            ErrorProvider.SetError(sender, "Requires an entry")
        Else
            ErrorProvider.SetError(sender, "")
        End If
    End Sub

    'Since the User window can be cancelled without entering the User Id and 
    'password, set the DialogResult to Abort if needed.
    Private Sub User_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If Me.DialogResult = Windows.Forms.DialogResult.Cancel Then
            Me.DialogResult = Windows.Forms.DialogResult.Abort
        End If
    End Sub
End Class
