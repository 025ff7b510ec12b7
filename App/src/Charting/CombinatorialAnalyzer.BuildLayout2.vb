' Fits a series of models with terms of up to three letters and fills four parallel arrays,
' LineWidths, Positions, Words and Costs, one row per model or term. The first pass fits the base
' model and the full model of each order from 1 to MaxOrder. The second pass drops each term from
' its order's full model and stores the change in the statistics. The third pass fits each term
' row again to set its LineWidths. Every Calculate or UpdateNotesPanel call is followed by a check
' of _errorMessage, and a non-empty message leaves the method early with Completed2 still unset.
Namespace Charting
    Partial Friend NotInheritable Class CombinatorialAnalyzer

        Private Sub BuildLayout2()
            Phase = 1
            ' MaxOrder is the smaller of InputSize and 3, so with two inputs only orders 0 to 2
            ' are fitted.
            If InputSize < 3 Then
                MaxOrder = InputSize
            Else
                MaxOrder = 3
            End If

            Dim combinationCounts(MaxOrder) As Integer
            ' There is one row for each order from 0 to MaxOrder plus one row per term. For
            ' example, with MaxOrder 3 and per-order counts 4, 6 and 4, TotalCount is 4+4+6+4 =
            ' 18.
            TotalCount = MaxOrder + 1
            For Column = 1 To MaxOrder
                ' The loop relies on this call to set combinationCounts(Column) through its third
                ' argument, since nothing else writes to that array.
                CountCombinations(InputSize, Column, combinationCounts(Column))
                TotalCount = TotalCount + combinationCounts(Column)
            Next Column

            ReDim LineWidths(TotalCount)
            ReDim Positions(TotalCount)
            ReDim Words(TotalCount)
            ReDim Costs(TotalCount)
            PendingCount = 0
            OutputIndex = 0
            ' Rows 1 to MaxOrder+1 hold the base model and the full model of each order, so order
            ' k lands at index k+1. The later passes read these rows back at that offset.
            For ColumnIndex = 0 To MaxOrder
                ' Chr(ColumnIndex + 48) is the digit character for the order, so order 2 gives
                ' "2". For order 0 this value is replaced by the base model text.
                Combined = Chr(ColumnIndex + 48) & _messages(52)
                If (ColumnIndex = 0) Then
                    Combined = StringTable2.GetText(50052)
                    ' Only the base fit runs PrepareBaseModel and BuildLevelTable; the higher
                    ' orders go straight to Calculate.
                    PrepareBaseModel()
                    If Len(_errorMessage) > 0 Then Exit Sub
                    BuildLevelTable()
                Else
                    Calculate()
                    If Len(_errorMessage) > 0 Then Exit Sub
                End If
                OutputIndex = OutputIndex + 1
                UpdateNotesPanel()
                If Len(_errorMessage) > 0 Then Exit Sub
                LineWidths(OutputIndex) = PearsonStats(0)
                Costs(OutputIndex) = LikelihoodRatioStats(0)
                Positions(OutputIndex) = Counts(0)
                Words(OutputIndex) = Labels(0)
            Next ColumnIndex

            For BlockIndex = 1 To MaxOrder
                If ((BlockIndex Mod 8) = 0) Then AppHelpers.Tick()
                For ColumnIndex = 1 To combinationCounts(BlockIndex)
                    ' Words(BlockIndex + 1) is the label of this order's full model. Terms are
                    ' read from it in slots of BlockIndex+1 characters each: the term's letters
                    ' plus one following character. For example, order 2, term 3 reads characters
                    ' 7 to 9.
                    CurrentToken = Words(BlockIndex + 1)
                    Fragment = Mid(CurrentToken, (ColumnIndex - 1) * (BlockIndex + 1) + 1, BlockIndex + 1)
                    ' The slot text is removed at its first match. Any GetText(37146) string left
                    ' at either end is then trimmed from both the reduced model text and the term
                    ' name.
                    MatchPosition = InStr(CurrentToken, Fragment)
                    If MatchPosition > 0 Then
                        Combined = Left(CurrentToken, MatchPosition - 1) & Right(CurrentToken, Len(CurrentToken) - MatchPosition - Len(Fragment) + 1)
                    Else
                        Combined = CurrentToken
                    End If

                    If (Right(Combined, 1) = StringTable2.GetText(37146)) Then Combined = Left(Combined, Len(Combined) - 1)
                    If (Left(Combined, 1) = StringTable2.GetText(37146)) Then Combined = Right(Combined, Len(Combined) - 1)
                    If (Right(Fragment, 1) = StringTable2.GetText(37146)) Then Fragment = Left(Fragment, Len(Fragment) - 1)
                    If (Left(Fragment, 1) = StringTable2.GetText(37146)) Then Fragment = Right(Fragment, Len(Fragment) - 1)

                    Calculate()
                    If Len(_errorMessage) > 0 Then Exit Sub
                    OutputIndex = OutputIndex + 1
                    UpdateNotesPanel()
                    If Len(_errorMessage) > 0 Then Exit Sub
                    Words(OutputIndex) = Fragment
                    ' Costs and Positions record how much the statistics change from the full
                    ' model of this order, stored at index BlockIndex+1, when this term is
                    ' dropped.
                    Costs(OutputIndex) = LikelihoodRatioStats(0) - Costs(BlockIndex + 1)
                    Positions(OutputIndex) = Counts(0) - Positions(BlockIndex + 1)
                Next ColumnIndex
            Next BlockIndex

            ' OutputIndex stays at 0 during the last pass and is set back to LastOutputIndex at
            ' the end.
            LastOutputIndex = OutputIndex
            OutputIndex = 0

            ' Term rows start after the MaxOrder+1 model rows. Each one is fitted again on its own
            ' to set LineWidths.
            For ColumnIndex = MaxOrder + 2 To LastOutputIndex
                If ((ColumnIndex Mod 8) = 0) Then AppHelpers.Tick()
                CurrentToken = Words(ColumnIndex)
                TokenLength = Len(CurrentToken)
                Select Case TokenLength
                    Case 1
                        Combined = CurrentToken
                        Calculate()
                        If Len(_errorMessage) > 0 Then Exit Sub
                        UpdateNotesPanel()
                        If Len(_errorMessage) > 0 Then Exit Sub
                        ' Costs(1) still holds LikelihoodRatioStats(0) from the base fit, so a one-letter term
                        ' is measured against the base.
                        LineWidths(ColumnIndex) = Costs(1) - LikelihoodRatioStats(0)

                    Case 2
                        Combined = CurrentToken
                        Calculate()
                        If Len(_errorMessage) > 0 Then Exit Sub
                        UpdateNotesPanel()
                        If Len(_errorMessage) > 0 Then Exit Sub
                        LastWidth = LikelihoodRatioStats(0)
                        ' A two-letter term is compared with the model that holds its two letters
                        ' as separate terms, joined by the GetText(37146) string.
                        Combined = Left(CurrentToken, 1) & StringTable2.GetText(37146) & Right(CurrentToken, 1)
                        Calculate()
                        If Len(_errorMessage) > 0 Then Exit Sub
                        UpdateNotesPanel()
                        If Len(_errorMessage) > 0 Then Exit Sub
                        LineWidths(ColumnIndex) = LikelihoodRatioStats(0) - LastWidth

                    Case 3
                        Combined = CurrentToken
                        Calculate()
                        If Len(_errorMessage) > 0 Then Exit Sub
                        UpdateNotesPanel()
                        If Len(_errorMessage) > 0 Then Exit Sub
                        LastWidth = LikelihoodRatioStats(0)
                        FirstChar = Left(CurrentToken, 1)
                        SecondChar = Mid(CurrentToken, 2, 1)
                        LastChar = Right(CurrentToken, 1)
                        ' A three-letter term such as ABC is compared with the model made of its
                        ' three pairs AB, AC and BC.
                        Combined = FirstChar & SecondChar & StringTable2.GetText(37146) & FirstChar & LastChar & StringTable2.GetText(37146) & SecondChar & LastChar
                        Calculate()
                        If Len(_errorMessage) > 0 Then Exit Sub
                        UpdateNotesPanel()
                        If Len(_errorMessage) > 0 Then Exit Sub
                        LineWidths(ColumnIndex) = LikelihoodRatioStats(0) - LastWidth
                End Select
            Next ColumnIndex

            ' Completed2 is set only here, after all three passes have finished without error.
            Completed2 = 1
            OutputIndex = LastOutputIndex
        End Sub

    End Class
End Namespace
