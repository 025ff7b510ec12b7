Namespace Charting
Partial Module AppHelpers

    ''' <summary>How ExpandFixedWidthTextBox sizes a text box.</summary>
    Public Enum TextBoxSizing
        ''' <summary>The box widens to show its whole text, never narrower than it was laid out.</summary>
        Expand
    End Enum

    ''' <summary>The kinds of entry box that LabelNCToTextBox sets up.</summary>
    Public Enum Enum_Groupbox
        ''' <summary>The box where a value or a variable of a transformation's result is typed.</summary>
        ResultVariableText
    End Enum

    ''' <summary>Lets a text box laid out with a fixed width follow its text (TextBoxSizing.Expand).</summary>
    Public Sub ExpandFixedWidthTextBox(ByVal box As System.Windows.Forms.TextBox, ByVal sizing As TextBoxSizing)
        Dim minWidth As Integer = box.Width
        AddHandler box.TextChanged, Sub(sender As Object, e As EventArgs)
                                        Dim textWidth As Integer = TextRenderer.MeasureText(box.Text, box.Font).Width + DpiScaler.ScaleByDpi(12)
                                        box.Width = Math.Max(minWidth, textWidth)
                                    End Sub
    End Sub

    ''' <summary>Makes a box drawn like a label an editable entry box: bordered, white and not read-only.</summary>
    Public Sub LabelNCToTextBox(ByRef control As System.Windows.Forms.Control, ByVal kind As Enum_Groupbox)
        Dim box As System.Windows.Forms.TextBox = TryCast(control, System.Windows.Forms.TextBox)
        If box Is Nothing Then Exit Sub
        box.ReadOnly = False
        box.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        box.BackColor = System.Drawing.SystemColors.Window
    End Sub

End Module
End Namespace
