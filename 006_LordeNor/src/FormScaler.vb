' Lets the user resize the calling form with a trackbar whose value v maps to the shared scale
' factor 1 + v/60, so a value of 30 gives 150%. Each trackbar change rescales Caller, so Caller
' must be set first, and it must be a Main form for saving to work. Exit, or declining the prompt
' on close, moves the trackbar back to its opening value so that the same change handler undoes
' the resize.
Imports System.ComponentModel

Public Class FormScaler
    Public mCallingForm As Form = Nothing

    Private startingUp As Boolean = False
    ''' <summary>
    ''' Trackbar value when the dialog opened or was last saved; the close prompt appears only when
    ''' currentScale differs from it.
    ''' </summary>
    Private scaleWhenCalled As Integer = 0

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public Property Caller() As Form
        Get
            Return mCallingForm
        End Get
        Set(ByVal value As Form)
            mCallingForm = value
        End Set
    End Property

    Private Sub FormScaler_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Suppresses tbarScale_ValueChanged while the trackbar is initialised, so that opening the
        ' dialog does not rescale the caller.
        startingUp = True
        Me.HelpProvider.HelpNamespace = Application.StartupPath & "/LordeNor.chm"
        ScaleForm(Me, currentScaleFactor, True)
        scaleWhenCalled = currentScale
        tbarScale.Value = currentScale
        labPercentage.Text = "Size is " & (currentScaleFactor * 100).ToString("#0") & "% of standard."
        startingUp = False
    End Sub

    Private Sub tbarScale_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbarScale.ValueChanged
        If startingUp = False Then
            currentScale = tbarScale.Value
            ' This is the ratio of the new factor to the old one, so the caller is rescaled
            ' relative to its present size: moving from 30 (1.5) to 60 (2.0) passes 2/1.5, about
            ' 1.33.
            Dim originalScale As Double = (1 + currentScale / 60) / currentScaleFactor
            currentScaleFactor = 1 + currentScale / 60
            ScaleForm(mCallingForm, originalScale, True)
            labPercentage.Text = "Size is " & (currentScaleFactor * 100).ToString("#0") & "% of standard."
            Application.DoEvents()
        End If
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Help.ShowHelp(Me, Application.StartupPath & "/LordeNor.chm", HelpNavigator.Topic, "ScaleSearchPane.htm")
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        CType(mCallingForm, Main).SaveWindowSettings()
        scaleWhenCalled = currentScale
        Me.Close()
    End Sub

    Private Sub btnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset.Click
        tbarScale.Value = 0
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        ' Setting the value fires ValueChanged, which restores the caller; currentScale then
        ' equals scaleWhenCalled, so Closing does not prompt.
        tbarScale.Value = scaleWhenCalled
        Me.Close()
    End Sub

    Private Sub FormScaler_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If scaleWhenCalled <> currentScale Then
            If MessageBox.Show("Do you want to keep the new form size?", "Save form size?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                CType(mCallingForm, Main).SaveWindowSettings()
            Else
                tbarScale.Value = scaleWhenCalled
            End If
        End If
        frmFormScaler = Nothing
    End Sub
End Class
