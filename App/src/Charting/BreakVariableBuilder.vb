' Turns the settings stored in a shared `variables()` table into dense, 1-based arrays of
' `FactorType` records for charting. One family of routines fills the breaking-variable factors
' from fixed slots, from a count, or from a parsed list. Another family fills the Y-variable
' factors, grouped as factors, then numeric, then interval entries. Each routine reads a setting
' as `Values(0)` of the entry at a given index, and an index of zero or less means the setting is
' absent. `ComputeVariableRanges` runs after a Y array is built and scans the data rows to store
' each numeric variable's observed minimum and maximum.
Namespace Charting
    Module BreakVariableBuilder

        ''' <summary>
        ''' Each break parameter is an index into `variables()`, not a variable number. Its entry's
        ''' `Values(0)` is resolved to a variable number through `ParserHelpers.ParseVariable`.
        ''' `factors()` is written at positions 1 up to the number of breaks found but is never
        ''' resized here, so the caller must supply at least 8 usable slots above index 0.
        ''' </summary>
        Public Sub FillBreakVariables(ByRef breakA As Integer, ByRef breakX As Integer, ByRef breakM As Integer, ByRef breakR As Integer, ByRef breakZ As Integer, ByRef breakA2 As Integer, ByRef breakX2 As Integer, ByRef breakR2 As Integer, ByRef breakParm As PlotData.BreakParmType, ByRef factors() As StatisticalTypes.FactorType, ByRef numMissing As Integer, ByRef missingValues() As Object, ByRef variables() As PlotData.VariableInfo)

            ' Slot order is fixed at 1=A, 2=X, 3=M, 4=R, 5=Z, 6=A2, 7=X2, 8=R2, and slot 0 is
            ' never used. Unset slots keep the Integer default of 0, which the loop below treats
            ' as absent.
            Dim breakVarNos(0 To 8) As Integer 'numeric values of breaking variables (up to 8); entries where breaking variable is not present will be "missed" (see below)
            Dim breakIndex, missingIndex As Integer
            ' Sets the upper bound of the scan loop, so all eight slots are examined whether or
            ' not each is set.
            breakParm.MaxBreaks = 8
            If breakA > 0 Then breakVarNos(1) = ParserHelpers.ParseVariable(0, variables(breakA).Values(0)) 'value of index for Break A
            If breakX > 0 Then breakVarNos(2) = ParserHelpers.ParseVariable(0, variables(breakX).Values(0)) 'value of index for Break X
            If breakM > 0 Then breakVarNos(3) = ParserHelpers.ParseVariable(0, variables(breakM).Values(0)) 'value of index for Break M
            If breakR > 0 Then breakVarNos(4) = ParserHelpers.ParseVariable(0, variables(breakR).Values(0)) 'value of index for Break R
            If breakZ > 0 Then breakVarNos(5) = ParserHelpers.ParseVariable(0, variables(breakZ).Values(0)) 'value of index for Break Z
            If breakA2 > 0 Then breakVarNos(6) = ParserHelpers.ParseVariable(0, variables(breakA2).Values(0)) 'value of index for Break A2
            If breakX2 > 0 Then breakVarNos(7) = ParserHelpers.ParseVariable(0, variables(breakX2).Values(0)) 'value of index for Break X2
            If breakR2 > 0 Then breakVarNos(8) = ParserHelpers.ParseVariable(0, variables(breakR2).Values(0)) 'value of index for Break R2

            ' `NumBreakVars` is also the write cursor into `factors()`, so present breaks are
            ' packed without gaps in slot order. For example, if only X and Z are set, X goes to
            ' `factors(1)`, Z goes to `factors(2)`, and `NumBreakVars` ends at 2.
            breakParm.NumBreakVars = 0
            For breakIndex = 1 To breakParm.MaxBreaks
                ' A slot is skipped when its parameter was not positive or when `ParseVariable`
                ' returned zero or a negative number.
                If breakVarNos(breakIndex) > 0 Then
                    breakParm.NumBreakVars = breakParm.NumBreakVars + 1 'number of breaking variables
                    factors(breakParm.NumBreakVars).Var.VarNo = breakVarNos(breakIndex)
                    factors(breakParm.NumBreakVars).Var.Format = ExportHelpers.GetVariableFormat(breakVarNos(breakIndex)) 'format for that variable
                    ' Break variables are always marked as text so that their values act as
                    ' category levels rather than numbers.
                    factors(breakParm.NumBreakVars).Var.InternalType = BRAVATRO.Enums._InternalType.Text
                    ' Missing-value codes are copied into each factor's own array, so later
                    ' changes to `missingValues` do not affect factors already built.
                    If numMissing > 0 Then 'there are missing values
                        factors(breakParm.NumBreakVars).Var.NumMissing = numMissing
                        ' `ReDim` without `Preserve` discards any earlier missing list on this
                        ' factor. It creates slots 0 to `numMissing`, and only slots 1 to
                        ' `numMissing` are filled, matching the 1-based `missingValues`.
                        ReDim factors(breakParm.NumBreakVars).Var.Missing(numMissing)
                        For missingIndex = 1 To numMissing
                            factors(breakParm.NumBreakVars).Var.Missing(missingIndex) = missingValues(missingIndex)
                        Next
                    End If
                    ' Called after the type and missing values are set. `LoadFactorLevels` then
                    ' works on the fully configured variable.
                    ExportHelpers.ParseValueOrder(factors(breakParm.NumBreakVars).Var)
                    ExportHelpers.LoadFactorLevels(factors(breakParm.NumBreakVars))
                    ' The name is built from `breakParm.VariableNames`. The Y-variable routines
                    ' pass 0 in this position instead.
                    factors(breakParm.NumBreakVars).VarName = ExportHelpers.BuildLabel(breakParm.VariableNames, 0, 0, factors(breakParm.NumBreakVars).Var.VarNo)
                    factors(breakParm.NumBreakVars).VarLabel = ExportHelpers.GetVariableLabel(factors(breakParm.NumBreakVars).Var.VarNo) 'Label of that variable
                End If
            Next

        End Sub

        ''' <summary>
        ''' Works like `FillBreakVariables`, but uses positional breaks 1 to 8. How many of them
        ''' apply is read from the entry at `countIndex`, not from whether each index is set.
        ''' </summary>
        Public Sub FillBreakVariablesByCount(ByRef countIndex As Integer, ByRef break1 As Integer, ByRef break2 As Integer, ByRef break3 As Integer, ByRef break4 As Integer, ByRef break5 As Integer, ByRef break6 As Integer, ByRef break7 As Integer, ByRef break8 As Integer, ByRef breakParm As PlotData.BreakParmType, ByRef factors() As StatisticalTypes.FactorType, ByRef numMissing As Integer, ByRef missingValues() As Object, ByRef variables() As PlotData.VariableInfo)

            Dim breakVarNos(0 To 8) As Integer 'numeric values of breaking variables (up to 8); entries where breaking variable is not present will be "missed" (see below)
            Dim numBreaks, breakIndex, missingIndex As Integer

            breakParm.MaxBreaks = 8
            ' `CInt` converts the stored count, so a non-numeric value raises a conversion error.
            ' A count of zero or less leaves every slot empty and `NumBreakVars` at 0.
            numBreaks = CInt(variables(countIndex).Values(0))
            ' A break k is read only if its index is positive and k is within the count. For
            ' example, with a count of 2, break3 through break8 are ignored even if set.
            If break1 > 0 And numBreaks >= 1 Then breakVarNos(1) = ParserHelpers.ParseVariable(0, variables(break1).Values(0))
            If break2 > 0 And numBreaks >= 2 Then breakVarNos(2) = ParserHelpers.ParseVariable(0, variables(break2).Values(0))
            If break3 > 0 And numBreaks >= 3 Then breakVarNos(3) = ParserHelpers.ParseVariable(0, variables(break3).Values(0))
            If break4 > 0 And numBreaks >= 4 Then breakVarNos(4) = ParserHelpers.ParseVariable(0, variables(break4).Values(0))
            If break5 > 0 And numBreaks >= 5 Then breakVarNos(5) = ParserHelpers.ParseVariable(0, variables(break5).Values(0))
            If break6 > 0 And numBreaks >= 6 Then breakVarNos(6) = ParserHelpers.ParseVariable(0, variables(break6).Values(0))
            If break7 > 0 And numBreaks >= 7 Then breakVarNos(7) = ParserHelpers.ParseVariable(0, variables(break7).Values(0))
            If break8 > 0 And numBreaks >= 8 Then breakVarNos(8) = ParserHelpers.ParseVariable(0, variables(break8).Values(0))

            breakParm.NumBreakVars = 0
            ' Only the first `numBreaks` slots are scanned, and empty slots among them are skipped
            ' while packing. For example, with count 3 and only break1 and break3 set, the result
            ' is `factors(1)` = break1, `factors(2)` = break3, and `NumBreakVars` = 2.
            For breakIndex = 1 To numBreaks
                If breakVarNos(breakIndex) > 0 Then
                    breakParm.NumBreakVars = breakParm.NumBreakVars + 1 'number of breaking variables
                    factors(breakParm.NumBreakVars).Var.VarNo = breakVarNos(breakIndex)
                    factors(breakParm.NumBreakVars).Var.Format = ExportHelpers.GetVariableFormat(breakVarNos(breakIndex)) 'format for that variable
                    factors(breakParm.NumBreakVars).Var.InternalType = BRAVATRO.Enums._InternalType.Text
                    If numMissing > 0 Then 'there are missing values
                        factors(breakParm.NumBreakVars).Var.NumMissing = numMissing
                        ReDim factors(breakParm.NumBreakVars).Var.Missing(numMissing)
                        For missingIndex = 1 To numMissing
                            factors(breakParm.NumBreakVars).Var.Missing(missingIndex) = missingValues(missingIndex)
                        Next
                    End If
                    ExportHelpers.ParseValueOrder(factors(breakParm.NumBreakVars).Var)
                    ExportHelpers.LoadFactorLevels(factors(breakParm.NumBreakVars))
                    factors(breakParm.NumBreakVars).VarName = ExportHelpers.BuildLabel(breakParm.VariableNames, 0, 0, factors(breakParm.NumBreakVars).Var.VarNo)
                    factors(breakParm.NumBreakVars).VarLabel = ExportHelpers.GetVariableLabel(factors(breakParm.NumBreakVars).Var.VarNo) 'Label of that variable
                End If
            Next

        End Sub

        ''' <summary>
        ''' Here the break variables come from one setting holding a list. The list is expanded by
        ''' `ExportHelpers.InitFactors` instead of being passed as separate indexes. `valueIndex` is
        ''' taken `ByVal` while the other scalars are `ByRef`.
        ''' </summary>
        Public Sub FillBreakVariablesFromValues(ByVal valueIndex As Integer, ByRef breakParm As PlotData.BreakParmType, ByRef factors() As StatisticalTypes.FactorType, ByRef numMissing As Integer, ByRef missingValues() As Object, ByRef variables() As PlotData.VariableInfo)

            Dim breakIndex, numFactors, breakNo, missingIndex As Integer
            Dim breakVarNos() As Integer
            Dim parsedFactors(0) As StatisticalTypes.FactorType
            ' `InitFactors` fills `parsedFactors` (redimensioned from its one-element start) and
            ' reports the count in `numFactors`. Only `Var.VarNo` of each parsed entry is used
            ' below.
            ExportHelpers.InitFactors(variables(valueIndex).Values(0), 0, 0, numFactors, parsedFactors) 'extract IndexNums

            ' Caps the breaks at 8. For example, a list of 10 variables yields `MaxBreaks` = 8 and
            ' the last two are ignored, while an empty list yields 0 and nothing is filled.
            breakParm.MaxBreaks = MathHelper.Min(8, numFactors)
            ReDim breakVarNos(0 To breakParm.MaxBreaks)
            For breakIndex = 1 To breakParm.MaxBreaks
                ' The parsed number is converted back to text and resolved again through
                ' `ParseVariable`, so entries it does not accept become 0 and are skipped by the
                ' packing loop.
                breakVarNos(breakIndex) = ParserHelpers.ParseVariable(0, parsedFactors(breakIndex).Var.VarNo.ToString)
            Next
            'reset NumBreakVars
            breakParm.NumBreakVars = 0
            For breakNo = 1 To breakParm.MaxBreaks
                If breakVarNos(breakNo) > 0 Then
                    breakParm.NumBreakVars = breakParm.NumBreakVars + 1 'number of breaking variables
                    factors(breakParm.NumBreakVars).Var.VarNo = breakVarNos(breakNo)
                    factors(breakParm.NumBreakVars).Var.Format = ExportHelpers.GetVariableFormat(breakVarNos(breakNo)) 'format for that variable
                    factors(breakParm.NumBreakVars).Var.InternalType = BRAVATRO.Enums._InternalType.Text
                    If numMissing > 0 Then 'there are missing values
                        factors(breakParm.NumBreakVars).Var.NumMissing = numMissing
                        ReDim factors(breakParm.NumBreakVars).Var.Missing(numMissing)
                        For missingIndex = 1 To numMissing
                            factors(breakParm.NumBreakVars).Var.Missing(missingIndex) = missingValues(missingIndex)
                        Next
                    End If
                    ExportHelpers.ParseValueOrder(factors(breakParm.NumBreakVars).Var)
                    ExportHelpers.LoadFactorLevels(factors(breakParm.NumBreakVars))
                    factors(breakParm.NumBreakVars).VarName = ExportHelpers.BuildLabel(breakParm.VariableNames, 0, 0, factors(breakParm.NumBreakVars).Var.VarNo)
                    factors(breakParm.NumBreakVars).VarLabel = ExportHelpers.GetVariableLabel(factors(breakParm.NumBreakVars).Var.VarNo) 'Label of that variable
                End If
            Next

        End Sub

        ''' <summary>
        ''' Builds the Y-variable array in three consecutive blocks: factors (`inputtype` 0),
        ''' numeric (1), then intervals (2). Every block takes its variable numbers from an index
        ''' list parsed out of the settings table. `numIntervalVars` and `numFactorAndNumeric` are
        ''' outputs the caller uses to locate the interval block. For example, 2 factors, 1 numeric
        ''' and 3 intervals give `NumYVars` = 6, with intervals in `factors(4..6)` and
        ''' `numFactorAndNumeric` = 3.
        ''' </summary>
        Public Sub BuildYVariables(ByRef upperLimitsIndex As Integer, ByRef intervalMinIndex As Integer, ByRef intervalWidthIndex As Integer, ByRef numIntervalsIndex As Integer, ByRef factorsIndex As Integer, ByRef numericIndex As Integer, ByRef intervalsIndex As Integer, ByRef decimalsIndex As Integer, ByRef breakParm As PlotData.BreakParmType, ByRef factors() As StatisticalTypes.FactorType, ByRef numIntervalVars As Integer, ByRef numFactorAndNumeric As Integer, ByRef numMissing As Integer, ByRef missingValues() As Object, ByRef variables() As PlotData.VariableInfo)
            Dim factorVarNos() As Integer
            Dim decimalPlaces, varCount, listIndex As Integer
            Dim intervalMin, intervalWidth As Double
            Dim numericVarNos() As Integer
            Dim intervalVarNos() As Integer
            Dim numFactors, numIntervals, numNumeric As Integer
            Dim upperLimits As String
            If upperLimitsIndex > 0 Then upperLimits = CStr(variables(upperLimitsIndex).Values(0)) 'upper limits for Y numeric variables
            ' `CInt` rounds to the nearest whole number, with halves going to the even value, so a
            ' stored 4.5 gives 4 intervals.
            If numIntervalsIndex > 0 Then numIntervals = CInt(MathHelper.ReadDouble(variables(numIntervalsIndex).Values(0))) 'intervals
            If intervalMinIndex > 0 Then 'interval minimum
                If IsNumeric(variables(intervalMinIndex).Values(0)) Then
                    intervalMin = MathHelper.ReadDouble(variables(intervalMinIndex).Values(0))
                Else
                    ' -1.7E+308 serves as the "not given" marker for the interval minimum, both
                    ' here and when the setting is absent.
                    intervalMin = -1.7E+308
                End If
            Else
                intervalMin = -1.7E+308
            End If
            If intervalWidthIndex > 0 Then 'interval width
                If IsNumeric(variables(intervalWidthIndex).Values(0)) Then
                    intervalWidth = MathHelper.ReadPositiveDouble(variables(intervalWidthIndex).Values(0))
                    ' A zero width is mapped to the same "not given" marker as a missing or
                    ' non-numeric width, so a zero width is never stored.
                    If intervalWidth = 0 Then intervalWidth = -1.7E+308
                Else
                    intervalWidth = -1.7E+308
                End If
            Else
                intervalWidth = -1.7E+308
            End If
            ' One `decimalPlaces` value is shared by all Y entries. It stays 0 when the setting is
            ' absent.
            If decimalsIndex > 0 Then decimalPlaces = CInt(MathHelper.ReadDouble(variables(decimalsIndex).Values(0))) 'decimal places common for Y variables
            If factorsIndex > 0 Then '________________________________________Y Factors____________________________________________________
                ' `ParseIndexList` sets both `numFactors` and `factorVarNos`. When `factorsIndex`
                ' is not positive, the count stays 0 and the array stays unallocated, which the
                ' loops below tolerate because they then run zero times.
                ParserHelpers.ParseIndexList(0, variables(factorsIndex).Values(0), ReportSettings.SortColumnIndex, numFactors, factorVarNos, False, "") 'create array of indexnums
            End If
            If numericIndex > 0 Then '________________________________________Y Numeric______________________________________________________
                ParserHelpers.ParseIndexList(0, variables(numericIndex).Values(0), ReportSettings.SortColumnIndex, numNumeric, numericVarNos, False, "") 'create array of indexnums
            End If
            If intervalsIndex > 0 Then '________________________________________Y Intervals___________________________________________________
                ParserHelpers.ParseIndexList(0, variables(intervalsIndex).Values(0), ReportSettings.SortColumnIndex, numIntervalVars, intervalVarNos, False, "") 'create array of indexnums
            End If
            ' The total decides the array size and also the number of entries the labelling pass
            ' below visits.
            breakParm.NumYVars = numFactors + numNumeric + numIntervalVars 'number of Y variables
            ' Returning here leaves `factors()` and `numFactorAndNumeric` untouched from the
            ' caller.
            If breakParm.NumYVars = 0 Then Exit Sub
            ' `ReDim` without `Preserve` clears any earlier contents, and index 0 stays unused.
            ReDim factors(breakParm.NumYVars)
            varCount = 0
            ' `varCount` runs on across all three loops, so each block starts right after the
            ' previous one.
            For listIndex = 1 To numFactors 'continue numbering variables from where they left off
                varCount = varCount + 1
                With factors(varCount)
                    .Var.VarNo = factorVarNos(listIndex)
                    .Var.Format = ExportHelpers.GetVariableFormat(factorVarNos(listIndex))
                    .inputtype = 0 'Y factor
                    .DecimalPlaces = decimalPlaces
                    .Var.InternalType = BRAVATRO.Enums._InternalType.Text
                    ExportHelpers.ParseValueOrder(factors(varCount).Var)
                    ExportHelpers.LoadFactorLevels(factors(varCount))
                End With
            Next
            For listIndex = 1 To numNumeric 'continue numbering variables from where they left off
                varCount = varCount + 1
                With factors(varCount)
                    .Var.VarNo = numericVarNos(listIndex)
                    .Var.Format = ExportHelpers.GetVariableFormat(numericVarNos(listIndex))
                    .inputtype = 1 'Y numeric
                    .DecimalPlaces = decimalPlaces
                    .UpperLimits = upperLimits
                    .Var.InternalType = BRAVATRO.Enums._InternalType.Numeric
                    ExportHelpers.ParseValueOrder(factors(varCount).Var)
                End With
            Next
            ' Set before the interval loop. It equals the position of the last numeric entry, so
            ' the interval block starts at `numFactorAndNumeric` + 1.
            numFactorAndNumeric = numNumeric + numFactors
            For listIndex = 1 To numIntervalVars 'continue numbering variables from where they left off
                varCount = varCount + 1
                With factors(varCount)
                    .Var.VarNo = intervalVarNos(listIndex)
                    .Var.Format = ExportHelpers.GetVariableFormat(intervalVarNos(listIndex))
                    .inputtype = 2 'interval
                    .DecimalPlaces = decimalPlaces
                    .NumIntervals = numIntervals
                    .IntervalWidth = intervalWidth
                    .IntervalMin = intervalMin
                    .Var.InternalType = BRAVATRO.Enums._InternalType.Numeric
                    ExportHelpers.ParseValueOrder(factors(varCount).Var)
                End With
            Next

            ' This second pass runs over all blocks. It attaches names, labels and missing values,
            ' then calls `ParseValueOrder` again now that the missing list is in place.
            For varCount = 1 To breakParm.NumYVars 'labels and formats for YVariables
                With factors(varCount)
                    .Var.Format = ExportHelpers.GetVariableFormat(.Var.VarNo)
                    .VarName = ExportHelpers.BuildLabel(0, 0, 0, .Var.VarNo)
                    .VarLabel = ExportHelpers.GetVariableLabel(.Var.VarNo)
                    If numMissing > 0 Then 'there are missing values
                        .Var.NumMissing = numMissing
                        ' Each Y entry gets its own freshly sized missing list with slots 0 to
                        ' `numMissing`, and slot 0 is left unset.
                        ReDim factors(varCount).Var.Missing(numMissing)
                        For listIndex = 1 To numMissing
                            .Var.Missing(listIndex) = missingValues(listIndex)
                        Next
                    End If
                    ExportHelpers.ParseValueOrder(factors(varCount).Var)
                End With
            Next
        End Sub

        ''' <summary>
        ''' Builds only the factor block of the Y array, using the same steps as the factor part of
        ''' `BuildYVariables`. `numNumeric` stays 0, so `numFactorAndNumeric` ends equal to the
        ''' factor count.
        ''' </summary>
        Public Sub BuildGroupedYVariables(ByRef break1TypeIndex As Integer, ByRef break2TypeIndex As Integer, ByRef limitsIndex As Integer, ByRef intervalMinIndex As Integer, ByRef intervalWidthIndex As Integer, ByRef numIntervalsIndex As Integer, ByRef factorsIndex As Integer, ByRef numericIndex As Integer, ByRef intervalsIndex As Integer, ByRef decimalsIndex As Integer, ByRef breakParm As PlotData.BreakParmType, ByRef factors() As StatisticalTypes.FactorType, ByRef numIntervalVars As Integer, ByRef numFactorAndNumeric As Integer, ByRef numMissing As Integer, ByRef missingValues() As Object, ByRef variables() As PlotData.VariableInfo)
            Dim factorVarNos() As Integer
            Dim varCount, listIndex As Integer
            Dim numNumeric, decimalPlaces, numFactors As Integer
            Dim useFactors As Boolean
            If decimalsIndex > 0 Then decimalPlaces = CInt(MathHelper.ReadDouble(variables(decimalsIndex).Values(0))) 'decimal places common for Y variables
            useFactors = True
            ' `useFactors` is fixed to True just above, so only `factorsIndex` decides whether the
            ' factor list is parsed.
            If useFactors And factorsIndex > 0 Then
                ParserHelpers.ParseIndexList(0, variables(factorsIndex).Values(0), ReportSettings.SortColumnIndex, numFactors, factorVarNos, False, "")
            End If
            breakParm.NumYVars = numFactors + numNumeric + numIntervalVars 'number of Y variables
            ' With no factors and no incoming intervals count, `factors()` is left as the caller
            ' passed it.
            If breakParm.NumYVars = 0 Then Exit Sub
            ReDim factors(breakParm.NumYVars)
            varCount = 0
            For listIndex = 1 To numFactors 'continue numbering variables from where they left off
                varCount = varCount + 1
                With factors(varCount)
                    .Var.VarNo = factorVarNos(listIndex)
                    .Var.Format = ExportHelpers.GetVariableFormat(factorVarNos(listIndex))
                    .inputtype = 0 'Y factor
                    .DecimalPlaces = decimalPlaces
                    .Var.InternalType = BRAVATRO.Enums._InternalType.Text
                    ExportHelpers.ParseValueOrder(factors(varCount).Var)
                    ExportHelpers.LoadFactorLevels(factors(varCount))
                End With
            Next
            numFactorAndNumeric = numNumeric + numFactors
            ' Each entry gets its format, name, label and missing values, with `ParseValueOrder`
            ' run last, as in `BuildYVariables`.
            For varCount = 1 To breakParm.NumYVars 'labels and formats for YVariables
                With factors(varCount)
                    .Var.Format = ExportHelpers.GetVariableFormat(.Var.VarNo)
                    .VarName = ExportHelpers.BuildLabel(0, 0, 0, .Var.VarNo)
                    .VarLabel = ExportHelpers.GetVariableLabel(.Var.VarNo)
                    If numMissing > 0 Then 'there are missing values
                        .Var.NumMissing = numMissing
                        ReDim factors(varCount).Var.Missing(numMissing)
                        For listIndex = 1 To numMissing
                            .Var.Missing(listIndex) = missingValues(listIndex)
                        Next
                    End If
                    ExportHelpers.ParseValueOrder(factors(varCount).Var)
                End With
            Next
        End Sub

        ''' <summary>
        ''' Works like `BuildYVariables`, but which Y blocks are built depends on the types of
        ''' breaking variables 1 and 2 read from the settings table. Numeric and interval variable
        ''' numbers share the `numericVarNos` array, which works because at most one of those two
        ''' lists is parsed per call.
        ''' </summary>
        Public Sub BuildConditionalYVariables(ByRef break1TypeIndex As Integer, ByRef break2TypeIndex As Integer, ByRef limitsIndex As Integer, ByRef intervalMinIndex As Integer, ByRef intervalWidthIndex As Integer, ByRef numIntervalsIndex As Integer, ByRef factorsIndex As Integer, ByRef numericIndex As Integer, ByRef intervalsIndex As Integer, ByRef decimalsIndex As Integer, ByRef breakParm As PlotData.BreakParmType, ByRef factors() As StatisticalTypes.FactorType, ByRef numIntervalVars As Integer, ByRef numFactorAndNumeric As Integer, ByRef numMissing As Integer, ByRef missingValues() As Object, ByRef variables() As PlotData.VariableInfo)
            Dim numericVarNos(), factorVarNos() As Integer
            Dim numNumeric, decimalPlaces, numFactors, numIntervals As Integer
            Dim upperLimits As String 'interval limits for continuous Y factors
            Dim useIntervals, useNumeric As Boolean
            Dim break2Type, varCount, listIndex As Integer
            Dim intervalMin, intervalWidth As Double
            Dim useFactors As Boolean
            ' Both types start at -1, so an absent type setting matches no `Case` below and
            ' enables nothing.
            Dim break1Type As Integer = -1
            break2Type = -1
            If break1TypeIndex > 0 Then break1Type = CInt(variables(break1TypeIndex).Values(0)) 'Breaking variable 1 type
            If break2TypeIndex > 0 Then break2Type = CInt(variables(break2TypeIndex).Values(0)) 'Breaking variable 2 type
            ' The limits text is copied only into numeric Y entries, through `UpperLimits`.
            If limitsIndex > 0 Then upperLimits = CStr(variables(limitsIndex).Values(0)) 'limits for continuous breaking variables
            If numIntervalsIndex > 0 Then numIntervals = CInt(MathHelper.ReadDouble(variables(numIntervalsIndex).Values(0))) 'number of intervals
            If intervalMinIndex > 0 Then 'min value, from where we start increasing
                If IsNumeric(variables(intervalMinIndex).Values(0)) Then
                    intervalMin = MathHelper.ReadDouble(variables(intervalMinIndex).Values(0))
                Else
                    intervalMin = -1.7E+308
                End If
            Else
                intervalMin = -1.7E+308
            End If
            If intervalWidthIndex > 0 Then 'length of interval
                If IsNumeric(variables(intervalWidthIndex).Values(0)) Then
                    intervalWidth = MathHelper.ReadPositiveDouble(variables(intervalWidthIndex).Values(0))
                    If intervalWidth = 0 Then intervalWidth = -1.7E+308
                Else
                    intervalWidth = -1.7E+308
                End If
            Else
                intervalWidth = -1.7E+308
            End If
            If decimalsIndex > 0 Then decimalPlaces = CInt(MathHelper.ReadDouble(variables(decimalsIndex).Values(0))) 'decimal places common for Y variables

            useFactors = False
            useIntervals = False
            useNumeric = False

            ' Decision table: type 0 gives factors only. Type 1 gives factors plus intervals when
            ' break 2 is type 0, or factors plus numeric when break 2 is type 1. Any other break 1
            ' type parses no list, so for example break1Type = 5 builds no entries unless
            ' `numIntervalVars` already held a count.
            Select Case break1Type
                Case 0 '________________________Breaking variable 1 is Factor
                    useFactors = True
                Case 1 '______________________ Breaking variable 1 is Numeric
                    useFactors = True
                    ' Under break 1 type 1, any break 2 type other than 0 or 1, including the -1
                    ' default, adds no numeric or interval block.
                    Select Case break2Type
                        Case 0
                            useIntervals = True
                        Case 1
                            useNumeric = True
                    End Select
            End Select

            If useFactors And factorsIndex > 0 Then
                ParserHelpers.ParseIndexList(0, variables(factorsIndex).Values(0), ReportSettings.SortColumnIndex, numFactors, factorVarNos, False, "")
            End If
            ' Numeric is checked first, and intervals are parsed only in its `Else` branch, so the
            ' two lists never both write into `numericVarNos`.
            If useNumeric Then
                If numericIndex > 0 Then
                    ParserHelpers.ParseIndexList(0, variables(numericIndex).Values(0), ReportSettings.SortColumnIndex, numNumeric, numericVarNos, False, "")
                End If
            Else
                If useIntervals Then
                    If intervalsIndex > 0 Then
                        ' The interval count goes to the `ByRef` `numIntervalVars` output, while
                        ' the numbers land in `numericVarNos`, which the interval loop reads.
                        ParserHelpers.ParseIndexList(0, variables(intervalsIndex).Values(0), ReportSettings.SortColumnIndex, numIntervalVars, numericVarNos, False, "")
                    End If
                End If
            End If
            ' `numNumeric` and `numIntervalVars` stay at whatever they held when their list was
            ' not parsed, so only the enabled blocks normally add to this total.
            breakParm.NumYVars = numFactors + numNumeric + numIntervalVars 'number of Y variables
            If breakParm.NumYVars = 0 Then Exit Sub
            ReDim factors(breakParm.NumYVars)
            varCount = 0
            For listIndex = 1 To numFactors 'continue numbering variables from where they left off
                varCount = varCount + 1
                With factors(varCount)
                    .Var.VarNo = factorVarNos(listIndex)
                    .Var.Format = ExportHelpers.GetVariableFormat(factorVarNos(listIndex))
                    .inputtype = 0 'Y factor
                    .DecimalPlaces = decimalPlaces
                    .Var.InternalType = BRAVATRO.Enums._InternalType.Text
                    ExportHelpers.ParseValueOrder(factors(varCount).Var)
                    ExportHelpers.LoadFactorLevels(factors(varCount))
                End With
            Next
            For listIndex = 1 To numNumeric 'continue numbering variables from where they left off
                varCount = varCount + 1
                With factors(varCount)
                    .Var.VarNo = numericVarNos(listIndex)
                    .Var.Format = ExportHelpers.GetVariableFormat(numericVarNos(listIndex))
                    .inputtype = 1 'Y numeric
                    .DecimalPlaces = decimalPlaces
                    .UpperLimits = upperLimits
                    .Var.InternalType = BRAVATRO.Enums._InternalType.Numeric
                    ExportHelpers.ParseValueOrder(factors(varCount).Var)
                End With
            Next
            numFactorAndNumeric = numNumeric + numFactors
            ' Interval entries read the same `numericVarNos` array that held the interval list.
            ' This is consistent because the numeric list was not parsed on this path.
            For listIndex = 1 To numIntervalVars 'continue numbering variables from where they left off
                varCount = varCount + 1
                With factors(varCount)
                    .Var.VarNo = numericVarNos(listIndex)
                    .Var.Format = ExportHelpers.GetVariableFormat(numericVarNos(listIndex))
                    .inputtype = 2 'interval
                    .DecimalPlaces = decimalPlaces
                    .NumIntervals = numIntervals
                    .IntervalWidth = intervalWidth
                    .IntervalMin = intervalMin
                    .Var.InternalType = BRAVATRO.Enums._InternalType.Numeric
                    ExportHelpers.ParseValueOrder(factors(varCount).Var)
                End With
            Next

            ' Same labelling and missing-value pass as in `BuildYVariables`, applied to every
            ' built entry.
            For varCount = 1 To breakParm.NumYVars 'labels and formats for YVariables
                With factors(varCount)
                    .Var.Format = ExportHelpers.GetVariableFormat(.Var.VarNo)
                    .VarName = ExportHelpers.BuildLabel(0, 0, 0, .Var.VarNo)
                    .VarLabel = ExportHelpers.GetVariableLabel(.Var.VarNo)
                    If numMissing > 0 Then 'there are missing values
                        .Var.NumMissing = numMissing
                        ReDim factors(varCount).Var.Missing(numMissing)
                        For listIndex = 1 To numMissing
                            .Var.Missing(listIndex) = missingValues(listIndex)
                        Next
                    End If
                    ExportHelpers.ParseValueOrder(factors(varCount).Var)
                End With
            Next
        End Sub

        ''' <summary>
        ''' Scans every data row once and records, for `numVars` consecutive factors starting at
        ''' `firstVar` + 1, the smallest and largest non-missing values. For example, with
        ''' `firstVar` = 3 and `numVars` = 2, `factors(4)` and `factors(5)` are updated. A variable
        ''' with no qualifying value keeps 1.7E+308 as its minimum and -1.7E+308 as its maximum.
        ''' </summary>
        Public Sub ComputeVariableRanges(ByRef numVars As Integer, ByRef firstVar As Integer, ByRef factors() As StatisticalTypes.FactorType, ByRef panel As BRAVATRO.PanelFrm)
            Dim varIndex, numRows, row As Integer
            ' Index 0 of these arrays is unused, matching the 1-based variable loop.
            Dim vmin(0 To numVars) As Double
            Dim vmax(0 To numVars) As Double
            Dim xval As ValueModule.ValueType
            Dim cellValue As Object
            For varIndex = 1 To numVars
                ' `Math.Abs` turns the start into +1.7E+308, so any real value lowers the minimum,
                ' while the maximum starts at the opposite extreme.
                vmin(varIndex) = Math.Abs(-(1.7E+308))
                vmax(varIndex) = -1.7E+308
            Next varIndex
            ' Rows are numbered 1 to the value returned here, and a result below 1 skips the scan.
            numRows = ExportHelpers.GetLastDataRow() 'NumRows
            Dim varNos(0 To numVars) As Integer
            For varIndex = 1 To numVars
                ' Copying the variable numbers once avoids re-indexing `factors()` for every row
                ' and variable.
                varNos(varIndex) = factors(firstVar + varIndex).Var.VarNo 'use a lookaside to make it easier to find minmax by variable
            Next varIndex
            For row = 1 To numRows
                ' Every 1000th row, progress text ending in the row number is appended to the
                ' panel notes, and `AppHelpers.Tick` is called. For example, this happens at rows
                ' 1000, 2000 and so on.
                If row Mod 1000 = 0 Then
                    AppHelpers.Tick()
                    RichTextHelper.AppendNote(panel.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(row))
                End If
                ' Only rows for which `TryAdvance` returns True contribute to the ranges.
                If ConditionChecker.TryAdvance(row) Then
                    xval.Row = row
                    For varIndex = 1 To numVars
                        xval.VarNo = varNos(varIndex)
                        cellValue = ExportHelpers.GetRowValue(xval)
                        ' A value counts only when `xval.IsMissing` is False after the lookup, so
                        ' missing cells never move the minimum or maximum.
                        If Not xval.IsMissing Then
                            ' The comparisons are made on the `Object` value with late binding,
                            ' and the stored result is converted with `CDbl`.
                            If cellValue < vmin(varIndex) Then vmin(varIndex) = CDbl(cellValue)
                            If cellValue > vmax(varIndex) Then vmax(varIndex) = CDbl(cellValue)
                        End If
                    Next varIndex
                End If
            Next row
            ' Results go into `Var.ValueSelect` of the same factor positions that supplied the
            ' variable numbers.
            For varIndex = 1 To numVars
                factors(firstVar + varIndex).Var.ValueSelect.minimum = vmin(varIndex)
                factors(firstVar + varIndex).Var.ValueSelect.maximum = vmax(varIndex)
            Next varIndex
        End Sub

    End Module
End Namespace
