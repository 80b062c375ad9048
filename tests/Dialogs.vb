Imports System.Reflection

''' <summary>
''' Test helper: while a test drives a form, answers each modal window the program opens (message
''' boxes and its own dialogs), in order, and keeps the text of each message box it saw.
''' A Windows Forms timer runs inside the modal loop, so the answer reaches the dialog that waits.
''' </summary>
Public Class Dialogs
    Implements IDisposable

    Private ReadOnly timer As New Timer With {.Interval = 150}
    Private ReadOnly answers As New Queue(Of Object)
    Public ReadOnly Seen As New List(Of String)

    ''' <summary>Each answer is a DialogResult, or an Action(Of Form) that fills and closes the dialog.</summary>
    Public Sub New(ParamArray answers() As Object)
        For Each a As Object In answers
            Me.answers.Enqueue(a)
        Next
        AddHandler timer.Tick, AddressOf Answer
        timer.Start()
    End Sub

    Public ReadOnly Property AllText As String
        Get
            Return String.Join(vbLf, Seen)
        End Get
    End Property

    Private Sub Answer(sender As Object, e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If Not f.Modal OrElse Not f.Visible Then Continue For
            Dim text As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            Seen.Add(f.Text & ": " & If(text Is Nothing, "", CStr(text.GetValue(f))))
            Dim a As Object = If(answers.Count > 0, answers.Dequeue(), DialogResult.OK)
            If TypeOf a Is Action(Of Form) Then
                CType(a, Action(Of Form))(f)
            Else
                f.DialogResult = CType(a, DialogResult)
            End If
            Exit For
        Next
    End Sub

    ''' <summary>Finds a control of a form by its designer name.</summary>
    Public Shared Function Find(Of T As Control)(owner As Control, name As String) As T
        Return CType(owner.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>
    ''' Runs a test's steps on a thread of their own, as a program's own start would: a program that
    ''' ends with Application.Exit leaves its thread unable to show another window.
    ''' </summary>
    Public Shared Sub OnOwnThread(steps As Action)
        Dim failure As Exception = Nothing
        Dim t As New Threading.Thread(Sub()
                                          Try
                                              steps()
                                          Catch ex As Exception
                                              failure = ex
                                          End Try
                                      End Sub)
        t.SetApartmentState(Threading.ApartmentState.STA)
        t.Start()
        t.Join()
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Stop()
        timer.Dispose()
    End Sub
End Class
