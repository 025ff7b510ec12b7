' Rebuilds the sample area of the format dialog from whichever data-type radio button is checked
' and the category picked in FormatCategoryListBox. For numbers it assembles a format string from
' the Add* helpers, a string-table entry or the custom text box. SpreadHelpers then parses that
' string into a rule set and resolves a colour and text pattern for a positive, a negated and a
' zero value, which feed the sample labels. Text hides the numeric rows, and Date formats one
' fixed date the same way. Each path ends by writing the chosen format string into FormatNewLabel.
Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class DataTypeFormatFrm
    Inherits System.Windows.Forms.Form

#Region " Numeric Data Format "


    ''' <summary>
    ''' Called to redraw the examples. Any exception is swallowed, so a failure stops the refresh
    ''' partway and leaves the controls as they were last set.
    ''' </summary>
    Private Sub RefreshFormatPreview()
        'Updates the examples 

        Dim fmtSTR As String
        Dim FormatInfo As ValueModule.FormatRuleSet
        Dim PosColor, NegColor, ZeroColor As System.Drawing.Color
        Dim PosText, NegText, ZeroText As String
        Dim PosVal, NegVal As Double
        Dim DateVal As Date
        Dim DatePosColor As System.Drawing.Color

        Try
            If DataTypeRB_General.Checked Then
                'Num Format
                PosColor = System.Drawing.Color.Black
                NegColor = PosColor
                ZeroColor = PosColor

                LabelNC13.Visible = True
                SampleNumberLabel.Visible = True
                LabelNC15.Visible = True
                SamplePositiveLabel.Visible = True
                LabelNC16.Visible = True
                SampleNegativeLabel.Visible = True
                LabelNC19.Visible = True
                SampleZeroLabel.Visible = True

                ' The general layout shows all four sample rows, so the text sample sits 21 pixels
                ' below the zero row.
                LabelNC15.Text = StringTable2.GetText(169437)
                LabelNC6.Top = LabelNC19.Top + 21
                SampleTextLabel.Top = LabelNC6.Top

                ' Each category sets the sample value and the format string. If nothing is
                ' selected, fmtSTR stays Nothing when it is parsed.
                Select Case FormatCategoryListBox.SelectedIndex
                    Case 0
                        'Alphas
                        PosVal = 12345.678901234567
                        NegVal = 0.98765432
                        fmtSTR = StringTable2.GetText(24269)
                    Case 1
                        'Integer
                        PosVal = 12345.678901234567
                        NegVal = 0.98765432
                        ' The integer pattern is the thousands-aware integer part followed by the
                        ' decimal part. The negative section is then added to fmtSTR in place.
                        fmtSTR = AddIntegerPart(FormatThousandsCB.Checked) + AddDecimalPart()
                        AddNegativePart(fmtSTR)
                    Case 2
                        'Currency
                        PosVal = 12345.678901234567
                        NegVal = 0.98765432
                        fmtSTR = StringTable2.GetText(171969) & AddDecimalPart()
                        AddCurrencySym(fmtSTR)
                        AddNegativePart(fmtSTR)
                    Case 3
                        'Percent
                        PosVal = 12345.678901234567
                        PosVal = 0.98765432
                        fmtSTR = StringTable2.GetText(5584) & AddDecimalPart()
                        AddPercentSym(fmtSTR)
                        AddNegativePart(fmtSTR)
                    Case 4
                        'Scientific
                        PosVal = 12345.678901234567
                        fmtSTR = StringTable2.GetText(5584) & AddDecimalPart()
                        AddExponentE(fmtSTR)
                        AddNegativePart(fmtSTR)
                    Case 5
                        'Special
                        PosVal = 123456789
                        fmtSTR = AddSpecialFormat()
                        ' Special formats have no negative sample, so that row is hidden.
                        SampleNegativeLabel.Visible = False
                    Case 6
                        'Custom
                        PosVal = 12345.678901234567
                        fmtSTR = FormatCustomTextBox.Text
                End Select

                ' FormatInfo must be filled here before the three resolve calls. Each resolve call
                ' reads it to pick the section and colour that match its value.
                Call SpreadHelpers.ParseConditionRules(fmtSTR, FormatInfo)

                Call SpreadHelpers.ResolveConditionalFormat(PosVal, PosColor, PosText, FormatInfo)
                ' The negative sample is the positive value negated, so the positive and negative
                ' rows show the same magnitude. For example, 12345.678901234567 becomes
                ' -12345.678901234567.
                Call SpreadHelpers.ResolveConditionalFormat(-PosVal, NegColor, NegText, FormatInfo)
                Call SpreadHelpers.ResolveConditionalFormat(0.0, ZeroColor, ZeroText, FormatInfo)

                ' A resolved pattern that is empty, or whose upper-case form equals the table
                ' entry, is replaced by a fallback pattern. This keeps Format from receiving an
                ' unusable pattern.
                If UCase(PosText) = StringTable2.GetText(171976) Or PosText = "" Then
                    PosText = StringTable2.GetText(171991)
                End If
                If UCase(NegText) = StringTable2.GetText(171976) Or NegText = "" Then
                    NegText = StringTable2.GetText(171991)
                End If
                If UCase(ZeroText) = StringTable2.GetText(171976) Or ZeroText = "" Then
                    ZeroText = StringTable2.GetText(171991)
                End If
                SamplePositiveLabel.ForeColor = PosColor
                SamplePositiveLabel.Text = Format(PosVal, PosText)

                SampleNegativeLabel.ForeColor = NegColor
                SampleNegativeLabel.Text = Format(-PosVal, NegText) '-PositiveVal

                SampleZeroLabel.ForeColor = ZeroColor
                SampleZeroLabel.Text = Format(0.0, ZeroText)

                ' The plain-text sample takes the rule set's default colour instead of a
                ' per-section colour.
                SampleTextLabel.ForeColor = FormatInfo.DefaultColor
                ' The raw value is shown unformatted through CStr, so the user can compare it with
                ' the formatted samples.
                SampleNumberLabel.Text = CStr(PosVal)
                ' Only categories 0 through 4 relabel the four negative-style buttons. Each button
                ' formats 1234.5678901234567 with PosText, plain or wrapped between two table
                ' entries. Special and Custom leave the buttons unchanged.
                If FormatCategoryListBox.SelectedIndex <= 4 Then
                    FormatNegRB1.Text = Format(1234.5678901234567, StringTable2.GetText(171998) & PosText)
                    FormatNegRB2.Text = Format(1234.5678901234567, StringTable2.GetText(37187) & PosText & StringTable2.GetText(36886))
                    FormatNegRB3.Text = Format(1234.5678901234567, StringTable2.GetText(171998) & PosText)
                    FormatNegRB4.Text = Format(1234.5678901234567, StringTable2.GetText(37187) & PosText & StringTable2.GetText(36886))
                End If
            ElseIf DataTypeRB_Text.Checked Then
                fmtSTR = StringTable2.GetText(24269)

                'do turnoffs 
                LabelNC13.Visible = False
                SampleNumberLabel.Visible = False
                LabelNC15.Visible = False
                SamplePositiveLabel.Visible = False
                LabelNC16.Visible = False
                SampleNegativeLabel.Visible = False
                LabelNC19.Visible = False
                SampleZeroLabel.Visible = False

                ' With every numeric row hidden, the text sample moves up to the first row's
                ' position.
                LabelNC6.Top = LabelNC13.Top
                SampleTextLabel.Top = LabelNC6.Top
            ElseIf DataTypeRB_Date.Checked Then
                'do date or time
                DatePosColor = System.Drawing.Color.Black
                ' A fixed date and time keeps the preview identical between refreshes, whatever
                ' the clock says.
                DateVal = New Date(2002, 5, 22, 7, 32, 15)


                LabelNC13.Visible = True
                SampleNumberLabel.Visible = True
                LabelNC15.Visible = True
                SamplePositiveLabel.Visible = True
                LabelNC16.Visible = False
                SampleNegativeLabel.Visible = False
                LabelNC19.Visible = False
                SampleZeroLabel.Visible = False

                LabelNC15.Text = StringTable2.GetText(172001)
                ' Only the first two rows stay visible for dates, so the text sample takes the
                ' third row's place.
                LabelNC6.Top = LabelNC16.Top
                SampleTextLabel.Top = LabelNC6.Top
                SampleNumberLabel.Text = Format(DateVal, StringTable2.GetText(171794))


                ' Categories 1 to 3 reuse the pattern already shown in FormatNewLabel, and 4 takes
                ' the custom text box. Category 0 uses the same table entry as the text format.
                Select Case FormatCategoryListBox.SelectedIndex
                    Case 0
                        'Alpha
                        fmtSTR = StringTable2.GetText(24269)
                        SamplePositiveLabel.Text = Format(DateVal, StringTable2.GetText(171782))
                    Case 1
                        'Short Date
                        fmtSTR = FormatNewLabel.Text
                    Case 2
                        'Medium
                        fmtSTR = FormatNewLabel.Text
                    Case 3
                        'Long
                        fmtSTR = FormatNewLabel.Text
                    Case 4
                        'Special
                        fmtSTR = FormatCustomTextBox.Text
                End Select

                Dim FormatDateTime As ValueModule.DateFormatStyle
                Dim PosDateString As String
                ' Date format strings are parsed by ExportHelpers into a DateFormatStyle. The date
                ' overload of ResolveConditionalFormat then returns the colour and pattern for the
                ' sample date.
                Call ExportHelpers.ParseConditions(fmtSTR, FormatDateTime)
                Call SpreadHelpers.ResolveConditionalFormat(DateVal, DatePosColor, PosDateString, FormatDateTime)
                ' If the resolved pattern equals the Alpha format string, it is replaced with the
                ' pattern that case 0 uses for its sample. Both date paths then show the same
                ' output.
                If PosDateString = StringTable2.GetText(24269) Then
                    PosDateString = StringTable2.GetText(171782)
                End If
                ' This always overwrites the text set in case 0, so the resolved pattern decides
                ' the final sample.
                SamplePositiveLabel.Text = Format(DateVal, PosDateString)

                SamplePositiveLabel.ForeColor = DatePosColor
                SampleTextLabel.ForeColor = FormatDateTime.DefaultColor
            End If
            ' For date categories 1 to 3 this writes back the label's own text. For Text it stores
            ' the table format, and with no radio checked it stores Nothing.
            FormatNewLabel.Text = fmtSTR
        Catch ex As Exception

        End Try
    End Sub


#End Region

End Class
End Namespace
