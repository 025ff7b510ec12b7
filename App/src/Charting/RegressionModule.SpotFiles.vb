' Builds a list of selected spots, reads one spot file per data row into packed records, and
' accumulates means and a cross-product matrix over those records. The calls must run in order.
' InitializeFileList fills ab.FindPattern and ab.SelectedCount, and ReadSpotFiles uses them to
' fill Spots and the row counts in AL. ComputeRegressionStats and ComputeSpotValues then loop over
' AL.RowLast records and their predictedSums. A spot value of -1.7E+308 marks missing data.
Namespace Charting
Partial Module RegressionModule
    ''' <summary>
    ''' The uppercased, trimmed title selects spots only when it is nonempty, and its mapped spots
    ''' get level 1. The later scan counts every index whose level assignment is above zero, so
    ''' assignments already held in ab also count.
    ''' </summary>
    Public Sub InitializeFileList(ByRef CurrentTitle As String, ByRef ab As TestResultTypes.DataSourceItem, ByRef Vars() As MicroarrayFiles.SpotSet)
        Dim Ib As Int32, Ir As Int32, Jt As Int32
        Dim SortLabels() As String
        Dim Initials(1) As String
        ReDim Vars(0)
        ab.NumberOfLevels = 0
        ReDim Vars(0)
        ab.FileOut = New String(10) {}
        ab.OutVar = New Int32(10) {}
        Initials(1) = UCase(Trim(CurrentTitle))
        If Len(Initials(1)) > 0 Then
            ab.NumberOfLevels += 1
            ab.NumberOfGroups = 1

            With Vars(0)
                ab.FileOut(ab.NumberOfLevels) = StringTable2.GetText(1021024)
                FormatHelpers.AppendSuffix(Initials(1), StringTable2.GetText(313260))
                .NumSpots = LineParser.GetColumnCount(Initials(1), StringTable2.GetText(175664), .spotIdTable)
                RulerReport2.SortString(1, .NumSpots, .spotIdTable)
            End With
            SpotProcessing.ResolveSpotMapping(Vars(0), ab)
            For Ir = 1 To Vars(0).numMapped
                Jt = Vars(0).idx2(Ir)
                ab.M_Analysis_Level_Assign(Jt) = ab.NumberOfLevels
            Next Ir
        End If
        ' FindPattern packs the selected indices into 1..SelectedCount in ascending order. Index
        ' starts as the identity and is then reordered by the spot labels.
        ReDim ab.FindPattern(ab.m)
        ReDim SortLabels(ab.m)
        ReDim ab.Index(ab.m)
        Ib = 0
        For Ir = 1 To ab.m
            If ab.M_Analysis_Level_Assign(Ir) > 0 Then
                Ib += 1
                ab.FindPattern(Ib) = Ir
                ab.Index(Ib) = Ib
                SortLabels(Ib) = ab.spotId(Ir)
            End If
        Next Ir
        ab.SelectedCount = Ib
        If Ib > 0 Then
            Call RankUtilities.OrderMixedStrings(1, ab.SelectedCount, SortLabels, ab.Index)
        End If
        If ab.SelectedCount = 0 Then
            ab.ErrorMessage = StringTable2.GetText(1021037)
        End If
    End Sub
    ''' <summary>
    ''' Rows come from the first factor's column, up to its last filled row. A row is skipped when
    ''' TryAdvance refuses it, its file name is empty, the file does not open, or LoadFileRecord
    ''' reports nonzero.
    ''' </summary>
    Public Sub ReadSpotFiles(ByRef ab As TestResultTypes.DataSourceItem, ByRef AL As TestResultTypes.AnalysisState, ByRef Spots() As MicroarrayFiles.SpotRecord)
        Dim Case1 As Int32, ib As Int32, Jt As Int32
        Dim arrayFile(0) As MicroarrayFiles.MAFileType
        ab.Factors(1).Var.InternalType = BRAVATRO.Enums._InternalType.Text
        Dim MissingPattern As Boolean, No As Int32, LastRow As Int32, Ir As Int32
        Dim JJ() As Double
        LastRow = ExportHelpers.FindLastFilledRow(ab.Factors(1).Var.VarNo, ExportHelpers.GetLastDataRow())
        ReDim Spots(LastRow)
        ReDim JJ(ab.SelectedCount)
        AL.NumberOfRowsX = ab.SelectedCount
        AL.SampleSizeM = ab.SelectedCount

        No = 0
        ReportSettings.TotalWt = 0
        For Ir = 1 To LastRow
            If ConditionChecker.TryAdvance(Ir) Then
                ab.Factors(1).Var.Row = Ir
                With arrayFile(0)
                    .FileIn = ExportHelpers.GetRowValue(ab.Factors(1).Var)
                End With
                If Len(arrayFile(0).FileIn) > 0 Then
                    If FileHelpers.OpenInputFile(arrayFile(0).FileIn) <> 0 Then
                        Call SpotProcessing.LoadFileRecord(arrayFile(0), Case1)
                        If Case1 <> 0 Then Continue For
                        Call SpotProcessing.ProcessRecord(arrayFile(0))
                        MissingPattern = False
                        For Jt = 1 To ab.SelectedCount
                            ib = ab.FindPattern(Jt)
                            JJ(Jt) = arrayFile(0).Spot(ib).X(0)
                            ' One missing spot discards the whole row. JJ is overwritten by the
                            ' next row, so partial values never reach Spots.
                            If JJ(Jt) = -1.7E+308 Then
                                MissingPattern = True
                                Exit For
                            End If
                        Next Jt
                        If MissingPattern = False Then
                            No += 1
                            ' Kept rows are packed. If rows 2 and 4 of 5 are dropped, Spots(1..3)
                            ' hold rows 1, 3 and 5 in obsIndex, which ComputeSpotValues uses to
                            ' write results back.
                            With Spots(No)
                                .obsIndex = Ir
                                .FileName = arrayFile(0).FileIn
                                ReDim .predictedSums(ab.SelectedCount)
                                For Jt = 1 To ab.SelectedCount
                                    .predictedSums(Jt) = JJ(Jt)
                                Next Jt
                            End With
                        End If
                    End If
                End If
            End If
        Next Ir
        AL.RowLast = No
        AL.NumberOfRows = No
        ' Spots was sized for every row and is shrunk to the kept count, keeping its contents.
        ReDim Preserve Spots(No)
    End Sub
    ''' <summary>
    ''' This is a single-pass update: Sum holds the running mean, not a total, and SSCP holds sums
    ''' of cross-products of deviations. When fewer than two rows exist, i returns 1 and mxN, var
    ''' and Avg are left as allocated.
    ''' </summary>
    Public Sub ComputeRegressionStats(ByRef ab As TestResultTypes.DataSourceItem, ByRef AL As TestResultTypes.AnalysisState, _
     ByRef Spots() As MicroarrayFiles.SpotRecord, ByRef i As Int32, ByRef SSCP As Double(,), ByRef XSSCP As Double(,), _
     ByRef ASSCP As Double(,), ByRef mxN() As Double, ByRef var() As Int32, _
     ByRef D1() As Double, ByRef Sum() As Double, ByRef Avg() As Double)
        Dim D As Double, D2 As Double
        Dim Ia As Int32, It As Int32, Ir As Int32
        i = 0
        ASSCP = New Double(AL.NumberOfRowsX, AL.NumberOfRowsX) {}
        XSSCP = New Double(AL.NumberOfRowsX, AL.NumberOfRowsX) {}
        Avg = New Double(AL.NumberOfRowsX) {}
        AL.Finished = 0
        AL.GrandTotal = 0
        ReDim mxN(0), var(0), D1(0)
        SSCP = New Double(AL.NumberOfRowsX, AL.NumberOfRowsX) {}
        ReDim Sum(AL.NumberOfRowsX)
        AL.Level_Count = 0
        AL.Level_SS = -2
        AL.Level_Wt = 0
        AL.Level_Wt2 = 0
        AL.LevelNo = 0
        AL.Level_WtFirst = 1
        For Ia = 1 To AL.RowLast
            AL.Level_mx2 = 0
            AL.Level_WtFirst = 1
            With Spots(Ia)
                AL.Level_Count += 1
                AL.Level_Wt += 1
                ' Each row has weight 1, so Level_Wt is n. With D=(x-mean)/n, adding
                ' (n-1)*D*(y-mean) updates the cross-product sum. For one variable with values 2
                ' and 4, the second row adds 1*(4-2)=2, which equals (2-3)^2+(4-3)^2.
                For It = 1 To AL.NumberOfRowsX
                    If Ia > 1 Then
                        D = (.predictedSums(It) - Sum(It)) / AL.Level_Wt
                        D2 = (AL.Level_Wt - 1) * D
                        For Ir = It To AL.NumberOfRowsX
                            SSCP(Ir, It) = SSCP(Ir, It) + D2 * (.predictedSums(Ir) - Sum(Ir))
                            SSCP(It, Ir) = SSCP(Ir, It)
                        Next Ir
                    Else
                        D = (.predictedSums(It) - Sum(It)) / AL.Level_Wt
                    End If
                    ' A mean moves only after its inner loop, and later columns move later, so
                    ' every product uses the previous means. Moving this line up would mix old and
                    ' new means.
                    Sum(It) = Sum(It) + D
                Next It
            End With
        Next Ia
        AL.Finished = 1
        AL.Level_Sum = AL.Level_Count
        If AL.Level_Count < 2 Then
            i = 1
        Else
            If i <> 1 Then
                mxN(0) = 0
                var(0) = CInt(AL.Level_Count)
                For It = 1 To AL.NumberOfRowsX
                    ' mxN(0) is the sum of the variances, the trace of SSCP/(n-1). In the 2-and-4
                    ' example it is 2.
                    mxN(0) = mxN(0) + SSCP(It, It) / (AL.Level_Count - 1)
                    Avg(It) = Sum(It)
                    For Ir = 1 To AL.NumberOfRowsX
                        ASSCP(It, Ir) = SSCP(It, Ir)
                    Next Ir
                Next It
                ' Avg is reallocated, which drops the means just copied, and ends holding standard
                ' deviations (sqrt 2 in the example). The means remain in Sum.
                Avg = New Double(AL.NumberOfRowsX) {}
                For It = 1 To AL.NumberOfRowsX
                    Avg(It) = System.Math.Sqrt(SSCP(It, It) / (AL.Level_Count - 1))
                Next It
            End If
        End If
        Exit Sub
    End Sub
    ''' <summary>
    ''' Info(1) asks for a number of components, capped at AL.DirtyNumber: asking for 5 with
    ''' DirtyNumber 3 gives 3 scores per record. Each score is stored against the record's source
    ''' row, obsIndex.
    ''' </summary>
    Public Sub ComputeSpotValues(ByRef AL As TestResultTypes.AnalysisState, ByRef Spots() As MicroarrayFiles.SpotRecord, _
        ByRef x As Double(,), ByRef Info() As Int32, ByRef Sims2 As Int32(,), ByRef Sims() As Double, ByRef Dists() As Double, ByRef Depend As Double(,))
        Dim X1 As Int32, It As Int32
        Dim gI As Int32 = Info(1)
        If gI = 0 Then
            Exit Sub
        End If
        If gI > AL.DirtyNumber Then
            gI = AL.DirtyNumber
        End If
        Dim YVal As Double
        For X1 = 1 To AL.RowLast
            For It = 1 To gI
                YVal = MultivariateRoutines.ComputeComponentScore(AL, It, Spots(X1).predictedSums, Sims, Dists, Depend)
                Call ExportHelpers.StoreResultValue(YVal, 1, It, Spots(X1).obsIndex, Info, Sims2)
            Next It
        Next X1
    End Sub
End Module
End Namespace
