' Asks the user for the location of the Local Information database file, and on success leaves its
' path in dbFullPath for the caller to read after the form closes. On load, the path box is filled
' from a LocalInformation.xml file, looked for first in a fixed install folder and then beside the
' program. Install stores the path only if it is non-blank, exists and passes TestDirectory.
' Cancel clears dbFullPath before closing.
Imports System.IO

Public Class GetDataDirectory
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

#End Region

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        OpenFileDialog.FileName = txtDBFileName.Text
        OpenFileDialog.DereferenceLinks = True
        OpenFileDialog.ValidateNames = True

        If OpenFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtDBFileName.Text = OpenFileDialog.FileName
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        dbFullPath = ""
        Me.Close()
    End Sub

    Private Sub btnInstall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInstall.Click
        If txtDBFileName.Text.Trim = "" Then
            System.Windows.Forms.MessageBox.Show("You must specify the address of the Local Information database.", "Missing address", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            txtDBFileName.Focus()
            Exit Sub
        End If

        If Not System.IO.File.Exists(txtDBFileName.Text) Then
            System.Windows.Forms.MessageBox.Show("The address you specified is invalid.", "Invalid address", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            txtDBFileName.Focus()
            Exit Sub
        End If

        Dim fi As System.IO.FileInfo
        fi = New FileInfo(txtDBFileName.Text)
        ' databaseName and databaseDirectory are set before the directory test, so they keep
        ' values from a file that the test then rejects.
        databaseName = fi.Name
        databaseDirectory = fi.DirectoryName

        Dim directoryProblem As String
        'Test the directory for the database file
        directoryProblem = TestDirectory(fi.DirectoryName)

        ' An empty string from TestDirectory means the folder is acceptable; any other text is
        ' shown as the problem, and the form stays open.
        If directoryProblem <> "" Then
            System.Windows.Forms.MessageBox.Show("The database does not seem to be set up correctly.  You might need to install/reinstall the system." & vbCrLf & "See the installation Guide at www.installguide.example/guide for more information." & vbCrLf & vbCrLf & "Problem is:" & vbCrLf & directoryProblem, "Problem with the selected directory", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            txtDBFileName.Focus()
            Exit Sub
        End If

        ' The untrimmed text is stored, which is the same value File.Exists accepted above.
        dbFullPath = txtDBFileName.Text
        Me.Close()
    End Sub

    Private Sub GetDataDirectory_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        labVersion.Text = versionNumber

        Dim fileName As String = ""
        If File.Exists("C:\Program Files\WELTENOR\LordeNor\LocalInformation.xml") Then
            fileName = "C:\Program Files\WELTENOR\LordeNor\LocalInformation.xml"
        ElseIf File.Exists(Path.Combine(Application.StartupPath, "LocalInformation.xml")) Then
            fileName = Path.Combine(Application.StartupPath, "LocalInformation.xml")
        Else
            ' If neither file exists, the box keeps its current text.
            Exit Sub
        End If

        Dim doc As New System.Xml.XmlDocument
        Try
            doc.Load(fileName)
        Catch ex As Exception
            ' A malformed or unreadable XML file is ignored, and the box is left unchanged.
            Exit Sub
        End Try
        Dim r As System.Xml.XmlElement
        r = doc.DocumentElement

        ' Both child elements must exist and be non-empty. For example, "D:\Data" and "local.mdb"
        ' combine to "D:\Data\local.mdb".
        If Not r.SelectSingleNode("databaseDirectory") Is Nothing AndAlso _
        r.SelectSingleNode("databaseDirectory").InnerText <> "" AndAlso _
        Not r.SelectSingleNode("databaseName") Is Nothing AndAlso _
        r.SelectSingleNode("databaseName").InnerText <> "" Then
            txtDBFileName.Text = Path.Combine(r.SelectSingleNode("databaseDirectory").InnerText, r.SelectSingleNode("databaseName").InnerText)
        End If
        r = Nothing

    End Sub
End Class
