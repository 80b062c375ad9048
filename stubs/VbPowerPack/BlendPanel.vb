' Stand-in for the VbPowerPack control library (not served): the colour blend and the panel that
' paints it behind its controls.
Imports System.Drawing.Drawing2D

Public Enum BlendStyle
    Horizontal
    Vertical
    ToBottom
    BackwardDiagonal
End Enum

''' <summary>A two-colour gradient running in the direction its style names.</summary>
Public Class BlendFill
    Private ReadOnly style As BlendStyle
    Private ReadOnly startColor As Color
    Private ReadOnly finishColor As Color

    Public Sub New(ByVal style As BlendStyle, ByVal startColor As Color, ByVal finishColor As Color)
        Me.style = style
        Me.startColor = startColor
        Me.finishColor = finishColor
    End Sub

    Friend Sub Paint(ByVal g As Graphics, ByVal area As Rectangle)
        If area.Width <= 0 OrElse area.Height <= 0 Then Exit Sub
        Dim mode As LinearGradientMode = LinearGradientMode.Vertical
        If style = BlendStyle.Horizontal Then mode = LinearGradientMode.Horizontal
        If style = BlendStyle.BackwardDiagonal Then mode = LinearGradientMode.BackwardDiagonal
        Using brush As New LinearGradientBrush(area, startColor, finishColor, mode)
            g.FillRectangle(brush, area)
        End Using
    End Sub
End Class

''' <summary>A panel whose background is its Blend.</summary>
Public Class BlendPanel
    Inherits Panel

    Private mBlend As BlendFill

    Public Sub New()
        SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint, True)
    End Sub

    Public Property Blend() As BlendFill
        Get
            Return mBlend
        End Get
        Set(ByVal value As BlendFill)
            mBlend = value
            Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        If mBlend Is Nothing Then
            MyBase.OnPaintBackground(e)
        Else
            mBlend.Paint(e.Graphics, ClientRectangle)
        End If
    End Sub
End Class
