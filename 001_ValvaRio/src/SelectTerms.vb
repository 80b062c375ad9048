' A Windows Forms dialog that shows a string array as a grid of tickable rows and, on Save,
' replaces that array with only the ticked strings. The caller sets Suggestions before the form
' loads and reads it back after an OK result. Load builds the table and grid style, clicks and
' Select All change ticks, and Save collects them. Cancel closes without an OK result and leaves
' the array as it was.
Option Explicit On

Public Class SelectTerms

	Public mSuggestions() As String

	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub

#Region "Properties"

	Public Property Suggestions() As String()
		Get
			Return mSuggestions
		End Get
		Set(ByVal Value As String())
			mSuggestions = Value
		End Set
	End Property
#End Region

	''' <summary>
	''' The table name must match the style's MappingName below, or the column styles are not
	''' applied. Load iterates mSuggestions, so Suggestions must be set first.
	''' </summary>
	Private Sub SelectTerms_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		' Create a table style and bind it to the control.
		Dim tblSuggestions As New DataTable("Suggestions")
		tblSuggestions.Columns.Add("Selected", System.Type.GetType("System.Boolean"))
		tblSuggestions.Columns.Add("Suggestion", System.Type.GetType("System.String"))
		tblSuggestions.Columns(1).ReadOnly = True
		' Turning off AllowNew stops the grid from showing a blank row for adding entries.
		tblSuggestions.DefaultView.AllowNew = False

		Dim sugg As String
		Dim rowSuggestion As DataRow
		For Each sugg In mSuggestions
			rowSuggestion = tblSuggestions.NewRow()
			rowSuggestion(0) = False
			rowSuggestion(1) = sugg
			tblSuggestions.Rows.Add(rowSuggestion)
		Next
		dgSuggestions.DataSource = tblSuggestions

		Dim tblStyle As New DataGridTableStyle
		tblStyle.MappingName = "Suggestions"
		Dim cs1 As New DataGridBoolColumn
		cs1.MappingName = "Selected"
		cs1.Width = 30
		cs1.AllowNull = False
		tblStyle.GridColumnStyles.Add(cs1)
		Dim cs2 As New DataGridTextBoxColumn
		cs2.MappingName = "Suggestion"
		cs2.ReadOnly = True
		' This leaves room beside the 30-pixel tick column; a 300-wide grid gets a 250-wide text
		' column.
		cs2.Width = dgSuggestions.Width - 50
		tblStyle.GridColumnStyles.Add(cs2)
		tblStyle.RowHeadersVisible = False
		dgSuggestions.TableStyles.Add(tblStyle)
		dgSuggestions.Focus()
	End Sub

	Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
		Me.Close()
	End Sub

	Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
		Dim mBindMngr As DataTable = CType(dgSuggestions.DataSource, DataTable)
		Dim lstSelected As New List(Of String)
		Dim intInd As Integer
		' The loop bound comes from the table, but the ticks are read from grid cells by row and
		' column.
		For intInd = 0 To mBindMngr.Rows.Count - 1
			If CBool(dgSuggestions(intInd, 0)) Then
				lstSelected.Add(dgSuggestions(intInd, 1).ToString)
			End If
		Next
		' With nothing ticked this yields one empty string; each ticked term comes back whole,
		' e.g. ticked "a" and "b c" give {"a", "b c"}.
		If lstSelected.Count = 0 Then lstSelected.Add(String.Empty)
		mSuggestions = lstSelected.ToArray()
		Me.DialogResult = DialogResult.OK
		Me.Close()
	End Sub

	Private Sub dgSuggestions_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgSuggestions.Click
		Dim mLocation As Point
		mLocation = dgSuggestions.PointToClient(Control.MousePosition)
		Dim hti As DataGrid.HitTestInfo = Me.dgSuggestions.HitTest(mLocation)
		' A hit on headers or empty space gives a negative row and is ignored; any cell of a row
		' flips its tick.
		If hti.Row >= 0 Then
			dgSuggestions(hti.Row, 0) = Not CBool(dgSuggestions(hti.Row, 0))
		End If
	End Sub

	Private Sub dgSuggestions_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgSuggestions.Resize
		Try
			' This errors if the grid is resized before Load adds a style, and the error is
			' silently swallowed.
			dgSuggestions.TableStyles(0).GridColumnStyles(1).Width = dgSuggestions.Width - 50
		Catch
		End Try
	End Sub

	Private Sub btnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click
		Dim mBindMngr As DataTable = CType(dgSuggestions.DataSource, DataTable)
		Dim intInd As Integer
		For intInd = 0 To mBindMngr.Rows.Count - 1
			dgSuggestions(intInd, 0) = True
		Next
	End Sub
End Class
