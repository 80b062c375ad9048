' Runs a dialog whose slider sets the scale of the calling Main form and applies each change
' immediately. The slider value maps to a shared factor of 1 + value / 60, and the caller is
' rescaled by the ratio of the new factor to the old one. The scale in effect when the dialog
' opened is kept so that Exit, or answering No on closing, can slide back and restore it. Save
' stores the window settings through Main, and Caller must be set to a Main before the slider
' moves.
Imports System.ComponentModel

Public Class FormScaler

    Public mCallingForm As Form = Nothing
    Dim startingUp As Boolean = False
    Dim scaleWhenCalled As Integer = 0

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public Property Caller() As Form
        Get
            Return mCallingForm
        End Get
        Set(ByVal Value As Form)
            mCallingForm = Value
        End Set
    End Property

    Private Sub FormScaler_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' While startingUp is set, the slider assignment below does not rescale the caller during
        ' setup.
        startingUp = True
        HelpProvider.HelpNamespace = Application.StartupPath & "/ValvaRio.chm"
        ' The dialog scales itself by the full current factor so that it matches the caller's
        ' size.
        ScaleForm(Me, currentScaleFactor, True)
        scaleWhenCalled = currentScale
        tbarScale.Value = currentScale
        labPercentage.Text = "Size is " & (currentScaleFactor * 100.0#).ToString("#0") & "% of standard."
        startingUp = False
    End Sub


    Private Sub tbarScale_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbarScale.ValueChanged
        If Not startingUp Then
            currentScale = tbarScale.Value
            ' ScaleForm takes a relative factor, so this is the ratio of the new factor to the old
            ' one; moving from 6 (1.1) to 12 (1.2) gives about 1.0909.
            Dim prevFactor As Double = (1.0# + (currentScale / 60.0#)) / currentScaleFactor
            currentScaleFactor = 1.0# + (currentScale / 60.0#)
            ScaleForm(mCallingForm, prevFactor, True)
            CType(mCallingForm, Main).ResizePanels()
            labPercentage.Text = "Size is " & (currentScaleFactor * 100.0#).ToString("#0") & "% of standard."
            Application.DoEvents()
        End If
    End Sub

    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        System.Windows.Forms.Help.ShowHelp(Me, Application.StartupPath & "/ValvaRio.chm", HelpNavigator.Topic, "Scale.htm")

    End Sub


    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        CType(mCallingForm, Main).SaveWindowSettings()
        ' Recording the saved scale as the starting one stops Closing from asking again.
        scaleWhenCalled = currentScale
        Me.Close()
    End Sub

    Private Sub btnReset_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReset.Click
        ' Zero maps to a factor of 1.0, which is standard size; the ValueChanged handler does the
        ' rescaling.
        tbarScale.Value = 0
    End Sub

    Private Sub btnExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExit.Click
        ' Sliding back rescales the caller through ValueChanged, so Closing then finds no change
        ' and does not prompt.
        tbarScale.Value = scaleWhenCalled
        Me.Close()
    End Sub

    Private Sub FormScaler_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If scaleWhenCalled <> currentScale Then
            If MessageBox.Show("Do you want to keep the new form size?", "Save form size?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                CType(mCallingForm, Main).SaveWindowSettings()
            Else
                ' Answering No slides back to the starting value, and ValueChanged rescales the
                ' caller to it.
                tbarScale.Value = scaleWhenCalled
            End If
        End If

        ' Cleared on every close, whichever button or path closed the dialog.
        frmFormScaler = Nothing
    End Sub
End Class
