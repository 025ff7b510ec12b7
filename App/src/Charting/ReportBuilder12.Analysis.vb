' Evaluates a weighted sum of terms for each data row. Each row's values are copied into
' SeriesArray26, ParseTermCodes expands the coded term labels into term values in SeriesArray25,
' and RunAnalysis adds these, weighted by SeriesArray16, to a constant to get a fitted value and a
' residual. These can be written back to output columns. ComputeWeightedSum fills SeriesArray26
' from SeriesArray12 instead and starts its sum from RealOption18. Every method uses the shared
' counter IntOption104, so none of them may be called from inside another's loop over it.
Imports BRAVATRO


Namespace Charting
Partial Friend NotInheritable Class ReportBuilder12

    Private Sub RunAnalysis()

        RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, _messageTexts(20))

        ' Both arrays are indexed by loop position from 1 to _rowCount, not by data row number,
        ' and element 0 is left unused.
        ReDim SeriesArray09(_rowCount)
        ReDim SeriesArray08(_rowCount)

        ' IntOption111 becomes 1 when at least one of the fitted-value, residual or term output
        ' columns is requested.
        If IntOption107 > 0 Or IntOption84 > 0 Or IntOption108 > 0 Then
            IntOption111 = 1
        Else
            IntOption111 = 0
        End If

        For IntOption75 = 1 To _rowCount

            ' Progress is reported every 1000 rows, so 2500 rows give notes at 1000 and 2000 only.
            If IntOption75 Mod 1000 = 0 Then

                AppHelpers.Tick()

                RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, StringTable2.GetText(1174688) & CStr(IntOption75))

            End If

            ' _rowNumbers maps the loop position to the data row that is read and written.
            IntOption34 = _rowNumbers(IntOption75)

            ExportHelpers.ApplyRowValues(IntOption34, _slotCount, ValueArray, ObjectArray02, IntOption33)

            ' The row's values must reach SeriesArray26 before ParseTermCodes runs, because the
            ' parser reads only that array.
            CopyVariableValues()
            ParseTermCodes()

            ' The fitted value is SeriesArray16(0) plus each term value times its weight: a
            ' constant of 2, weights 3 and 0.5, and terms 4 and 10 give 2 + 12 + 5 = 19.
            RealOption10 = SeriesArray16(0)

            For IntOption104 = 1 To IntOption72
                RealOption10 += SeriesArray25(IntOption104) * SeriesArray16(IntOption104)
            Next

            SeriesArray08(IntOption75) = RealOption10

            If IntOption107 > 0 Then ExportHelpers.SetCellValue(RealOption10, IntOption34, IntOption107)

            ' The value -1.7E+308 marks a missing dependent value; the residual keeps that marker
            ' and nothing is written to the residual column.
            If _dependentValues(IntOption75) <> -1.7E+308 Then
                SeriesArray09(IntOption75) = _dependentValues(IntOption75) - RealOption10
                If IntOption108 > 0 Then ExportHelpers.SetCellValue(SeriesArray09(IntOption75), IntOption34, IntOption108)
            Else
                SeriesArray09(IntOption75) = -1.7E+308
            End If

            If IntOption84 > 0 Then

                IntOption38 = 0

                For IntOption104 = 1 To IntOption72

                    ' Only terms with Assignments above -1 whose label passes both text tests get
                    ' an output column. IntOption38 numbers them in order, and writing stops once
                    ' IntOption84 columns are used. The same test is repeated after the loop so
                    ' that the names line up with these columns.
                    If Assignments(IntOption104) > -1 And Left(Labels(IntOption104), 1) <> StringTable2.GetText(413408) And Right(Labels(IntOption104), 3) <> StringTable2.GetText(5766) Then

                        IntOption38 += 1

                        If IntOption38 <= IntOption84 Then
                            ExportHelpers.SetCellValue(SeriesArray25(IntOption104), IntOption34, IntArray04(IntOption38))
                        End If
                    End If
                Next
            End If

        Next

        AppHelpers.Tick()

        If IntOption84 > 0 Then

            IntOption38 = 0

            For IntOption104 = 1 To IntOption72
                If Assignments(IntOption104) > -1 And Left(Labels(IntOption104), 1) <> StringTable2.GetText(413408) And Right(Labels(IntOption104), 3) <> StringTable2.GetText(5766) Then

                    IntOption38 += 1

                    If IntOption38 <= IntOption84 Then
                        ' The label digits at positions 1 and 3 are variable indexes, and adding
                        ' 64 turns 1 into A and 2 into B, so the label 1221 becomes A2B1.
                        TextOption16 = Chr(Val(Mid(Labels(IntOption104), 1, 1)) + 64.0)
                        TextOption15 = Chr(Val(Mid(Labels(IntOption104), 3, 1)) + 64.0)

                        TextOption17 = Labels(IntOption104)
                        Mid(TextOption17, 1, 1) = TextOption16
                        ' The third character is left as it is when the label ends with that
                        ' two-character text.
                        If Right(Labels(IntOption104), 2) <> StringTable2.GetText(1174652) Then Mid(TextOption17, 3, 1) = TextOption15

                        VariableInfoValue.Name = TextOption17

                        ExportHelpers.WriteVariableField(ImportSettings.VariableField.Column2, IntArray04(IntOption38), VariableInfoValue)
                    End If
                End If
            Next
        End If

    End Sub

    Private Sub ComputeWeightedSum()

        ' The packed values in SeriesArray12 are scattered into variable slots through IntArray12,
        ' the same mapping that ParseTermCodes reads.
        For IntOption104 = 1 To _size
            SeriesArray26(IntArray12(IntOption104)) = SeriesArray12(IntOption104)
        Next

        ParseTermCodes()

        RealOption13 = RealOption18

        ' IntOption15 is set when any single product exceeds 1E+30 in magnitude; the sum is then
        ' replaced by 1E+35.
        IntOption15 = 0

        ' The first _listedCount terms are left out here; they are copied as they are, not built
        ' from codes.
        For IntOption104 = 1 + _listedCount To IntOption72

            If Assignments(IntOption104) > -1 Then

                RealOption09 = SeriesArray25(IntOption104) * SeriesArray16(IntOption104)
                If Math.Abs(RealOption09) > 1.0E+30 Then IntOption15 = 1
                RealOption13 += RealOption09

            End If

        Next


        ' The negation comes after the overflow replacement, so an overflow with IntOption101 = 1
        ' yields -1E+35.
        If IntOption15 <> 0 Then RealOption13 = 1.0E+35
        If IntOption101 = 1 Then RealOption13 = -RealOption13

    End Sub


    Private Sub CopyVariableValues()

        ' The listed variables are copied first, then each variable named in IntArray12; both copy
        ' the same slot from ObjectArray02 into SeriesArray26.
        If _listedCount > 0 Then
            For IntOption104 = 1 To _listedCount
                SeriesArray26(_listedVars(IntOption104)) = ObjectArray02(_listedVars(IntOption104))
            Next
        End If

        For IntOption104 = 1 To _size
            SeriesArray26(IntArray12(IntOption104)) = ObjectArray02(IntArray12(IntOption104))
        Next

    End Sub

    Private Sub ParseTermCodes()

        IntOption47 = 0

        ' The first _listedCount terms are the raw values of the listed variables, in list order.
        If _listedCount > 0 Then
            For IntOption104 = 1 To _listedCount
                IntOption47 += 1
                SeriesArray25(IntOption47) = SeriesArray26(_listedVars(IntOption104))
            Next
        End If

        Do
            IntOption47 = IntOption47 + 1
            ' Each later label is read as four one-digit fields: first variable index, its power,
            ' second variable index, its power. Val gives 0 for a non-digit, and a second index of
            ' 0 means a one-variable term. For example, 1221 gives x1^2 * x2, where xk =
            ' SeriesArray26(IntArray12(k)), and a power of 0 leaves a factor of 1.
            IntOption71 = Val(Mid(Labels(IntOption47), 1, 1))
            IntOption70 = Val(Mid(Labels(IntOption47), 2, 1))
            IntOption69 = Val(Mid(Labels(IntOption47), 3, 1))
            IntOption68 = Val(Mid(Labels(IntOption47), 4, 1))

            If IntOption69 > 0 Then

                RealOption08 = SeriesArray26(IntArray12(IntOption71))
                RealOption07 = SeriesArray26(IntArray12(IntOption69))

                SeriesArray25(IntOption47) = 1.0#

                For IntOption104 = 1 To IntOption70
                    SeriesArray25(IntOption47) = SeriesArray25(IntOption47) * RealOption08
                Next

                For IntOption104 = 1 To IntOption68
                    SeriesArray25(IntOption47) = SeriesArray25(IntOption47) * RealOption07
                Next
            Else

                RealOption08 = SeriesArray26(IntArray12(IntOption71))

                SeriesArray25(IntOption47) = 1.0#

                For IntOption104 = 1 To IntOption70
                    SeriesArray25(IntOption47) = SeriesArray25(IntOption47) * RealOption08
                Next

            End If

        Loop Until IntOption47 >= IntOption72

    End Sub

End Class
End Namespace
