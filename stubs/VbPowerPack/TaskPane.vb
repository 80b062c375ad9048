' Stand-in for the VbPowerPack control library (not served): a pane that stacks its task frames
' one under the other, each under a caption bar that folds the frame away or opens it again.

Public Enum TaskFrameCornerStyle
    Swoop
End Enum

Public Class TaskPane
    Inherits Panel

    Private Const sideMargin As Integer = 12
    Private Const gap As Integer = 8
    Private mCornerStyle As TaskFrameCornerStyle
    Private hotFrame As TaskFrame
    Private layingOut As Boolean

    Public Sub New()
        SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint, True)
    End Sub

    Public Property CornerStyle() As TaskFrameCornerStyle
        Get
            Return mCornerStyle
        End Get
        Set(ByVal value As TaskFrameCornerStyle)
            mCornerStyle = value
            Invalidate()
        End Set
    End Property

    Private ReadOnly Property CaptionHeight() As Integer
        Get
            Return Font.Height + 12
        End Get
    End Property

    Private Function Frames() As List(Of TaskFrame)
        Dim list As New List(Of TaskFrame)
        For Each c As Control In Controls
            If TypeOf c Is TaskFrame AndAlso c.Visible Then list.Add(CType(c, TaskFrame))
        Next
        Return list
    End Function

    Private Function CaptionBounds(ByVal frame As TaskFrame) As Rectangle
        Return New Rectangle(frame.Left, frame.Top - CaptionHeight, frame.Width, CaptionHeight)
    End Function

    ''' <summary>Each shown frame goes under its caption, below the one before it, as wide as the pane.</summary>
    Protected Overrides Sub OnLayout(ByVal e As LayoutEventArgs)
        MyBase.OnLayout(e)
        If layingOut Then Exit Sub
        layingOut = True
        Dim y As Integer = AutoScrollPosition.Y + gap
        For Each frame As TaskFrame In Frames()
            y += CaptionHeight
            frame.SetBounds(AutoScrollPosition.X + sideMargin, y, Math.Max(0, ClientSize.Width - 2 * sideMargin), 0, BoundsSpecified.Location Or BoundsSpecified.Width)
            y += frame.Height + gap
        Next
        layingOut = False
        Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        For Each frame As TaskFrame In Frames()
            Dim area As Rectangle = CaptionBounds(frame)
            If frame.CaptionBlend IsNot Nothing Then frame.CaptionBlend.Paint(e.Graphics, area)
            Dim textColor As Color = If(frame Is hotFrame, frame.CaptionHighlightColor, frame.ForeColor)
            TextRenderer.DrawText(e.Graphics, frame.Text, Font, New Rectangle(area.X + 6, area.Y, area.Width - 30, area.Height), textColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.Left Or TextFormatFlags.EndEllipsis)
            TextRenderer.DrawText(e.Graphics, If(frame.IsExpanded, "^", "v"), Font, New Rectangle(area.Right - 24, area.Y, 20, area.Height), textColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.HorizontalCenter)
        Next
    End Sub

    Private Function FrameAt(ByVal p As Point) As TaskFrame
        For Each frame As TaskFrame In Frames()
            If CaptionBounds(frame).Contains(p) Then Return frame
        Next
        Return Nothing
    End Function

    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        Dim frame As TaskFrame = FrameAt(e.Location)
        If frame IsNot hotFrame Then
            hotFrame = frame
            Cursor = If(frame Is Nothing, Cursors.Default, Cursors.Hand)
            Invalidate()
        End If
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        MyBase.OnMouseLeave(e)
        hotFrame = Nothing
        Invalidate()
    End Sub

    Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseClick(e)
        Dim frame As TaskFrame = FrameAt(e.Location)
        If frame IsNot Nothing Then frame.IsExpanded = Not frame.IsExpanded
    End Sub
End Class

''' <summary>
''' A frame of a task pane. Folded, it keeps only its caption (drawn by the pane) and a body one
''' pixel high (Mono keeps no window 0 high, so one folded to 0 opens again over the frame below),
''' and remembers the height it opens to again; a height set while folded is that remembered height.
''' </summary>
Public Class TaskFrame
    Inherits Panel

    Private mCaptionBlend As BlendFill
    Private mCaptionHighlightColor As Color = SystemColors.HotTrack
    Private mIsExpanded As Boolean = True
    Private expandedHeight As Integer

    Public Property CaptionBlend() As BlendFill
        Get
            Return mCaptionBlend
        End Get
        Set(ByVal value As BlendFill)
            mCaptionBlend = value
            RepaintCaption()
        End Set
    End Property

    Public Property CaptionHighlightColor() As Color
        Get
            Return mCaptionHighlightColor
        End Get
        Set(ByVal value As Color)
            mCaptionHighlightColor = value
            RepaintCaption()
        End Set
    End Property

    Public Property IsExpanded() As Boolean
        Get
            Return mIsExpanded
        End Get
        Set(ByVal value As Boolean)
            If value = mIsExpanded Then Exit Property
            If value Then
                mIsExpanded = True
                Height = expandedHeight
            Else
                expandedHeight = Height
                mIsExpanded = False
                MyBase.SetBoundsCore(Left, Top, Width, 1, BoundsSpecified.Height)
            End If
            If Parent IsNot Nothing Then Parent.PerformLayout()
        End Set
    End Property

    Protected Overrides Sub SetBoundsCore(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal specified As BoundsSpecified)
        If Not mIsExpanded Then
            If (specified And BoundsSpecified.Height) <> 0 Then expandedHeight = height
            height = 1
        End If
        MyBase.SetBoundsCore(x, y, width, height, specified)
    End Sub

    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        MyBase.OnTextChanged(e)
        RepaintCaption()
    End Sub

    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        MyBase.OnVisibleChanged(e)
        If Parent IsNot Nothing Then Parent.PerformLayout()
    End Sub

    Private Sub RepaintCaption()
        If Parent IsNot Nothing Then Parent.Invalidate()
    End Sub
End Class
