Namespace RENLEVO1

''' <summary>The corners of a PanelCurvedNC that are rounded; the values combine with Or.</summary>
<Flags()>
Public Enum CornerCurveMode
    None = 0
    TopLeft = 1
    TopRight = 2
    BottomLeft = 4
    BottomRight = 8
    UpperLeftLowerLeft = TopLeft Or BottomLeft
    UpperRightLowerRight = TopRight Or BottomRight
End Enum

''' <summary>The direction of a PanelCurvedNC's gradient from BackColor to BackColor2.</summary>
Public Enum LinearGradientMode
    Horizontal = 0
    Vertical = 1
End Enum

''' <summary>
''' A panel drawn as a rectangle with rounded corners (radius Curvature, corners CurveMode), filled
''' with a gradient from BackColor to BackColor2 and outlined in BorderColor.
''' </summary>
Public Class PanelCurvedNC
    Inherits Panel

    Private _backColor2 As Color = Color.White
    Private _borderColor As Color = Color.Transparent
    Private _curvature As Integer = 5
    Private _curveMode As CornerCurveMode = CornerCurveMode.TopLeft Or CornerCurveMode.TopRight Or CornerCurveMode.BottomLeft Or CornerCurveMode.BottomRight
    Private _gradientMode As LinearGradientMode = LinearGradientMode.Horizontal

    Public Sub New()
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint Or ControlStyles.SupportsTransparentBackColor, True)
    End Sub

    Public Property BackColor2 As Color
        Get
            Return _backColor2
        End Get
        Set(ByVal value As Color)
            _backColor2 = value : Invalidate()
        End Set
    End Property

    Public Property BorderColor As Color
        Get
            Return _borderColor
        End Get
        Set(ByVal value As Color)
            _borderColor = value : Invalidate()
        End Set
    End Property

    Public Property Curvature As Integer
        Get
            Return _curvature
        End Get
        Set(ByVal value As Integer)
            _curvature = Math.Max(value, 0) : Invalidate()
        End Set
    End Property

    Public Property CurveMode As CornerCurveMode
        Get
            Return _curveMode
        End Get
        Set(ByVal value As CornerCurveMode)
            _curveMode = value : Invalidate()
        End Set
    End Property

    Public Property GradientMode As LinearGradientMode
        Get
            Return _gradientMode
        End Get
        Set(ByVal value As LinearGradientMode)
            _gradientMode = value : Invalidate()
        End Set
    End Property

    ''' <summary>The outline of rect with the CurveMode corners rounded by Curvature.</summary>
    Private Function OutlinePath(ByVal rect As Rectangle) As System.Drawing.Drawing2D.GraphicsPath
        Dim path As New System.Drawing.Drawing2D.GraphicsPath()
        Dim d As Integer = Math.Min(_curvature * 2, Math.Min(rect.Width, rect.Height))
        If d <= 0 OrElse _curveMode = CornerCurveMode.None Then
            path.AddRectangle(rect)
            Return path
        End If
        If (_curveMode And CornerCurveMode.TopLeft) <> 0 Then path.AddArc(rect.X, rect.Y, d, d, 180, 90) Else path.AddLine(rect.X, rect.Y, rect.X, rect.Y)
        If (_curveMode And CornerCurveMode.TopRight) <> 0 Then path.AddArc(rect.Right - d, rect.Y, d, d, 270, 90) Else path.AddLine(rect.Right, rect.Y, rect.Right, rect.Y)
        If (_curveMode And CornerCurveMode.BottomRight) <> 0 Then path.AddArc(rect.Right - d, rect.Bottom - d, d, d, 0, 90) Else path.AddLine(rect.Right, rect.Bottom, rect.Right, rect.Bottom)
        If (_curveMode And CornerCurveMode.BottomLeft) <> 0 Then path.AddArc(rect.X, rect.Bottom - d, d, d, 90, 90) Else path.AddLine(rect.X, rect.Bottom, rect.X, rect.Bottom)
        path.CloseFigure()
        Return path
    End Function

    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        If Parent IsNot Nothing Then
            Using br As New SolidBrush(Parent.BackColor)
                e.Graphics.FillRectangle(br, ClientRectangle)
            End Using
        End If
        Dim rect As New Rectangle(0, 0, Width - 1, Height - 1)
        If rect.Width <= 0 OrElse rect.Height <= 0 Then Return
        e.Graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias
        Using path As System.Drawing.Drawing2D.GraphicsPath = OutlinePath(rect)
            Using br As New System.Drawing.Drawing2D.LinearGradientBrush(New Rectangle(0, 0, Width, Height), BackColor, _backColor2,
                                                If(_gradientMode = LinearGradientMode.Vertical, System.Drawing.Drawing2D.LinearGradientMode.Vertical, System.Drawing.Drawing2D.LinearGradientMode.Horizontal))
                e.Graphics.FillPath(br, path)
            End Using
            If _borderColor.A > 0 Then
                Using pen As New Pen(_borderColor)
                    e.Graphics.DrawPath(pen, path)
                End Using
            End If
        End Using
    End Sub
End Class

End Namespace
