Namespace RENLEVO1

''' <summary>A heading: LabelText in bold with a line under it across the whole width.</summary>
Public Class HeadingUnderline
    Inherits Label

    Public Sub New()
        AutoSize = False
        Font = New Font(Font, FontStyle.Bold)
        TextAlign = ContentAlignment.TopLeft
    End Sub

    Public Property LabelText As String
        Get
            Return Text
        End Get
        Set(ByVal value As String)
            Text = value
        End Set
    End Property

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        Using pen As New Pen(SystemColors.ControlDark)
            e.Graphics.DrawLine(pen, 0, Height - 2, Width, Height - 2)
        End Using
    End Sub
End Class

''' <summary>A thin line that separates parts of a panel, with its Text (if any) at the left.</summary>
Public Class HeadingLine
    Inherits Label

    Public Sub New()
        AutoSize = False
    End Sub

    Public Property LabelText As String
        Get
            Return Text
        End Get
        Set(ByVal value As String)
            Text = value
        End Set
    End Property

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim x As Integer = If(Text = "", 0, TextRenderer.MeasureText(Text, Font).Width + 4)
        Using pen As New Pen(SystemColors.ControlDark)
            e.Graphics.DrawLine(pen, x, Height \ 2, Width, Height \ 2)
        End Using
    End Sub
End Class

''' <summary>
''' A panel with a heading band at its top that shows LabelText; the band is kept free of the
''' child controls (docked children start below it).
''' </summary>
Public Class PanelLabelTop
    Inherits Panel

    Private _labelText As String = ""

    Public Sub New()
        SetStyle(ControlStyles.ResizeRedraw, True)
    End Sub

    Public Property LabelText As String
        Get
            Return _labelText
        End Get
        Set(ByVal value As String)
            _labelText = If(value, "")
            PerformLayout()
            Invalidate()
        End Set
    End Property

    Protected ReadOnly Property HeadingHeight As Integer
        Get
            Return If(_labelText = "", 0, Font.Height + 8)
        End Get
    End Property

    Public Overrides ReadOnly Property DisplayRectangle As Rectangle
        Get
            Dim r As Rectangle = MyBase.DisplayRectangle
            Return New Rectangle(r.X, r.Y + HeadingHeight, r.Width, Math.Max(r.Height - HeadingHeight, 0))
        End Get
    End Property

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        If _labelText = "" Then Return
        Using f As New Font(Font, FontStyle.Bold)
            TextRenderer.DrawText(e.Graphics, _labelText, f, New Point(Padding.Left, 4), ForeColor)
        End Using
    End Sub
End Class

''' <summary>A PanelLabelTop whose heading is underlined across the panel.</summary>
Public Class PanelHeadingUnderlineTop
    Inherits PanelLabelTop

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        If LabelText = "" Then Return
        Using pen As New Pen(SystemColors.ControlDark)
            e.Graphics.DrawLine(pen, Padding.Left, HeadingHeight - 2, Width - Padding.Right, HeadingHeight - 2)
        End Using
    End Sub
End Class

End Namespace
