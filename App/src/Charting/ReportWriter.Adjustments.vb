' Scores each comparable by its weighted distance from the active subject group and orders the
' comparables by that distance or by a supplied order. It then chains a time adjustment and a
' series of feature adjustments onto each sale price, and writes summary prices and distances to
' sheet cells through ExportHelpers. The steps must run in sequence: distances feed the ordering,
' the ordering feeds the adjustment passes, and the final adjusted prices feed the summary.
' RenderReport prints the sheet and then writes a title line and two header cells. Both routines
' work only on the partial class's shared fields, so Comparables, Groups, FeatureRules and
' Adjustments must be filled before ComputeAdjustments runs.
Imports System.Math

Namespace Charting
Friend NotInheritable Partial Class ReportWriter

    ''' <summary>
    ''' The results are left in each comparable, in GroupOrder and in SummaryStats. Slot 1 holds the
    ''' first ranked price, 2 the best-match price, 3 the mean and 4 the distance-weighted mean.
    ''' </summary>
    Private Sub ComputeAdjustments()
        '-------------------------------------------------------------------------------
        '10/4/94
        'THIS ROUTINE FINDS THE SMALLEST SALE ADJUSTMENT SIMILARTY DISTANCE
        '-------------------------------------------------------------------------------
        Dim SimV As Double
        ' Holds whatever the distance cell shows when that value is not the raw Euclidean
        ' distance.
        Dim Temp1 As Double
        '-------------------------------------------------------------------------------
        'Calc "weighted" similarity distance between each comp and the subject
        '-------------------------------------------------------------------------------
        If ClampedCount > RecordCount Then
            ClampedCount = RecordCount
        End If
        ' In mode 0 the comps are ranked by distance and EndIndex is capped at RecordCount. In
        ' other modes the comps counted in the mean become the SourceCount supplied ones.
        If AdjustmentMode = 0 Then
            'this ensures the no. of comps considered be based on smaller small Samp
            If EndIndex > RecordCount Then
                EndIndex = RecordCount
            End If
        Else
            EndIndex = SourceCount
            IncludedCount = SourceCount
        End If

        ' These arrays are sized RecordCount and filled from index 1, so slot 0 goes unused.
        ReDim EuclideanDistances(RecordCount)
        ReDim MinkowskiDistances(RecordCount)
        ReDim SummaryStats(4)

        For CurrentIndex = 1 To RecordCount
            With Comparables(CurrentIndex)
                ' The totals below accumulate, so they are zeroed first, or a repeated call would
                ' add onto the old values.
                .AbsDollarAdj = 0                       'clear it
                .DistanceEucl = 0
                .DistanceMink = 0
                ' The ReDim has no Preserve, so old adjustments are discarded. Slot 0 takes the
                ' time adjustment and slots 1 to AdjustmentSlots take the feature adjustments.
                ReDim .SalePriceAdj(0 To AdjustmentSlots)
                ReDim .Adj(0 To AdjustmentSlots)
                For ColumnIndex = 1 To DateColumnIndex
                    ' A weight of zero or less falls back to 1 so the division below stays
                    ' defined; a larger weight shrinks that column's difference.
                    If FeatureRules(ColumnIndex).SimWt > 0 Then
                        SimV = FeatureRules(ColumnIndex).SimWt
                    Else
                        SimV = 1
                    End If
                    ' With dates shown, the date column is measured against OaDate instead of the
                    ' group's own date value.
                    If ShowDates <> 0 Then
                        'compute base on Comp 1 or Mean X (nlsX0)
                        If ColumnIndex = DateColumnIndex Then
                            Difference = (.XSim(ColumnIndex) - OaDate) / SimV
                        Else
                            Difference = (.XSim(ColumnIndex) - Groups(ActiveLabelIndex).XSim(ColumnIndex)) / SimV
                        End If
                    Else
                        Difference = (.XSim(ColumnIndex) - Groups(ActiveLabelIndex).XSim(ColumnIndex)) / SimV
                    End If
                    ' Adds the squared scaled difference times the column importance over
                    ' DistanceDivisor; the square root is taken after the loop. Example: scaled
                    ' differences 3 and 4, importance 1, divisor 1 give a sum of 25 and a distance
                    ' of 5.
                    .DistanceEucl = .DistanceEucl + (Difference * Difference) * FeatureRules(ColumnIndex).SimImp / DistanceDivisor
                    '.DistanceMink is based on absolute
                    If Groups(ActiveLabelIndex).XSim(ColumnIndex) > 0 Then
                        SimV = Groups(ActiveLabelIndex).XSim(ColumnIndex)
                    Else
                        SimV = 1                        'Avoids division by zero
                    End If
                    Difference = Abs(.XSim(ColumnIndex) - Groups(ActiveLabelIndex).XSim(ColumnIndex)) / SimV
                    .DistanceMink = .DistanceMink + Difference * FeatureRules(ColumnIndex).SimImp / DistanceDivisor
                Next ColumnIndex
                .DistanceEucl = Sqrt(.DistanceEucl)
                EuclideanDistances(CurrentIndex) = .DistanceEucl
                MinkowskiDistances(CurrentIndex) = .DistanceMink
                ' RoundingMode is also passed on as the cell precision, so zero suppresses the
                ' write.
                If RoundingMode > 0 Then

                    ' Method 0 shows the Euclidean distance and method 1 shows the Minkowski sum
                    ' times 100. Any other method shows a percentage similarity to BaseValue,
                    ' skipped when BaseValue is not positive; for example, BaseValue 10 and
                    ' distance 2 give 80.
                    Select Case DistanceMethod
                        Case 0
                            Call ExportHelpers.SetCellValue(.DistanceEucl, .Row, RoundingMode)
                        Case 1
                            Temp1 = 100 * .DistanceMink
                            Call ExportHelpers.SetCellValue(Temp1, .Row, RoundingMode)
                        Case Else
                            If BaseValue > 0 Then
                                Temp1 = (BaseValue - .DistanceEucl) / BaseValue * 100
                                Call ExportHelpers.SetCellValue(Temp1, .Row, RoundingMode)
                            End If
                    End Select


                End If
            End With
        Next CurrentIndex
        'order the comps by the smallest distance
        ReDim GroupOrder(RecordCount)
        ' GroupOrder maps rank position to comparable index. Methods 0 and 2 sort by the Euclidean
        ' array and method 1 by the Minkowski array.
        If AdjustmentMode = 0 Then
            If DistanceMethod = 0 Or DistanceMethod = 2 Then
                'smallest of Euclidean distances
                Call RankUtilities.SortIndices2(RecordCount, EuclideanDistances, GroupOrder)
            Else
                'smallest of the Minkowsky distances
                Call RankUtilities.SortIndices2(RecordCount, MinkowskiDistances, GroupOrder)
            End If
        Else
            'AdjustmentMode = 1 or 2
            If AdjustmentMode = 2 Then
                'order the comps by their order labels
                For CurrentIndex = 1 To SourceCount
                    ' Position ColumnIndex takes the comp whose label equals
                    ' OrderLabels(ColumnIndex). If several comps match, the last one wins; if none
                    ' does, that slot stays 0.
                    For ColumnIndex = 1 To LabelLimit
                        If Comparables(OriginalIndices(CurrentIndex)).OrderLabel = OrderLabels(ColumnIndex) Then
                            GroupOrder(ColumnIndex) = OriginalIndices(CurrentIndex)
                        End If
                    Next ColumnIndex
                Next CurrentIndex
            Else
                'AdjustmentMode = 1 keeps the original order
                For CurrentIndex = 1 To SourceCount
                    GroupOrder(CurrentIndex) = OriginalIndices(CurrentIndex)
                Next CurrentIndex
            End If
            ' Extra comps are appended after the SourceCount ordered ones.
            If ExtraCount > 0 Then
                For CurrentIndex = 1 To ExtraCount
                    GroupOrder(CurrentIndex + SourceCount) = ExtraIndices(CurrentIndex)
                Next CurrentIndex
            End If
        End If
        '-------------------------------------------------------------------------------
        'reorder the comps with the smallest sale price adjustment distances first
        '-------------------------------------------------------------------------------
        For AdjustmentPass = 0 To AdjustmentSlots
            ' Passes must run in ascending order because each feature pass builds on the previous
            ' pass's adjusted price, starting from the time-adjusted price of pass 0.
            Select Case AdjustmentPass
                Case 0
                    'calculate the elapsed time difference in months
                    For CurrentIndex = 1 To RecordCount
                        With Comparables(GroupOrder(CurrentIndex))
                            ' The time adjustment applies only when both dates are nonzero.
                            ' Dividing by 30.4375 (365.25/12) turns days into months. Example:
                            ' -60.875 days is -2 months, and with CompletionRatio 0.01 a 100000
                            ' sale becomes 102000, an Adj of 2000.
                            If .Days <> 0 And OaDate <> 0 Then
                                'calc the time adjustment
                                TimeFraction = (.Days - OaDate) / 30.4375
                                .SalePriceAdj(0) = .SalePrice * (1 - TimeFraction * CompletionRatio)
                                .Adj(0) = .SalePriceAdj(0) - .SalePrice
                                .AbsDollarAdj = .AbsDollarAdj + Abs(.Adj(0))
                            Else
                                .SalePriceAdj(0) = .SalePrice
                                .Adj(0) = 0
                            End If
                        End With
                    Next CurrentIndex
                Case Else
                    For CurrentIndex = 1 To RecordCount
                        With Comparables(GroupOrder(CurrentIndex))
                            'compute SalePriceAdj, Adj and .AbsDollarAdj
                            XDifference = Groups(ActiveLabelIndex).X(AdjustmentPass) - .X(AdjustmentPass)
                            ' Type 0 adds aConst dollars per unit of subject-minus-comp
                            ' difference. Otherwise aConst is a percent per unit applied to the
                            ' prior adjusted price; for example, 5 with a difference of 2 adds
                            ' 10%.
                            If Adjustments(AdjustmentPass).AdjType = 0 Then
                                'dollar adjustments
                                .Adj(AdjustmentPass) = Adjustments(AdjustmentPass).aConst * XDifference
                            Else
                                'percentage adjustment
                                PercentAdjustment = Adjustments(AdjustmentPass).aConst / 100 * XDifference
                                .Adj(AdjustmentPass) = PercentAdjustment * .SalePriceAdj(AdjustmentPass - 1)
                            End If
                            .SalePriceAdj(AdjustmentPass) = .SalePriceAdj(AdjustmentPass - 1) + .Adj(AdjustmentPass)
                            ' Absolute values are summed so that adjustments of opposite sign do
                            ' not cancel in the measure of how far a comp was moved.
                            .AbsDollarAdj = .AbsDollarAdj + Abs(.Adj(AdjustmentPass))
                        End With
                    Next CurrentIndex
            End Select
        Next AdjustmentPass
        '-------------------------------------------------------------------------------
        'find the comp with the smallest absdolladJ FOR SALE PRICE ADJUSTMENT
        '-------------------------------------------------------------------------------
        SummaryStats(1) = Comparables(GroupOrder(1)).SalePriceAdj(AdjustmentSlots)
        ' BestMatchIndex is a rank position into GroupOrder, not a comparable index. Because the
        ' test below is a strict <, ties keep the earlier rank.
        BestMatchIndex = 1  'row pointer for smallest P
        MinAbsDollarAdj = Comparables(GroupOrder(1)).AbsDollarAdj
        ' SummaryStats(3) and (4) need no reset, since the ReDim at the top zeroed them.
        WeightSum = 0
        SumWeighted = 0
        For CurrentIndex = 1 To RecordCount
            If PrecisionA > 0 Then
                ExportHelpers.SetCellValue(Comparables(GroupOrder(CurrentIndex)).SalePriceAdj(AdjustmentSlots), Comparables(GroupOrder(CurrentIndex)).Row, PrecisionA)
            End If
            'test for minimum absdolladj
            If Comparables(GroupOrder(CurrentIndex)).AbsDollarAdj < MinAbsDollarAdj Then
                MinAbsDollarAdj = Comparables(GroupOrder(CurrentIndex)).AbsDollarAdj
                BestMatchIndex = CurrentIndex
            End If
            ' Only the first IncludedCount ranked comps enter the mean and the weighted mean.
            If CurrentIndex <= IncludedCount Then
                If PrecisionB > 0 Then
                    ExportHelpers.SetCellValue(Comparables(GroupOrder(CurrentIndex)).SalePriceAdj(AdjustmentSlots), Comparables(GroupOrder(CurrentIndex)).Row, PrecisionB)
                End If
                SummaryStats(3) = SummaryStats(3) + Comparables(GroupOrder(CurrentIndex)).SalePriceAdj(AdjustmentSlots)
                'normalize and calc composite weights
                If DistanceMethod = 0 Or DistanceMethod = 2 Then
                    'NOTE:weight = 1-DistanceEucl/ScaleDistance
                    Difference = (ScaleDistance - Comparables(GroupOrder(CurrentIndex)).DistanceEucl) / ScaleDistance * 100
                Else
                    'NOTE:weight = 1-DistanceMink/ScaleDistance
                    Difference = (ScaleDistance - Comparables(GroupOrder(CurrentIndex)).DistanceMink) / ScaleDistance * 100
                End If
                If Difference < 0 Then
                    Difference = 0
                End If
                WeightSum = WeightSum + Difference
                SummaryStats(4) = SummaryStats(4) + Difference * Comparables(GroupOrder(CurrentIndex)).SalePriceAdj(AdjustmentSlots)
            End If
        Next CurrentIndex
        '-------------------------------------------------------------------------------
        'SummaryStats(2)=Best comp adjusted sale price
        SummaryStats(2) = Comparables(GroupOrder(BestMatchIndex)).SalePriceAdj(AdjustmentSlots)
        SummaryStats(3) = SummaryStats(3) / IncludedCount
        ' The division is done only when some weight is positive, which avoids dividing by zero.
        If WeightSum > 0 Then
            SummaryStats(4) = SummaryStats(4) / WeightSum   'Composite weighted mean
        End If
        If PrecisionSummary > 0 Then
            ' SummaryIndex picks the value written to the group's row: 0 gives the first ranked
            ' price, 1 the best match, 2 the mean and 3 the weighted mean.
            ExportHelpers.SetCellValue(SummaryStats(SummaryIndex + 1), Groups(ActiveLabelIndex).Row, PrecisionSummary)
        End If
    End Sub

    ''' <summary>
    ''' Prints the sheet with Rulers(1) tabs. It then writes a section title, which includes the
    ''' active group's label only when more than one label exists, followed by two header cells
    ''' under Rulers(6) tabs.
    ''' </summary>
    Private Sub RenderReport()
        ReportPrinter.ApplyTabsToSelection(Rulers(1), Sheet)
        Sheet.TitleRuler = Rulers(1)
        ReportSettings.LayoutSettings.ReportStyle = 20
        ReportPrinter.PrintReport(Sheet)
        ReportPrinter.ApplyTabsToSelection(Rulers(1), Sheet)
        ReportPrinter.SetPosition(Sheet, 1, 1)
        If LabelCount > 1 Then
            _sectionTitle = StringTable2.GetText(1180568) & Groups(ActiveLabelIndex).Label(0)
        Else
            _sectionTitle = StringTable2.GetText(688094)
        End If
        ReportPrinter.WriteTitle(_sectionTitle, 0, Sheet)
        ReportPrinter.ApplyTabsToSelection(Rulers(6), Sheet)
        ReportPrinter.SetPosition(Sheet, 1, 1)
        ReportPrinter.Commit(Sheet)
        ReportPrinter.WriteCell(StringTable2.GetText(844646), 0, StringTable2.GetText(844646), 0, Sheet)
        ReportPrinter.WriteCell(StringTable2.GetText(742320), 0, StringTable2.GetText(627899), 0, Sheet)
        ReportPrinter.SetPosition(Sheet, 0, 0)
        ' Flags that the report header has been written.
        Initialized = 1
    End Sub
End Class
End Namespace
