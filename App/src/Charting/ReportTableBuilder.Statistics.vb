' Reads the qualifying rows into a two-level sign table and derives effect estimates from it.
' LoadData keeps each row that passes the row filter and records its response. For each kept row
' it gives every factor -1 or +1, depending on which of that factor's distinct values the row
' holds, and stores the distinct values in ObjectGrid. CheckSignPatterns relies on that grid: it
' rejects any factor without exactly two values, flips sign columns to match the ordered value
' pair, then releases ObjectGrid. ComputeStatistics uses the finished sign matrix and Responses to
' produce half means, effects, the grand mean and, with replicates, a residual error mean square.
Namespace Charting
Partial Friend NotInheritable Class ReportTableBuilder


    ''' <summary>
    ''' The arrays are filled from index 1. The grand mean and half means divide by _sampleCount, so
    ''' at least one row must have been kept.
    ''' </summary>
    Private Sub ComputeStatistics()

        ReDim EffectEstimates(ItemCount)
        ReDim MinusMeans(ItemCount)
        ReDim PlusMeans(ItemCount)

        GrandMean = 0
        ResponseSumSquares = 0

        ' ResponseSumSquares collects the sum of squared responses and GrandMean their sum, which becomes the
        ' grand mean further down.
        For LastRank = 1 To _sampleCount

            ResponseSumSquares = ResponseSumSquares + (Responses(LastRank) * Responses(LastRank))
            GrandMean = GrandMean + Responses(LastRank)

            ' For each item, this sample's sign is the product of the signs in the factor columns
            ' named by the item's letters. MaxRank carries that product, starting at +1.
            For FirstRank = 1 To ItemCount
                MaxRank = 1
                MinRank = Len(Descriptions2(FirstRank))

                CandidateWord = ""

                ' Only the characters before the first separator text count as factor letters; the
                ' rest of the description is ignored.
                For _charIndex = 1 To MinRank
                    GroupLabel = Mid(Descriptions2(FirstRank), _charIndex, 1)
                    If GroupLabel = StringTable2.GetText(181242) Then

                        Exit For
                    End If
                    CandidateWord = CandidateWord & GroupLabel
                Next _charIndex

                MinRank = Len(CandidateWord)

                For _charIndex = 1 To MinRank

                    ' Letters map to sign columns by character code, so A gives 1 and C gives 3.
                    ' For item "AC" and a row with -1 and +1 in those columns, MaxRank flips once
                    ' and the response goes to the minus side.
                    CurrentRank = Asc(Mid(CandidateWord, _charIndex, 1)) - 64
                    If _signMatrix(LastRank, CurrentRank) = -1 Then
                        MaxRank = -MaxRank
                    End If
                Next _charIndex


                If MaxRank = 1 Then

                    PlusMeans(FirstRank) = PlusMeans(FirstRank) + Responses(LastRank)
                Else

                    MinusMeans(FirstRank) = MinusMeans(FirstRank) + Responses(LastRank)
                End If
            Next FirstRank
        Next LastRank

        ' Starting at the most negative Double lets the first absolute half mean replace it. If
        ' ItemCount is 0, it keeps this value.
        LargestHalfMean = 1.7E+308 * -1

        GrandMean = GrandMean / _sampleCount


        For FirstRank = 1 To ItemCount


            ' Dividing the side's sum by _sampleCount and doubling it gives that side's mean when
            ' exactly half the samples fall on it. With 8 samples and a plus-side sum of 40, this
            ' gives 10.
            MinusMeans(FirstRank) = (MinusMeans(FirstRank) / _sampleCount) * 2
            PlusMeans(FirstRank) = (PlusMeans(FirstRank) / _sampleCount) * 2
            EffectEstimates(FirstRank) = PlusMeans(FirstRank) - MinusMeans(FirstRank)

            ' LargestHalfMean ends as the largest absolute half mean over both sides of every
            ' item.
            If System.Math.Abs(MinusMeans(FirstRank)) > LargestHalfMean Then
                LargestHalfMean = System.Math.Abs(MinusMeans(FirstRank))
            End If
            If System.Math.Abs(PlusMeans(FirstRank)) > LargestHalfMean Then
                LargestHalfMean = System.Math.Abs(PlusMeans(FirstRank))
            End If

        Next FirstRank

        ErrorMeanSquare = 0

        If ReplicateCount > 1 Then

            ResidualSS = 0
            ReDim RawValues(_sampleCount)

            For LastRank = 1 To _sampleCount

                ' Calls the progress tick once every 20 samples.
                If (LastRank Mod 20) = 0 Then
                    AppHelpers.Tick()
                End If

                ' The residual is the response minus the grand mean and minus half of each effect,
                ' taken with this sample's sign for that item.
                ResidualValue = Responses(LastRank) - GrandMean
                For FirstRank = 1 To ItemCount
                    ' Starting at 2 makes MaxRank a signed divisor of 2: an effect of 4 with sign
                    ' product -1 gives 4 / -2, so 2 is added back. These signs come from the whole
                    ' of ColumnNames, with no separator cut.
                    MaxRank = 2
                    MinRank = Len(ColumnNames(FirstRank))
                    For _charIndex = 1 To MinRank
                        CurrentRank = Asc(Mid(ColumnNames(FirstRank), _charIndex, 1)) - 64
                        If _signMatrix(LastRank, CurrentRank) = -1 Then MaxRank = -MaxRank

                    Next _charIndex

                    ResidualValue = ResidualValue - EffectEstimates(FirstRank) / MaxRank
                Next FirstRank

                ' RawValues keeps each sample's residual.
                RawValues(LastRank) = ResidualValue
                ResidualSS = ResidualSS + (ResidualValue * ResidualValue)
            Next LastRank

            ' Example: a squared-residual sum of 12, ItemCount 3 and ReplicateCount 2 gives 12 / 4 / 1
            ' = 3. The ReplicateCount > 1 guard keeps the last divisor from being zero.
            ErrorMeanSquare = ResidualSS / (ItemCount + 1) / (ReplicateCount - 1)
        End If

    End Sub


    ''' <summary>
    ''' The arrays are sized to StartColumn, the number of rows scanned, so they have room even if
    ''' every row is kept. Scratch is a single-slot placeholder when Horizon is zero or less.
    ''' </summary>
    Private Sub LoadData()
        ReDim Responses(StartColumn)
        ReDim Frequencies(StartColumn)
        If Horizon > 0 Then
            ReDim Scratch(StartColumn)
        Else
            ReDim Scratch(1)
        End If

        ReDim Starts(FactorCount)
        ReDim _signMatrix(StartColumn, FactorCount)
        ReDim ObjectGrid(StartColumn, FactorCount)
        _sampleCount = 0
        ReDim Cells(ReportSettings.SortColumnIndex)
        LastRank = 0
        For Depth = 1 To StartColumn

            If Depth Mod 20 = 0 Then AppHelpers.Tick()

            ' A row that TryAdvance does not accept gets Height 1 and is skipped. Otherwise
            ' ApplyRowValues fills Cells and sets Height, and only a Height of 0 keeps the row.
            If ConditionChecker.TryAdvance(Depth) Then
                ExportHelpers.ApplyRowValues(Depth, LayoutIndex, DataValues, Cells, Height)
            Else
                Height = 1
            End If
            If Height = 0 Then

                _sampleCount = _sampleCount + 1

                ' Frequencies maps each sample number back to its row number.
                Frequencies(_sampleCount) = Depth

                LastRank = _sampleCount

                If Horizon > 0 Then
                    Scratch(_sampleCount) = Cells(Horizon)
                End If

                Responses(_sampleCount) = CDbl(Cells(LabelIndex))

                ' The Scatter extremes are only widened here, never reset.
                If Responses(_sampleCount) < Scatter.GrandMin Then
                    Scatter.GrandMin = Responses(_sampleCount)
                End If

                If Responses(_sampleCount) > Scatter.GrandMax Then
                    Scatter.GrandMax = Responses(_sampleCount)
                End If


                For _charIndex = 1 To FactorCount

                    ' Each factor's value is matched against the distinct values already seen for
                    ' it. The first distinct value gets -1 and every later one +1.
                    _currentValue = Cells(DataValues(_charIndex).VarNo)
                    Width = Starts(_charIndex)

                    If Width > 0 Then

                        Stride = 0

                        For CurrentRank = 1 To Width

                            If _currentValue = ObjectGrid(CurrentRank, _charIndex) Then
                                Stride = 1
                                If CurrentRank = 1 Then
                                    _signMatrix(LastRank, _charIndex) = -1
                                Else
                                    _signMatrix(LastRank, _charIndex) = 1
                                End If
                                ' Setting the loop variable to Width ends the search after a
                                ' match.
                                CurrentRank = Width
                            End If
                        Next CurrentRank

                        ' An unmatched value is appended as a new level, so a factor with three
                        ' values ends with Starts of 3, which CheckSignPatterns rejects.
                        If Stride = 0 Then
                            Width = Width + 1
                            ObjectGrid(Width, _charIndex) = _currentValue
                            Starts(_charIndex) = Width
                            _signMatrix(LastRank, _charIndex) = 1
                        End If

                    Else

                        ' The first kept row starts the factor's level list.
                        Starts(_charIndex) = 1
                        ObjectGrid(1, _charIndex) = _currentValue
                        _signMatrix(LastRank, _charIndex) = -1
                    End If

                Next _charIndex


            End If
        Next Depth
    End Sub

    Private Sub CheckSignPatterns()
        ' Group becomes the level count of the first factor that lacks exactly two values. It
        ' stays 2 when every factor has two, or when FactorCount is 0.
        Group = 2
        For _charIndex = 1 To FactorCount
            If Starts(_charIndex) = 2 Then
            Else
                Group = Starts(_charIndex)
                Exit For
            End If
        Next _charIndex

        If Group <> 2 Then
            ' Exits with the message before any sign is changed.
            _errorMessage = StringTable2.GetText(909432) & Group
            Exit Sub
        End If
        ReDim SecondaryGrid(FactorCount, 2)
        For _charIndex = 1 To FactorCount

            ' If the first-seen value is larger, the column is negated so -1 marks the smaller
            ' value. Entries that are neither -1 nor 1 stay as they are, and SecondaryGrid gets
            ' the pair in low, high order.
            If ObjectGrid(1, _charIndex) > ObjectGrid(2, _charIndex) Then
                For LastRank = 1 To StartColumn
                    If _signMatrix(LastRank, _charIndex) = -1 Then
                        _signMatrix(LastRank, _charIndex) = 1
                    Else
                        If _signMatrix(LastRank, _charIndex) = 1 Then _signMatrix(LastRank, _charIndex) = -1
                    End If
                Next LastRank
                SecondaryGrid(_charIndex, 1) = ObjectGrid(2, _charIndex)
                SecondaryGrid(_charIndex, 2) = ObjectGrid(1, _charIndex)
            Else
                SecondaryGrid(_charIndex, 1) = ObjectGrid(1, _charIndex)
                SecondaryGrid(_charIndex, 2) = ObjectGrid(2, _charIndex)
            End If

            ' After ApplyOrderToRow is given the pair, a larger value in slot 1 negates the column
            ' once more, so -1 stays tied to slot 1's value.
            Call StorageHelper.ApplyOrderToRow(_charIndex, 2, SecondaryGrid, ColumnFactors(_charIndex).Var)
            If SecondaryGrid(_charIndex, 1) > SecondaryGrid(_charIndex, 2) Then
                For LastRank = 1 To StartColumn
                    If _signMatrix(LastRank, _charIndex) = -1 Then
                        _signMatrix(LastRank, _charIndex) = 1
                    Else
                        If _signMatrix(LastRank, _charIndex) = 1 Then _signMatrix(LastRank, _charIndex) = -1
                    End If
                Next LastRank
            End If
        Next _charIndex
        ' Any later use of the distinct values needs LoadData to run again.
        ObjectGrid = Nothing
    End Sub

End Class
End Namespace
