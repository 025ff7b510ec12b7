Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class DataTypeFormatFrm
    Inherits System.Windows.Forms.Form

    ''' <summary>The upper-case text of the General format, which is stored as an empty format.</summary>
    Private ReadOnly NotApplicable As String = StringTable2.GetText(171976)

    ''' <summary>OK stores the chosen data type and format for the column and closes the dialog.</summary>
    Private Sub OnOkClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_OK.Click
        ApplyFormatChange()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>Fits the bordered contents between the form's padding and the button row.</summary>
    Private Sub SizeDialogBox()
        PanelBlueBorder1.Size = New System.Drawing.Size(ClientSize.Width - Padding.Horizontal, ClientSize.Height - Padding.Vertical - Panel1.Height)
    End Sub

    ''' <summary>Gives the data type and format section the theme's form colour.</summary>
    Private Sub ColorDataSection()
        PanelNC2.BackColor = ReportSettings.ThemeColors.FormBackColor
    End Sub

    ''' <summary>The integer part of a number format, with or without the thousands separator.</summary>
    Private Function AddIntegerPart(ByVal thousands As Boolean) As String
        If thousands Then
            Return StringTable2.GetText(171969)
        End If
        Return StringTable2.GetText(5584)
    End Function

    ''' <summary>The decimal point and one digit place per decimal set in FormatDecimalPlacesBox.</summary>
    Private Function AddDecimalPart() As String
        Dim places As Integer = CInt(FormatDecimalPlacesBox.Value)
        If places <= 0 Then Return ""
        Return StringTable2.GetText(172067) & StrDup(places, StringTable2.GetText(5584))
    End Function

    ''' <summary>Appends the percent sign, spaced when FormatPercentSpaceCB is checked.</summary>
    Private Sub AddPercentSym(ByRef F As String)
        If FormatPercentSpaceCB.Checked Then
            F = F & StringTable2.GetText(172075)
        Else
            F = F & StringTable2.GetText(29083)
        End If
    End Sub

    ''' <summary>Appends the exponent part, the other marker when FormatScientificCharCB is checked.</summary>
    Private Sub AddExponentE(ByRef F As String)
        If FormatScientificCharCB.Checked Then
            F = F & StringTable2.GetText(172080)
        Else
            F = F & StringTable2.GetText(172022)
        End If
    End Sub

    ''' <summary>The format of the special format selected in FormatSpecialListView ("" with none).</summary>
    Private Function AddSpecialFormat() As String
        If FormatSpecialListView.SelectedItems.Count = 0 Then Return ""
        Return FormatHelpers.StripSymbols(FormatSpecialListView.SelectedItems(0).SubItems(1).Text)
    End Function

End Class
End Namespace
