Namespace RENLEVO1

' The plain members of the control family: each is its WinForms base under the family's name.

Public Class PanelNC
    Inherits Panel
End Class

Public Class PanelFormBack
    Inherits Panel
End Class

''' <summary>A panel outlined by a one-pixel blue border.</summary>
Public Class PanelBlueBorder
    Inherits PanelNC

    Public Sub New()
        SetStyle(ControlStyles.ResizeRedraw, True)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        Using pen As New Pen(Color.SteelBlue)
            e.Graphics.DrawRectangle(pen, 0, 0, Width - 1, Height - 1)
        End Using
    End Sub
End Class

''' <summary>A button that, while AutoToolTip is True, shows its Text as a tool tip.</summary>
Public Class ButtonNC
    Inherits Button

    Private Shared _tip As ToolTip

    Public Property AutoToolTip As Boolean = True

    Protected Overrides Sub OnMouseEnter(ByVal e As EventArgs)
        MyBase.OnMouseEnter(e)
        If AutoToolTip AndAlso Text <> "" Then
            If _tip Is Nothing Then _tip = New ToolTip()
            _tip.SetToolTip(Me, Text)
        End If
    End Sub
End Class

Public Class ButtonRed
    Inherits Button
    Public Sub New()
        BackColor = Color.FromArgb(230, 90, 80)
        ForeColor = Color.White
    End Sub
End Class

Public Class ButtonGreen
    Inherits Button
    Public Sub New()
        BackColor = Color.FromArgb(80, 170, 90)
        ForeColor = Color.White
    End Sub
End Class

Public Class LabelNC
    Inherits Label
End Class

Public Class SpinBoxNC
    Inherits NumericUpDown
End Class

Public Class RadioButtonNC
    Inherits RadioButton
End Class

Public Class CheckBoxNC
    Inherits CheckBox
End Class

Public Class ComboBoxNC
    Inherits ComboBox
End Class

Public Class ListBoxNC
    Inherits ListBox
End Class

Public Class TextBoxNC
    Inherits TextBox
End Class

Public Class PictureBoxNC
    Inherits PictureBox
End Class

Public Class TabControlNC
    Inherits TabControl
End Class

Public Class SplitContainerNC
    Inherits SplitContainer
End Class

Public Class ToolTipNC
    Inherits ToolTip
End Class

End Namespace
