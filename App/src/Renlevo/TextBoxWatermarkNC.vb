Namespace RENLEVO1

''' <summary>
''' A text box that shows WatermarkText in WatermarkColor (and WatermarkFont, or its own font)
''' while it is empty and has no focus.
''' </summary>
Public Class TextBoxWatermarkNC
    Inherits TextBox

    Private Const WM_PAINT As Integer = &HF
    Private _watermarkText As String = ""

    Public Property WatermarkColor As Color = SystemColors.GrayText
    Public Property WatermarkFont As Font

    Public Property WatermarkText As String
        Get
            Return _watermarkText
        End Get
        Set(ByVal value As String)
            _watermarkText = If(value, "")
            Invalidate()
        End Set
    End Property

    ''' <summary>True while the watermark is to be seen.</summary>
    Friend ReadOnly Property ShowsWatermark As Boolean
        Get
            Return _watermarkText <> "" AndAlso TextLength = 0 AndAlso Not Focused
        End Get
    End Property

    Protected Overrides Sub WndProc(ByRef m As Message)
        MyBase.WndProc(m)
        If m.Msg = WM_PAINT AndAlso ShowsWatermark Then
            Using g As Graphics = CreateGraphics()
                TextRenderer.DrawText(g, _watermarkText, If(WatermarkFont, Font), New Point(1, 1), WatermarkColor)
            End Using
        End If
    End Sub

    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
        MyBase.OnGotFocus(e)
        Invalidate()
    End Sub

    Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
        MyBase.OnLostFocus(e)
        Invalidate()
    End Sub
End Class

End Namespace
