Imports System.IO
Imports System.Xml
Imports System.Environment

''' <summary>
''' Start of the maintenance program. Module fields are process-wide, so every form shares the
''' settings, the database and the user that logged in.
''' </summary>
Module _Module
    Public versionNumber As String = "v5.0"
    Public database As liDB
    Public xmlControlData As XmlDocument
    Public xmlUserControlData As XmlDocument
    Public userDirectory As String = ""
    Public CurrentUser As String
    Public formWidth, formHeight, formTop, formLeft, formSplitterLeft, formSplitterRight, resultSortOrder As String
    Public currentScale As Integer = 0
    Public currentScaleFactor As Double = 1.0#
    Public stopListItems() As String = {}
    Public numberOfStopListItems As Integer = 0
    Public MainForm As Main
    Public frmFormScaler As FormScaler
    ''' <summary>Web link timeout in milliseconds; the link check's box shows it in seconds.</summary>
    Public checkLinkTimeOut As Integer = 20000

    <STAThread()> _
    Public Sub Main()
        Dim controlFile As String = Application.StartupPath & "\LIMaintenance.xml"
        Try
            xmlControlData = New XmlDocument()
            xmlControlData.Load(controlFile)
        Catch ex As Exception
            MessageBox.Show("Problem reading control file " & controlFile & ".  Program cannot start." & ControlChars.NewLine _
                            & "Problem is: " & ex.Message, "Startup Problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

        ' The user's own copy holds the window layout; the first folder that can be made is used.
        For Each folder As SpecialFolder In {SpecialFolder.ApplicationData, SpecialFolder.LocalApplicationData}
            Try
                Directory.CreateDirectory(GetFolderPath(folder) & "\WELTENOR\SOLNETIX")
                userDirectory = GetFolderPath(folder) & "\WELTENOR\SOLNETIX"
                Exit For
            Catch ex As Exception
            End Try
        Next
        If userDirectory = "" Then userDirectory = Application.StartupPath
        xmlUserControlData = New XmlDocument()
        Try
            xmlUserControlData.Load(userDirectory & "\LIMaintenance.xml")
        Catch ex As Exception
            xmlUserControlData.LoadXml("<LIMaintenance />")
        End Try

        formWidth = Setting("formWidth")
        formHeight = Setting("formHeight")
        formTop = Setting("formTop")
        formLeft = Setting("formLeft")
        formSplitterLeft = Setting("formSplitterLeft")
        formSplitterRight = Setting("formSplitterRight")
        resultSortOrder = Setting("resultSortOrder")
        If Setting("scale") <> "" Then currentScale = CInt(Setting("scale"))
        currentScaleFactor = 1.0# + (currentScale / 60.0#)

        With xmlControlData.DocumentElement
            For Each stopItem As XmlNode In .SelectNodes("stopList/stop")
                ReDim Preserve stopListItems(numberOfStopListItems)
                stopListItems(numberOfStopListItems) = stopItem.InnerText
                numberOfStopListItems += 1
            Next

            If .SelectSingleNode("databaseDirectory") Is Nothing OrElse .SelectSingleNode("databaseName") Is Nothing Then
                MessageBox.Show("Control file " & controlFile & ControlChars.NewLine _
                                & "does not contain 'databaseDirectory' and 'databaseName' elements.  Program cannot start.", "Startup Problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            Try
                database = New liDB(.SelectSingleNode("databaseDirectory").InnerText + .SelectSingleNode("databaseName").InnerText)
            Catch ex As Exception
                MessageBox.Show("Problem opening database " & .SelectSingleNode("databaseDirectory").InnerText + .SelectSingleNode("databaseName").InnerText & ".  Program cannot start." & ControlChars.NewLine _
                                & "Problem is: " & ex.Message, "Startup Problem", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try
        End With

        ' Only a maintenance user (LIUser) may go on.
        If New User().ShowDialog() = DialogResult.Abort Then
            database.Close()
            Exit Sub
        End If

        Application.Run(New Main)
    End Sub

    ''' <summary>
    ''' A setting from the user's copy when it has one, else from the shared control file, else "".
    ''' </summary>
    Private Function Setting(ByVal name As String) As String
        For Each doc As XmlDocument In {xmlUserControlData, xmlControlData}
            If doc.DocumentElement.SelectSingleNode(name) IsNot Nothing Then Return doc.DocumentElement.SelectSingleNode(name).InnerText
        Next
        Return ""
    End Function

End Module

''' <summary>
''' One row read for the link check: a link (web or document) or an entry's text for its internal links.
''' </summary>
Public Structure checkItem
    Dim ItemId As Integer
    Dim ItemTitle As String
    Dim ItemText As String
    Dim SequenceNumber As Int16
    Dim Address As String
End Structure
