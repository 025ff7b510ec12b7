Namespace RENLEVO1

''' <summary>The face colour a ButtonOrange shows while it is not selected.</summary>
Public Enum ButtonNormalState
    Orange = 0
    LightOrange = 1
End Enum

''' <summary>
''' A flat orange button. While IsSelected it shows the dark orange face; otherwise the face of
''' NormalBackgroundState.
''' </summary>
Public Class ButtonOrange
    Inherits Button

    Private _isSelected As Boolean
    Private _normalState As ButtonNormalState = ButtonNormalState.Orange

    Public Sub New()
        FlatStyle = FlatStyle.Flat
        FlatAppearance.BorderColor = Color.DarkOrange
        ApplyFace()
    End Sub

    Public Property IsSelected As Boolean
        Get
            Return _isSelected
        End Get
        Set(ByVal value As Boolean)
            _isSelected = value
            ApplyFace()
        End Set
    End Property

    Public Property NormalBackgroundState As ButtonNormalState
        Get
            Return _normalState
        End Get
        Set(ByVal value As ButtonNormalState)
            _normalState = value
            ApplyFace()
        End Set
    End Property

    Private Sub ApplyFace()
        If _isSelected Then
            BackColor = Color.DarkOrange
        ElseIf _normalState = ButtonNormalState.LightOrange Then
            BackColor = Color.FromArgb(255, 230, 200)
        Else
            BackColor = Color.FromArgb(255, 200, 140)
        End If
    End Sub
End Class

''' <summary>An orange button that carries a drop-down arrow on its face.</summary>
Public Class DropDownButtonOrange
    Inherits ButtonOrange

    Protected Overrides Sub OnPaint(ByVal pevent As PaintEventArgs)
        MyBase.OnPaint(pevent)
        Dim cx As Integer = Width - 9
        Dim cy As Integer = Height \ 2
        Using br As New SolidBrush(If(Enabled, ForeColor, SystemColors.GrayText))
            pevent.Graphics.FillPolygon(br, New Point() {New Point(cx - 3, cy - 1), New Point(cx + 4, cy - 1), New Point(cx, cy + 3)})
        End Using
    End Sub
End Class

End Namespace
