Imports System.Xml

' The parts of Main that the maintenance program (ValvaRio) and the viewer (LordeNor) hold alike;
' each program compiles this file into its own Main form.
Partial Public Class Main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds an empty child element under the document element only when none with this name exists,
    ''' so repeated calls do not duplicate it. NodeName is used as an XPath expression relative to
    ''' the document element, and the document must already have a root element.
    ''' </summary>
    Private Sub CreateNodeIfNeeded(ByVal userSettings As XmlDocument, ByVal NodeName As String)
        ' Create the node if it does not exist
        Dim node As XmlNode

        If userSettings.DocumentElement.SelectSingleNode(NodeName) Is Nothing Then
            node = userSettings.CreateElement(NodeName)
            userSettings.DocumentElement.AppendChild(node)
        End If
    End Sub
    ''' <summary>
    ''' Keeps a single scaler window. A later click brings the open one to the front instead of
    ''' creating another.
    ''' </summary>
    Private Sub btnScale_Click() Handles btnScale.Click
        If frmFormScaler Is Nothing Then
            frmFormScaler = New FormScaler
            frmFormScaler.Caller = Me
            frmFormScaler.Show()
        Else
            frmFormScaler.BringToFront()
        End If
    End Sub
End Class
