Imports AlroBex
Imports Xunit

Public Class MainTests

    ''' <summary>
    ''' Opens the editor, makes the changes in its table, saves and closes it, answering its messages
    ''' in order; returns the messages.
    ''' </summary>
    Private Shared Function Edit(maintenanceUser As Boolean, change As Action(Of DataTable), ParamArray answers() As Object) As String
        Using dialogsAnswered As New Dialogs(answers)
            Dim form As New Main
            form.maintenanceUser = maintenanceUser
            form.Show()
            change(_Module.database.DataSet.Tables("LIUser"))
            ' Save has no result of its own, which under Mono would close the grid (shown modally),
            ' asking to abandon the changes, before saving; it gives the Cancel result once saved.
            Assert.Equal(DialogResult.None, Dialogs.Find(Of Button)(form, "btnSave").DialogResult)
            Dialogs.Find(Of Button)(form, "btnSave").PerformClick()
            Assert.Equal(If(dialogsAnswered.AllText.Contains("have been saved"), DialogResult.Cancel, DialogResult.None), form.DialogResult)
            form.Close()
            Return dialogsAnswered.AllText
        End Using
    End Function

    <Fact>
    Public Sub MaintenanceUsersAreAddedChangedAndDeleted()
        Dialogs.OnOwnThread(
            Sub()
                UserTests.OpenCopy()
                Edit(True,
                     Sub(users)
                         users.Rows.Add("alice", "a1")
                         users.Rows.Add("bob", "b1")
                         users.Rows(0)("Password") = "changed"
                         users.Rows(2).Delete()
                     End Sub,
                     DialogResult.OK)
                Assert.Equal("ADMIN=changed ALICE=a1", UserTests.ReadBack("Select UserId, Password From LIUser Order By UserId"))
            End Sub)
    End Sub

    <Fact>
    Public Sub TheLastMaintenanceUserStays()
        Dialogs.OnOwnThread(
            Sub()
                UserTests.OpenCopy()
                Dim messages As String = Edit(True,
                     Sub(users) users.Rows(0).Delete(),
                     DialogResult.OK, DialogResult.Yes)
                Assert.Contains("no users left", messages)
                Assert.Equal("ADMIN=secret", UserTests.ReadBack("Select UserId, Password From LIUser"))
            End Sub)
    End Sub

    <Fact>
    Public Sub WebUsersGoToAnLIWebUserTableMadeIfMissing()
        Dialogs.OnOwnThread(
            Sub()
                UserTests.OpenCopy()
                _Module.database.ExecuteDirect("DROP TABLE LIWebUser")
                Edit(False,
                     Sub(users) users.Rows.Add("carol", "c1"),
                     DialogResult.OK)
                Assert.Equal("CAROL=c1", UserTests.ReadBack("Select UserId, Password From LIWebUser"))
            End Sub)
    End Sub
End Class
