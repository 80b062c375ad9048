' Declares the controls and state of a Windows Forms window built from panels, a task pane with
' three grids, item text fields, action buttons and an error provider. Each control is declared
' WithEvents, so handlers elsewhere in the class can bind to it through Handles clauses. The
' constructor builds the controls before the form is used, and disposal releases the component
' container before the base form cleans up.
Partial Class Main
    Inherits System.Windows.Forms.Form

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents panelMain As System.Windows.Forms.Panel
    Friend WithEvents splitterMain As System.Windows.Forms.Splitter
    Friend WithEvents tpanelExtras As VbPowerPack.TaskPane
    Friend WithEvents splitterExtras As System.Windows.Forms.Splitter
    Friend WithEvents panelItem As System.Windows.Forms.Panel
    Friend WithEvents tframeAltIndexes As VbPowerPack.TaskFrame
    Friend WithEvents tframeWebLinks As VbPowerPack.TaskFrame
    Friend WithEvents tframeDocLinks As VbPowerPack.TaskFrame
    Friend WithEvents gridAltIndexes As System.Windows.Forms.DataGrid
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtItemId As System.Windows.Forms.TextBox
    Friend WithEvents txtItemTitle As System.Windows.Forms.TextBox
    Friend WithEvents txtReviewDate As System.Windows.Forms.TextBox
    Friend WithEvents txtWhenAdded As System.Windows.Forms.TextBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents txtWhenLastChanged As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Shows error icons next to individual controls when their input is flagged invalid.
    ''' </summary>
    Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents btnNew As System.Windows.Forms.Button
    Friend WithEvents gridWebLinks As System.Windows.Forms.DataGrid
    Friend WithEvents gridDocumentLinks As System.Windows.Forms.DataGrid
    Friend WithEvents txtSearch As System.Windows.Forms.TextBox
    Friend WithEvents btnAZ As System.Windows.Forms.Button
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents btnReview As System.Windows.Forms.Button
    Friend WithEvents btnChange As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents txtItemRef As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents labPosition As System.Windows.Forms.Label
    Friend WithEvents ibNext As VbPowerPack.ImageButton
    Friend WithEvents ibPrev As VbPowerPack.ImageButton
    Friend WithEvents btnDBId As System.Windows.Forms.Button
    Friend WithEvents btnLIRef As System.Windows.Forms.Button

    ''' <summary>
    ''' Created by its field initializer, which runs before the constructor body, so it already
    ''' exists when InitializeComponent runs; WithEvents lets this form handle its events.
    ''' </summary>
    Dim WithEvents SearchResults As New SearchResults
    ''' <summary>
    ''' Starts as Nothing, because no entry is assigned when the form is constructed.
    ''' </summary>
    Dim DatabaseEntry As LIEntry

    ''' <summary>
    ''' Calls InitializeComponent so the control fields are set and their Handles-bound handlers are
    ''' attached before the form is shown.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Releases managed components only on an explicit Dispose call (disposing True), and only
        ' if the container was created.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Runs on both paths, after the container, so the base Form cleanup always happens.
        MyBase.Dispose(disposing)
    End Sub

End Class
