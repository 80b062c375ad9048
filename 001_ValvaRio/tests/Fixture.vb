Imports System.IO
Imports System.Xml
Imports ValvaRio
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A working copy of the blank database in a folder of its own, opened with the settings the
''' program's start reads from LIMaintenance.xml; the folder is also the user's settings folder.
''' </summary>
Friend Module Fixture

    Friend Function OpenCopy() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "valvario" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LocalInformation.mdb"), Path.Combine(dir, "LocalInformation.mdb"))
        xmlControlData = New XmlDocument
        xmlControlData.LoadXml("<LIMaintenance><databaseDirectory>" & dir & "/</databaseDirectory><databaseName>LocalInformation.mdb</databaseName>" &
                               "<engineType>5</engineType><formWidth /><formTop /><formLeft /></LIMaintenance>")
        xmlUserControlData = New XmlDocument
        xmlUserControlData.LoadXml("<LIMaintenance />")
        userDirectory = dir
        formWidth = "" : formHeight = "" : formTop = "" : formLeft = ""
        formSplitterLeft = "" : formSplitterRight = "" : resultSortOrder = ""
        stopListItems = {"the", "and"}
        numberOfStopListItems = 2
        currentScale = 0
        currentScaleFactor = 1
        database = New liDB(Path.Combine(dir, "LocalInformation.mdb"))
        CurrentUser = "TESTER"
        Return dir
    End Function

    ''' <summary>Saves a new entry the way the editor does and returns its id.</summary>
    Friend Function AddEntry(title As String, Optional reference As String = "", Optional text As String = "") As Integer
        Dim entry As New LIEntry With {.Title = title, .Reference = reference, .Text = text}
        entry.Save(database, CurrentUser, stopListItems, numberOfStopListItems)
        Return CInt(entry.DataKeyField)
    End Function

    ''' <summary>The first (text) column of every row, joined by blanks.</summary>
    Friend Function Texts(sql As String) As String
        database.ExecuteToResults(sql)
        Dim rows As New List(Of String)
        While database.Read()
            rows.Add(database.GetString(0))
        End While
        database.CloseResults()
        Return String.Join(" ", rows)
    End Function

    Friend Function ShowMain() As Main
        Dim form As New Main
        form.Show()
        Return form
    End Function

    Friend Sub Click(owner As Control, name As String)
        Dialogs.Find(Of Button)(owner, name).PerformClick()
    End Sub

    Friend Function TextOf(owner As Control, name As String) As String
        Return Dialogs.Find(Of Control)(owner, name).Text
    End Function

    Friend Sub Enter(owner As Control, name As String, value As String)
        Dialogs.Find(Of Control)(owner, name).Text = value
    End Sub

End Module
