' Stand-in for the Excel object model (Microsoft.Office.Interop.Excel), which drives Excel through
' COM: there is no Excel here. A workbook records the values put into its sheet's cells. Once the
' application is made visible, the sheet is written out as a CSV file, <temp folder>/Book<n>.csv
' (n counts the workbooks added in this run), each time the program goes idle after a change, so an
' export can be read back. Formatting and page setup are accepted and not written.
Imports System.IO
Imports System.Text

Namespace Global.Microsoft.Office.Interop.Excel

    Public Enum XlVAlign
        xlVAlignTop = -4160
    End Enum

    Public Enum XlHAlign
        xlHAlignLeft = -4131
    End Enum

    Public Enum XlPageOrientation
        xlLandscape = 2
    End Enum

    Public Class Application
        Public ReadOnly Property Workbooks As New Workbooks
        Private mVisible As Boolean

        Public Property Visible As Boolean
            Get
                Return mVisible
            End Get
            Set(ByVal value As Boolean)
                If value AndAlso Not mVisible Then AddHandler System.Windows.Forms.Application.Idle, AddressOf Show
                mVisible = value
            End Set
        End Property

        Private Sub Show(ByVal sender As Object, ByVal e As EventArgs)
            For Each book As Workbook In Workbooks.Books
                book.Sheet.Write(book.FileName)
            Next
        End Sub
    End Class

    Public Class Workbooks
        Private Shared count As Integer
        Friend ReadOnly Books As New List(Of Workbook)

        Public Function Add() As Workbook
            count += 1
            Books.Add(New Workbook With {.FileName = Path.Combine(Path.GetTempPath(), "Book" & count & ".csv")})
            Return Books(Books.Count - 1)
        End Function
    End Class

    Public Class Workbook
        Friend FileName As String
        Friend ReadOnly Sheet As New Worksheet

        ''' <summary>A new workbook here has one sheet.</summary>
        Public ReadOnly Property Worksheets(ByVal index As Object) As Worksheet
            Get
                Return Sheet
            End Get
        End Property
    End Class

    Public Class Worksheet
        Private ReadOnly values As New Dictionary(Of Integer, Dictionary(Of Integer, Object))
        Private changed As Boolean
        Public ReadOnly Property PageSetup As New PageSetup

        ''' <summary>Setting stores the value (a leading apostrophe only marks text, as in Excel);
        ''' reading gives the cell as a range.</summary>
        Public Property Cells(ByVal row As Integer, ByVal column As Integer) As Object
            Get
                Return New Range
            End Get
            Set(ByVal value As Object)
                If Not values.ContainsKey(row) Then values(row) = New Dictionary(Of Integer, Object)
                If TypeOf value Is String AndAlso CStr(value).StartsWith("'") Then value = CStr(value).Substring(1)
                values(row)(column) = value
                changed = True
            End Set
        End Property

        Public Function Range(ByVal cell1 As Object, ByVal cell2 As Object) As Range
            Return New Range
        End Function

        Public ReadOnly Property Columns(ByVal column As Integer) As Range
            Get
                Return New Range
            End Get
        End Property

        Friend Sub Write(ByVal fileName As String)
            If Not changed Then Return
            Dim csv As New StringBuilder
            Dim lastColumn As Integer = values.Values.SelectMany(Function(r) r.Keys).DefaultIfEmpty(0).Max()
            For row As Integer = 1 To values.Keys.DefaultIfEmpty(0).Max()
                For column As Integer = 1 To lastColumn
                    Dim value As Object = Nothing
                    If values.ContainsKey(row) Then values(row).TryGetValue(column, value)
                    If column > 1 Then csv.Append(",")
                    csv.Append("""" & CStr(If(value, "")).Replace("""", """""") & """")
                Next
                csv.Append(vbCrLf)
            Next
            File.WriteAllText(fileName, csv.ToString)
            changed = False
        End Sub
    End Class

    Public Class Range
        Public ReadOnly Property Font As New Font
        Public ReadOnly Property Interior As New Interior
        Public Property ColumnWidth As Object
        Public Property VerticalAlignment As Object
        Public Property HorizontalAlignment As Object
        Public Property WrapText As Object

        Public Sub AutoFit()
        End Sub
    End Class

    Public Class Font
        Public Property Color As Object
        Public Property Bold As Object
    End Class

    Public Class Interior
        Public Property Color As Object
    End Class

    Public Class PageSetup
        Public Property Orientation As Object
        Public Property PrintTitleRows As Object
        Public Property FitToPagesWide As Object
        Public Property FitToPagesTall As Object
        Public Property Zoom As Object
    End Class

End Namespace
