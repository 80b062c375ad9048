' Stand-in for the VbPowerPack control library (not served): a button drawn only by its images,
' one for each state (normal, hover, pressed, disabled), on a background that may be transparent.

Public Enum ImageButtonSizeMode
    ClipImage
    StretchImage
End Enum

Public Class ImageButton
    Inherits Button

    Private mNormalImage, mHoverImage, mPressedImage, mDisabledImage As Image
    Private mSizeMode As ImageButtonSizeMode = ImageButtonSizeMode.ClipImage
    Private mShowFocusRect As Boolean = True
    Private hovering, pressing As Boolean

    Public Sub New()
        SetStyle(ControlStyles.SupportsTransparentBackColor Or ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
    End Sub

    Public Property NormalImage() As Image
        Get
            Return mNormalImage
        End Get
        Set(ByVal value As Image)
            mNormalImage = value
            Invalidate()
        End Set
    End Property

    Public Property HoverImage() As Image
        Get
            Return mHoverImage
        End Get
        Set(ByVal value As Image)
            mHoverImage = value
            Invalidate()
        End Set
    End Property

    Public Property PressedImage() As Image
        Get
            Return mPressedImage
        End Get
        Set(ByVal value As Image)
            mPressedImage = value
            Invalidate()
        End Set
    End Property

    Public Property DisabledImage() As Image
        Get
            Return mDisabledImage
        End Get
        Set(ByVal value As Image)
            mDisabledImage = value
            Invalidate()
        End Set
    End Property

    Public Property SizeMode() As ImageButtonSizeMode
        Get
            Return mSizeMode
        End Get
        Set(ByVal value As ImageButtonSizeMode)
            mSizeMode = value
            Invalidate()
        End Set
    End Property

    Public Property ShowFocusRect() As Boolean
        Get
            Return mShowFocusRect
        End Get
        Set(ByVal value As Boolean)
            mShowFocusRect = value
            Invalidate()
        End Set
    End Property

    ''' <summary>The image for the present state, falling back to the normal image.</summary>
    Private Function CurrentImage() As Image
        Dim img As Image = Nothing
        If Not Enabled Then
            img = mDisabledImage
        ElseIf pressing AndAlso hovering Then
            img = mPressedImage
        ElseIf hovering Then
            img = mHoverImage
        End If
        If img Is Nothing Then img = mNormalImage
        Return img
    End Function

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaintBackground(e)
        Dim img As Image = CurrentImage()
        If img IsNot Nothing Then
            If mSizeMode = ImageButtonSizeMode.StretchImage Then
                e.Graphics.DrawImage(img, ClientRectangle)
            Else
                e.Graphics.DrawImage(img, New Rectangle((Width - img.Width) \ 2, (Height - img.Height) \ 2, img.Width, img.Height))
            End If
        End If
        If mShowFocusRect AndAlso Focused AndAlso ShowFocusCues Then ControlPaint.DrawFocusRectangle(e.Graphics, ClientRectangle)
    End Sub

    Protected Overrides Sub OnMouseEnter(ByVal e As EventArgs)
        hovering = True
        Invalidate()
        MyBase.OnMouseEnter(e)
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        hovering = False
        Invalidate()
        MyBase.OnMouseLeave(e)
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        If e.Button = MouseButtons.Left Then pressing = True
        Invalidate()
        MyBase.OnMouseDown(e)
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        pressing = False
        Invalidate()
        MyBase.OnMouseUp(e)
    End Sub

    Protected Overrides Sub OnEnabledChanged(ByVal e As EventArgs)
        Invalidate()
        MyBase.OnEnabledChanged(e)
    End Sub
End Class
