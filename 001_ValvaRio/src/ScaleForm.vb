''' <summary>
''' Zooms a form: its size, its controls' sizes and places, and every font, by a factor taken
''' relative to the size the form has now. Shared by ValvaRio, LordeNor and AlroBex; each program
''' keeps its own currentScaleFactor.
''' </summary>
Module FormScaling

    ''' <summary>
    ''' With keepOnScreen, the zoomed window is then pulled back inside the working area of its
    ''' screen (the live zoom of the scale dialog); without it, the caller places the window itself.
    ''' </summary>
    Public Sub ScaleForm(ByVal form As Form, ByVal factor As Double, Optional ByVal keepOnScreen As Boolean = False)
        If factor = 1 Then Exit Sub
        form.SuspendLayout()
        ScaleFonts(form, factor)
        form.Scale(New SizeF(CSng(factor), CSng(factor)))
        form.ResumeLayout()
        If keepOnScreen AndAlso form.WindowState = FormWindowState.Normal Then
            Dim area As Rectangle = Screen.FromControl(form).WorkingArea
            If form.Width > area.Width Then form.Width = area.Width
            If form.Height > area.Height Then form.Height = area.Height
            If form.Right > area.Right Then form.Left = area.Right - form.Width
            If form.Bottom > area.Bottom Then form.Top = area.Bottom - form.Height
            If form.Left < area.Left Then form.Left = area.Left
            If form.Top < area.Top Then form.Top = area.Top
        End If
    End Sub

    ' Inner controls first, each from its own present font, so a font a control takes over from
    ' its parent is zoomed once.
    Private Sub ScaleFonts(ByVal control As Control, ByVal factor As Double)
        For Each child As Control In control.Controls
            ScaleFonts(child, factor)
        Next
        Dim f As Font = control.Font
        control.Font = New Font(f.FontFamily, CSng(f.Size * factor), f.Style, f.Unit, f.GdiCharSet, f.GdiVerticalFont)
    End Sub

End Module
