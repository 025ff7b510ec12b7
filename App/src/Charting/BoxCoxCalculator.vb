' For each Y variable, reads paired X and Y values from the data rows and shifts Y so every kept
' value is positive. It then searches for the Box-Cox power lambda that gives the smallest
' residual sum of squares when the scaled, transformed Y is fitted as a straight line on X, finds
' a lower and an upper limit for lambda around that best value, and plots residual SD against
' lambda. Run drives the order: OrderData, AdjustBoxCoxData, a grid of BoxCoxRegress calls,
' FindFinalMinBoxCox, then FindLambdaLimit once per side, then DefineScatPlotFrm1. The search
' functions read the XData and YData fields directly rather than taking them as arguments, so
' those arrays must be filled and adjusted before any search runs. PF and FieldTable are set at
' the top of Run because progress notes and plot labels read them.
Namespace Charting
    Friend NotInheritable Class BoxCoxCalculator

#Region "Class Variables"
        ''' <summary>
        ''' Result table for one Y variable: index 0 holds the data summary, 1 to NumBoxCox the
        ''' evenly spaced lambda grid, NumBoxCox + 1 the searched best lambda, and NumBoxCox + 2 and
        ''' + 3 the lower and upper limits.
        ''' </summary>
        Dim BoxCox() As StatisticalTypes.BoxCoxType
        Dim FinalNum1 As Integer
        Dim LowerLam As Double
        Dim FinalNum2 As Integer
        ''' <summary>
        ''' Copied into BoxCox(0).Delta by OrderData; AdjustBoxCoxData keeps it only when DeltaKind
        ''' is 1.
        ''' </summary>
        Dim DeltaShift As Double
        ''' <summary>
        ''' Copied into BoxCox(0).DeltaType: 0 means no shift, 1 means use DeltaShift, 2 means shift
        ''' only when Y has a value at or below zero.
        ''' </summary>
        Dim DeltaKind As Integer
        Dim FinalTLabel As String
        Dim XVarLabel As String
        Dim TVarLabel As String
        Dim YVarLabel As String
        Dim FVarLabel As String
        Dim SubTitleLabel As String
        Dim GVarLabel As String
        Dim ScriptLabel As String
        Dim BlockName As String

        ''' <summary>
        ''' Panel that receives progress notes and is passed on to the scatter plot.
        ''' </summary>
        Dim PF As BRAVATRO.PanelFrm
        ''' <summary>
        ''' Percentage passed to FindLambdaLimit as Alpha; it is divided by 100 before the
        ''' chi-square lookup.
        ''' </summary>
        Dim AmtLimit As Double
        Dim HeType As PlotData.HeType
        ''' <summary>
        ''' Used as the iteration cap for both the golden-section search and the limit bisection.
        ''' </summary>
        Dim NumParts As Integer
        Dim FinalDelta As Double
        Dim MinLambda As Double
        Dim MaxLambda As Double
        Dim XValue() As Double
        Dim FinalX1 As Double
        Dim FinalX2 As Double
        Dim Row As Integer
        Dim WValue As Integer
        Dim FValue As Integer
        Dim ZValue As Integer
        Dim GValue As Integer
        Dim DLVar As Double
        Dim DLFilt As Integer
        Dim XAndYVarType As String
        Dim WVarLabel As String
        Dim ZVarLabel As String
        Dim Dplaces As Integer
        Dim NumBoxCox As Integer
        Dim NumFilterVars As Integer
        Dim OutFileType As Integer
        Dim NumOutVars As Integer
        Dim NumDataRows As Integer

        Dim MaxObsIndex As Integer
        Dim ErrorCount As Integer
        Dim DataTable As Integer
        ''' <summary>
        ''' Panel records; DefineScatPlotFrm1 reads fixed entries of it for plot titles, group names
        ''' and plot options.
        ''' </summary>
        Dim FieldTable() As PlotData.VariableInfo
        Dim RowValues() As Object
        Dim StdErrMsg As String
        Dim ColumnIndex() As Integer
        Dim Messages() As String
        Dim DefaultDataSource As PlotData.RulerType
        Dim DefaultDataSourceArray() As PlotData.RulerType
        Dim NumDataTables As Integer
        Dim PreviousSectionInfo() As PlotData.SectionListType
        Dim NumBVars As Integer
        Dim NumIVars As Integer
        Dim NumTVars As Integer
        Dim NumXVars As Integer
        Dim NumYVars As Integer
        Dim NumFVars As Integer
        Dim NumWVars As Integer
        Dim NumZVars As Integer
        Dim NumGVars As Integer
        Dim NumPVars As Integer
        Dim NumQVars As Integer
        Dim NumRVars As Integer
        Dim Data As Object(,)
        Dim ZScoreLimit As Double
        Dim ValueUsed As ValueModule.ValueType
        Dim VarLabelOption As Integer
        Dim TransType() As StatisticalTypes.FactorType
        ''' <summary>
        ''' Two-entry descriptor array rebuilt by OrderData: entry 1 is the X variable, entry 2 the
        ''' current Y variable; entry 0 is not used.
        ''' </summary>
        Dim VariableStore() As ValueModule.ValueType
        Dim VarLabel() As String
        Dim DefaultVarname() As String
        ''' <summary>
        ''' 1-based X values; after AdjustBoxCoxData only indices 1 to BoxCox(0).N hold kept pairs,
        ''' matching YData.
        ''' </summary>
        Dim XData() As Double
        Dim TolerL As Double
        Dim VarStored As Object
        Dim GVarValueArray() As Object
        Dim VarValue(,) As Double
        Dim XVariable() As Integer
        Dim YData() As Double
        Dim NumConstVars As Integer
        Dim PlotVariable() As Integer
#End Region
#Region "Box-Cox-Functions"
        ''' <summary>
        ''' Pairs are stored from index 1 with no gaps, so only X(1..NumNotMissing) and
        ''' Y(1..NumNotMissing) are valid afterwards; the counters show how many rows were seen,
        ''' passed the filter, had both values and had a positive Y.
        ''' </summary>
        Private Sub OrderData(ByRef X() As Double, ByRef Y() As Double, ByVal Q As Integer, ByRef BoxCox As StatisticalTypes.BoxCoxType)
            'This sub reads the data from the PlotVariable arrays and puts
            'it into array X and Y in order.  It also stores min and max values
            'in a ScatPlot1 Type record.

            'Tell Variable Definition routine that X and Y must be continuous
            Dim NumLocalVars As Integer = 2
            Dim VarIndex1 As Integer = 1
            Dim VarIndex2 As Integer = 2

            ' Index 0 is left unused so the two variables sit at 1 and 2.
            ReDim VariableStore(NumLocalVars)

            VariableStore(VarIndex1).InternalType = BRAVATRO.Enums._InternalType.Numeric
            VariableStore(VarIndex1).VarNo = XVariable(1)

            VariableStore(VarIndex2).InternalType = BRAVATRO.Enums._InternalType.Numeric
            VariableStore(VarIndex2).VarNo = PlotVariable(Q)
            ReDim GVarValueArray(NumLocalVars)

            'Determine number of rows in the database
            NumDataRows = ExportHelpers.GetLastDataRow()

            'Initialize arrays and results table
            ReDim Y(NumDataRows)
            ReDim X(NumDataRows)
            With BoxCox
                .Delta = DeltaShift
                .DeltaType = DeltaKind
                .NumTotalRows = 0
                .NumFiltered = 0
                .NumNotMissing = 0
                .NumPositive = 0
            End With
            Dim MaxMinInitialized As Integer = 0
            ' Both Y bounds start at the same very low value; they are replaced by the first
            ' qualifying pair, so they stay there only when no row qualifies.
            BoxCox.YMaximum = -1.7E+308
            BoxCox.YMinimum = -1.7E+308

            For I As Integer = 1 To NumDataRows
                BoxCox.NumTotalRows += 1
                ' Every 1000 rows the app is ticked and the row number is appended to the notes.
                If I Mod 1000 = 0 Then
                    Call AppHelpers.Tick()
                    With PF
                        Call RichTextHelper.AppendNote(.RichTextBox_Notes, StringTable2.GetText(268331) & I)
                    End With
                End If
                ' Only rows that pass ConditionChecker.TryAdvance are read and counted in
                ' NumFiltered; the others are skipped entirely.
                If (ConditionChecker.TryAdvance(I)) Then
                    BoxCox.NumFiltered += 1
                    VariableStore(VarIndex1).Row = I
                    VariableStore(VarIndex2).Row = I
                    GVarValueArray(VarIndex1) = ExportHelpers.GetRowValue(VariableStore(VarIndex1))
                    GVarValueArray(VarIndex2) = ExportHelpers.GetRowValue(VariableStore(VarIndex2))
                    ' A row is kept only when neither the X nor the Y descriptor is flagged
                    ' missing.
                    If ((Not VariableStore(VarIndex1).IsMissing) And (Not VariableStore(VarIndex2).IsMissing)) Then
                        BoxCox.NumNotMissing += 1
                        Dim XValue As Double = CDbl(GVarValueArray(VarIndex1))
                        Dim YValue As Double = CDbl(GVarValueArray(VarIndex2))
                        X(BoxCox.NumNotMissing) = XValue
                        Y(BoxCox.NumNotMissing) = YValue
                        ' Counted on the raw Y, before any shift, so it tells whether a shift will
                        ' be needed.
                        If (YValue > 0) Then
                            BoxCox.NumPositive += 1
                        End If
                        If (MaxMinInitialized = 0) Then
                            BoxCox.XMinimum = XValue
                            BoxCox.XMaximum = XValue
                            BoxCox.YMinimum = YValue
                            BoxCox.YMaximum = YValue
                            MaxMinInitialized = 1
                        Else
                            If (XValue < BoxCox.XMinimum) Then
                                BoxCox.XMinimum = XValue
                            End If
                            If (XValue > BoxCox.XMaximum) Then
                                BoxCox.XMaximum = XValue
                            End If
                            If (YValue < BoxCox.YMinimum) Then
                                BoxCox.YMinimum = YValue
                            End If
                            If (YValue > BoxCox.YMaximum) Then
                                BoxCox.YMaximum = YValue
                            End If
                        End If
                    End If
                End If
            Next I
            Call AppHelpers.Tick()

        End Sub

        ''' <summary>
        ''' Builds and shows the lambda-versus-SD scatter plot from the BoxCox table; it returns
        ''' without plotting when fewer than 4 pairs were kept, matching the guard in Run.
        ''' </summary>
        Private Sub DefineScatPlotFrm1()
            Dim NumPoints As Integer = BoxCox(0).N
            If (NumPoints < 4) Then
                Exit Sub
            End If
            'Start Form Definition
            NumOutVars = 0

            Dim SPIn As ChartStructures.SpInParmsType
            With SPIn

                'Set Default Form to ScatPlotFrm
                .Formtype = BRAVATRO.Enums._FormType.ScatPlotFrm1
                .VariableLabels = VarLabelOption
                .EditInteractive = CInt(FieldTable(42).VarList(0))

                .Overlay = 0
                .NumGroups = 5
                ReDim .GroupName(.NumGroups)
                .GroupName(1) = CStr(FieldTable(65).VarList(0))
                .GroupName(2) = StringTable2.GetText(539197)
                .GroupName(3) = CStr(FieldTable(63).VarList(0))
                .GroupName(4) = CStr(FieldTable(64).VarList(0))
                .GroupName(5) = CStr(FieldTable(62).VarList(0))
                ' Fixed slots in BoxCox after the grid: searched best, lower limit, upper limit.
                Dim TransPt As Integer = NumBoxCox + 1
                Dim MinPt As Integer = NumBoxCox + 2
                Dim MaxPt As Integer = NumBoxCox + 3
                Dim PlotPoints() As ChartStructures.PlotArrayType
                Dim DeltaText As String = FormatHelpers.FormatNumber(BoxCox(0).Delta, FVarLabel)
                ' The Y axis label depends on whether the data were shifted.
                If (BoxCox(0).Delta = 0) Then
                    .Labels.YVar = CStr(FieldTable(66).VarList(0))
                Else
                    .Labels.YVar = CStr(FieldTable(67).VarList(0))
                End If
                .Labels.T = CStr(FieldTable(59).VarList(0))
                .DataLabelVar = 0
                .Labels.X = CStr(FieldTable(61).VarList(0))
                .Labels.Y = .Labels.YVar
                .Labels.Z = ZVarLabel
                .Labels.G = ""
                .Labels.W = WVarLabel
                .Labels.D = FormatHelpers.FormatNumber(BoxCox(0).Delta, ScriptLabel)
                .Labels.T2 = CStr(FieldTable(68).VarList(0))
                .OutMsg = .Labels.T
                .Labels.XVarDataType = ValueModule.DataKind.Ascending2
                .Labels.YVarDataType = ValueModule.DataKind.Ascending2
                .PlotSubType = FieldTable(41).NProc
                .ShowRadiusPct = FieldTable(41).CompVarDefault
                .ShowAlpha = FieldTable(41).RandomVarDefault
                .ShowNoInt = FieldTable(41).CovVarDefault
                'Dimension the Data Array
                'Add the extra two for X,Y
                'and the other for transformed
                '3 = Initial Array, 2 = for Minimum, Maximum
                Dim N3 As Integer = 0
                Dim I As Integer
                ' N3 counts grid points whose lambda lies between the lower and upper limits; they
                ' are drawn again as group 3.
                For I = 1 To NumBoxCox
                    If (BoxCox(I).Lambda >= BoxCox(MinPt).Lambda) AndAlso (BoxCox(I).Lambda <= BoxCox(MaxPt).Lambda) Then
                        N3 += 1
                    End If
                Next I
                ' Filled points are NumBoxCox + 3 (group 1) + 2 (group 2) + N3 (group 3) + 2
                ' (group 4) + 1 (group 5), so K ends at NumBoxCox + N3 + 8 and a few slots of
                ' PlotPoints stay empty.
                .NumRows = NumBoxCox + N3 + 3 + 2 + 2 + 1
                ReDim PlotPoints(.NumRows)
                Dim K As Integer = 0
                ' Group 1 is every computed point, grid plus best and both limits, as lambda
                ' against residual SD; the plot uses SD while the search minimises SS, and because
                ' all points share N the lowest SS is also the lowest SD.
                For I = 1 To NumBoxCox + 3
                    K += 1
                    With PlotPoints(K)
                        .Group = 1
                        .Text = I.ToString
                        .W = 1
                        .F = 1
                        .X = BoxCox(I).Lambda
                        .Y = BoxCox(I).SD
                    End With
                Next I
                ' Group 2 places two points at the limit lambdas at the height of the larger of
                ' the first and last grid SD, giving markers that rise above the curve at each
                ' limit.
                K += 1
                With PlotPoints(K)
                    .Group = 2
                    .Text = StringTable2.GetText(534292)
                    .W = 1
                    .F = 1
                    .X = BoxCox(MinPt).Lambda
                    .Y = MathHelper.Larger(BoxCox(1).SD, BoxCox(NumBoxCox).SD)
                End With
                K += 1
                With PlotPoints(K)
                    .Group = 2
                    .Text = StringTable2.GetText(534292)
                    .W = 1
                    .F = 1
                    .X = BoxCox(MaxPt).Lambda
                    .Y = MathHelper.Larger(BoxCox(1).SD, BoxCox(NumBoxCox).SD)
                End With
                ' Group 3 repeats the grid points inside the limits so that stretch can be drawn
                ' apart from the rest.
                For I = 1 To NumBoxCox
                    If (BoxCox(I).Lambda >= BoxCox(MinPt).Lambda) AndAlso (BoxCox(I).Lambda <= BoxCox(MaxPt).Lambda) Then
                        K += 1
                        With PlotPoints(K)
                            .Group = 3
                            .Text = I.ToString
                            .W = 1
                            .F = 1
                            .X = BoxCox(I).Lambda
                            .Y = BoxCox(I).SD
                        End With
                    End If
                Next I
                ' Group 4 marks the two limit points at their own SD.
                K += 1
                With PlotPoints(K)
                    .Group = 4
                    .Text = StringTable2.GetText(534292)
                    .W = 1
                    .F = 1
                    .X = BoxCox(MinPt).Lambda
                    .Y = BoxCox(MinPt).SD
                End With
                K += 1
                With PlotPoints(K)
                    .Group = 4
                    .Text = StringTable2.GetText(534292)
                    .W = 1
                    .F = 1
                    .X = BoxCox(MaxPt).Lambda
                    .Y = BoxCox(MaxPt).SD
                End With
                ' Group 5 is the single best lambda found by the search.
                K += 1
                With PlotPoints(K)
                    .Group = 5
                    .Text = StringTable2.GetText(539256)
                    .W = 1
                    .F = 1
                    .X = BoxCox(TransPt).Lambda
                    .Y = BoxCox(TransPt).SD
                End With
                If (K > 0) Then
                    Call ChartHelpers.ShowScatterPlot(SPIn, PlotPoints, NumOutVars, DefaultVarname, FieldTable(41).VarList(0), Me.PF)
                End If
            End With

        End Sub
#End Region
#Region "GetBoxCox"
        ''' <summary>
        ''' Golden-section search for the lambda with the lowest SS between Xl and Xu, starting from
        ''' the shifted data summary in Start; NumberBoxCox returns the index of the last
        ''' evaluation, and the result is the best evaluated entry, not always the last one tried.
        ''' </summary>
        Private Function FindFinalMinBoxCox(ByVal Start As StatisticalTypes.BoxCoxType, ByVal MaxIter As Integer, ByVal Tol As Double, _
                                            ByVal Xl As Double, ByVal Xu As Double, ByRef NumberBoxCox As Integer) As StatisticalTypes.BoxCoxType
            Dim BC() As StatisticalTypes.BoxCoxType
            Dim Best As Integer
            Dim FLow, F1, F2, FHigh As Double
            ' Golden section fraction, about 0.382; with Xl = -2 and Xu = 2 the first interior
            ' point is -2 + 0.382 * 4, about -0.472.
            Dim Golden As Double = (3 - Math.Sqrt(5)) / 2
            Dim Converged As Integer = 1
            NumberBoxCox = 0
            ' One slot per end, one for the first interior point and one per iteration, so MaxIter
            ' + 2 is the highest index that can be written.
            ReDim BC(MaxIter + 2)
            Dim X1, X2 As Double
            Dim Iter As Integer
            ' The first entry copies only the fields the regression needs instead of cloning
            ' Start.
            With BC(NumberBoxCox)
                .N = CInt(Start.GeoCnt)
                .Lambda = Xl
                .GeoMean = Start.GeoMean
                .GeoCnt = Start.GeoCnt
            End With
            Call BoxCoxRegress(XData, YData, BC(NumberBoxCox))
            FLow = BC(NumberBoxCox).SS
            NumberBoxCox += 1
            With BC(NumberBoxCox)
                BC(NumberBoxCox) = CType(Start.Clone(), StatisticalTypes.BoxCoxType)
                .Lambda = Xu
            End With
            Call BoxCoxRegress(XData, YData, BC(NumberBoxCox))
            FHigh = BC(NumberBoxCox).SS
            X1 = Xl + Golden * (Xu - Xl)
            NumberBoxCox += 1
            BC(NumberBoxCox) = CType(Start.Clone(), StatisticalTypes.BoxCoxType)
            BC(NumberBoxCox).Lambda = X1
            Call BoxCoxRegress(XData, YData, BC(NumberBoxCox))
            F1 = BC(NumberBoxCox).SS
            ' If the first interior point is no lower than either end, no minimum is bracketed
            ' inside, and the end with the smaller SS is returned directly.
            If (Math.Max(FLow, FHigh) <= F1) Then
                Converged = 0
                If (FLow < FHigh) Then
                    Return BC(0)
                End If
                Return BC(1)
            End If
            ' Best tracks the lowest SS among interior points evaluated so far.
            Best = NumberBoxCox
            For Iter = 1 To MaxIter
                ' Stops once the bracket width falls below Tol; Math.Abs is used because the ends
                ' can swap order.
                If (Math.Abs(Xu - Xl) < Tol) Then
                    Exit For
                End If
                X2 = X1 + Golden * (Xu - X1)
                NumberBoxCox += 1
                BC(NumberBoxCox) = CType(Start.Clone(), StatisticalTypes.BoxCoxType)
                BC(NumberBoxCox).Lambda = X2
                Call BoxCoxRegress(XData, YData, BC(NumberBoxCox))
                If (BC(NumberBoxCox).SS < BC(Best).SS) Then
                    Best = NumberBoxCox
                End If
                F2 = BC(NumberBoxCox).SS
                ' The search stops when a new point is no better than the worse of the two end
                ' values, keeping the best found so far.
                If (F2 >= Math.Max(FLow, FHigh)) Then
                    Converged = 0
                    Exit For
                End If
                If (F1 <= F2) Then
                    Xu = Xl
                    Xl = X2
                Else
                    Xl = X1
                    X1 = X2
                    F1 = F2
                End If
            Next Iter
            Return BC(Best)
        End Function

        ''' <summary>
        ''' Finds the lambda on one side of Best (Direction 0 for below, anything else for above)
        ''' where SS reaches Best.SS times exp(chi-square / GeoCnt); steps outward in whole units
        ''' first, then bisects.
        ''' </summary>
        Private Function FindLambdaLimit(ByVal Direction As Integer, ByVal MaxIter As Integer, ByVal Tol As Double, _
                                         ByVal Alpha As Double, ByVal Best As StatisticalTypes.BoxCoxType) As StatisticalTypes.BoxCoxType
            Dim BC() As StatisticalTypes.BoxCoxType
            Dim ChiValue, Factor As Double
            Dim K As Integer
            Dim Upper, Lower, SSLimit As Double
            Dim Count, Iter As Integer
            ' The chi-square value with one degree of freedom is scaled by the number of kept
            ' values; with no kept values the best point is returned as its own limit.
            ChiValue = MathHelper2.InverseChiSquare(Alpha / 100, 1)
            If (Best.GeoCnt > 0) Then
                ChiValue /= Best.GeoCnt
            Else
                Return CType(Best.Clone(), StatisticalTypes.BoxCoxType)
            End If
            Factor = Math.Exp(ChiValue)
            ' For example, a chi-square value of 4 and GeoCnt 20 give Factor = exp(0.2), about
            ' 1.22, so the limit is where SS is about 22% above the best SS.
            SSLimit = Best.SS * Factor
            K = -1
            ' Up to 10 outward steps fill indices 0 to 9 and the bisection adds MaxIter more, so
            ' MaxIter + 9 is the highest index used.
            ReDim BC(MaxIter + 9)
            Lower = Best.Lambda
            Upper = Best.Lambda
            ' Moves one unit at a time away from the best lambda, at most 10 times, until SS
            ' passes the limit; the other bound stays at the best lambda, giving a bracket for the
            ' bisection.
            For Count = 1 To 10
                K += 1
                BC(K) = CType(Best.Clone(), StatisticalTypes.BoxCoxType)
                If (Direction = 0) Then
                    Lower -= 1
                    BC(K).Lambda = Lower
                Else
                    Upper += 1
                    BC(K).Lambda = Upper
                End If
                Call BoxCoxRegress(XData, YData, BC(K))
                If (BC(K).SS > SSLimit) Then
                    Exit For
                End If
            Next Count
            ' Bisection: a midpoint above the limit moves the outer bound inward, one below it
            ' moves the inner bound outward, and an exact hit collapses both bounds onto it.
            For Iter = 1 To MaxIter
                K += 1
                BC(K) = CType(Best.Clone(), StatisticalTypes.BoxCoxType)
                BC(K).Lambda = (Lower + Upper) / 2
                Call BoxCoxRegress(XData, YData, BC(K))
                If (BC(K).SS > SSLimit) Then
                    If (Direction = 0) Then
                        Lower = BC(K).Lambda
                    Else
                        Upper = BC(K).Lambda
                    End If
                ElseIf (BC(K).SS < SSLimit) Then
                    If (Direction = 0) Then
                        Upper = BC(K).Lambda
                    Else
                        Lower = BC(K).Lambda
                    End If
                Else
                    Lower = BC(K).Lambda
                    Upper = BC(K).Lambda
                End If
                ' Setting Iter past MaxIter ends the loop after this pass once the bracket is
                ' narrower than Tol.
                If (Math.Abs(Lower - Upper) < Tol) Then
                    Iter = MaxIter + 1
                End If
            Next Iter
            ' The result is the last midpoint evaluated, whose lambda lies within about Tol of the
            ' crossing.
            Return BC(K)
        End Function
#End Region
#Region "BoxCoxStart.vb"
        'The y values are the values to be transformed
        Private Sub BoxCoxRegress(ByVal XArray() As Double, ByVal YArray() As Double, ByRef BoxCox As StatisticalTypes.BoxCoxType)
            'This routine will perform the regression on the Box-Cox transformed variable
            'and return the value for the coefficients, and the sum-of-squares error.
            Dim I, J As Integer
            Dim E As Double
            Dim Tmp, ALPHA, BETA, YBARC1, XBAR, YBAR As Double
            Dim SXX, SYX, SYY, SSE As Double
            Dim YL As Double
            Dim YhatC1 As Double

            ' A note is appended on every call, so a full run adds one per grid point and per
            ' search step.
            With PF
                Call RichTextHelper.AppendNote(.RichTextBox_Notes, StringTable2.GetText(817637))
            End With

            'This N value is only a hold-over from the old Box-Cox data
            'structure.
            If BoxCox.N <= 2 Then
                ' A count of 2 or less is replaced by GeoCnt; if fewer than 2 positive values were
                ' kept, the record is left as it was and no fit is made.
                If BoxCox.GeoCnt < 2 Then
                    Exit Sub
                Else
                    BoxCox.N = CInt(BoxCox.GeoCnt)
                End If
            End If
            ' YLambda and Resid are 1-based and sized to N, matching the compacted data.
            ReDim BoxCox.YLambda(BoxCox.N)
            BoxCox.SumCnt = 0
            SXX = 0
            SYX = 0
            ' Scaling by lambda times GeoMean to the power lambda - 1 keeps SS comparable across
            ' lambda values; for lambda 2 and GeoMean 2 the divisor is 2 * 2 = 4, so y = 3 becomes
            ' (9 - 1) / 4 = 2.
            If (BoxCox.Lambda <> 0) Then
                If (BoxCox.GeoMean > 0) Then
                    BoxCox.GeoMeanLambda = BoxCox.Lambda * Math.Pow(BoxCox.GeoMean, BoxCox.Lambda - 1.0)
                Else
                    BoxCox.GeoMeanLambda = 1.0
                End If
            End If
            For J = 1 To BoxCox.N
                ' Lambda 0 uses the log form scaled by GeoMean; with GeoMean 1, y = e gives 1.
                If (BoxCox.Lambda = 0) Then
                    Tmp = Math.Log(YArray(J))
                    BoxCox.YLambda(J) = Tmp * BoxCox.GeoMean
                Else
                    Tmp = YArray(J) ^ BoxCox.Lambda
                    BoxCox.YLambda(J) = (Tmp - 1.0) / BoxCox.GeoMeanLambda
                End If
                SXX = SXX + XArray(J)
                SYX = SYX + BoxCox.YLambda(J)
            Next J
            ' The first pass only sums X and transformed Y to get the means; the sums are then
            ' reset for the centred second pass.
            XBAR = SXX / BoxCox.N
            YBAR = SYX / BoxCox.N
            SXX = 0.0#
            SYX = 0.0#
            SYY = 0.0#
            For J = 1 To BoxCox.N
                E = XArray(J) - XBAR
                YL = BoxCox.YLambda(J) - YBAR
                SXX = SXX + E * E
                SYX = SYX + E * YL
                SYY = SYY + YL * YL
            Next J
            ' When every X is equal the slope is set to 0, so the fit is the mean of the
            ' transformed Y.
            If SXX > 0 Then
                BETA = SYX / SXX
            Else
                BETA = 0
            End If
            ALPHA = YBAR - BETA * XBAR
            ReDim BoxCox.Resid(BoxCox.N)
            SSE = 0
            For J = 1 To BoxCox.N
                YhatC1 = ALPHA + BETA * XArray(J)
                YBARC1 = BoxCox.YLambda(J) - YhatC1
                SSE = SSE + YBARC1 * YBARC1
                BoxCox.Resid(J) = YBARC1
            Next J
            BoxCox.SS = SSE
            ' SD uses N - 2 degrees of freedom for the two fitted coefficients, and is 0 when N is
            ' 2 or less.
            If (BoxCox.N <= 2) Then
                BoxCox.SD = 0
            Else
                BoxCox.SD = Math.Sqrt(SSE / (BoxCox.N - 2))
            End If
            ' R squared is 0 when the transformed Y has no spread.
            If (SYY > 0) Then
                BoxCox.RSquared = 1 - (BoxCox.SS / SYY)
            Else
                BoxCox.RSquared = 0
            End If
            'Compute the Shapiro - Wilk Test
            Call ShapiroWilkHelper.ComputeShapiroWilk(BoxCox.N, BoxCox.Resid, BoxCox.SWilk, BoxCox.SWilkProb, I)

        End Sub
        'Note: This sub assumes that the data are unfiltered.
        'Adjust the data as necessary.  Also, the other Box-Cox
        'routines assume that the input variable is the Y variable.
        'X is just shifted.
        Private Sub AdjustBoxCoxData(ByRef X() As Double, ByRef Y() As Double, ByRef BoxCox As StatisticalTypes.BoxCoxType)
            'The X-data are never transformed. However, here it is Y that is
            'really the value that is transformed.
            'However, there is an exception.  If Y has a negative number, the
            'data are shifted up so that the linear model makes more sense.
            Dim YTemp() As Double = CType(Y.Clone, Double())
            ' Work is done on copies and the results are copied back at the end, so the caller's
            ' arrays are replaced only once.
            Dim XTemp() As Double = CType(X.Clone, Double())
            BoxCox.GeoCnt = 0
            BoxCox.GeoMean = 0
            ' With no kept pairs, GeoCnt and GeoMean are left at 0 and the arrays are unchanged.
            If (BoxCox.NumNotMissing <= 0) Then
                Exit Sub
            End If
            Dim Delta As Double
            Select Case BoxCox.DeltaType
                Case 0
                    BoxCox.Delta = 0
                ' Type 1 keeps the Delta that OrderData copied from DeltaShift.
                Case 1

                Case 2
                    ' The shift lifts the smallest Y just above zero by 1% of the range; for Y
                    ' from -3 to 7 the range is 10 and Delta is 3 + 0.1 = 3.1, so the smallest
                    ' shifted value is 0.1; a zero range uses 1 instead.
                    If (BoxCox.YMinimum <= 0) Then
                        Delta = BoxCox.YMaximum - BoxCox.YMinimum
                        If (Delta = 0) Then
                            Delta = 1
                        End If
                        BoxCox.Delta = -1 * BoxCox.YMinimum + Delta * 0.01
                    Else
                        BoxCox.Delta = 0
                    End If

            End Select
            ' Pairs whose shifted Y is still not positive are dropped, and the rest are packed to
            ' the front while the log of each shifted Y is summed.
            For I As Integer = 1 To BoxCox.NumNotMissing
                Dim Y1 As Double = YTemp(I) + BoxCox.Delta
                If (Y1 > 0) Then
                    BoxCox.GeoCnt = BoxCox.GeoCnt + 1
                    BoxCox.GeoMean = BoxCox.GeoMean + Math.Log(Y1)
                    YTemp(CInt(BoxCox.GeoCnt)) = Y1
                    ' The write index never passes I, so reading YTemp(I) is unaffected by earlier
                    ' writes, and X is read from the untouched original.
                    XTemp(CInt(BoxCox.GeoCnt)) = X(I)
                End If
            Next
            ' NumNotMissing and N are overwritten with the number of positive shifted values.
            BoxCox.NumNotMissing = CInt(BoxCox.GeoCnt)
            BoxCox.N = CInt(BoxCox.GeoCnt)
            ReDim Preserve XTemp(BoxCox.N)
            ReDim Preserve YTemp(BoxCox.N)
            X = CType(XTemp.Clone, Double())
            Y = CType(YTemp.Clone, Double())
            ' GeoMean becomes exp of the mean log; for shifted values 1 and 4 it is exp((0 + ln 4)
            ' / 2) = 2.
            If (BoxCox.N > 0) Then
                Dim GMLOG As Double = BoxCox.GeoMean / BoxCox.N
                BoxCox.GeoMean = Math.Exp(GMLOG)
            Else
                BoxCox.GeoMean = 0.0#
            End If
        End Sub
#End Region

        ''' <summary>
        ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
        ''' the panel, from which the steps read their inputs, and runs the steps the fragments hold in
        ''' their order (reading and set-up first).
        ''' </summary>
        Public Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
            ' These must be set first because OrderData, BoxCoxRegress and DefineScatPlotFrm1 read
            ' PF and FieldTable.
            FieldTable = Records
            PF = Frm
            ' The X variable XVariable(1), the Y variables PlotVariable(1 to NumYVars) and the search
            ' limits (NumBoxCox grid points from MinLambda to MaxLambda, tolerance TolerL, at most
            ' NumParts iterations, limits at AmtLimit percent) are read by no file.
            For Q As Integer = 1 To NumYVars
                ' The table is rebuilt for each Y variable, so nothing carries over from the
                ' previous one.
                ReDim BoxCox(NumBoxCox + 3)
                OrderData(XData, YData, Q, BoxCox(0))
                AdjustBoxCoxData(XData, YData, BoxCox(0))
                ' The search needs 4 values, as DefineScatPlotFrm1 does.
                If BoxCox(0).N >= 4 Then
                    ' Evenly spaced grid including both ends; MinLambda -2, MaxLambda 2 and
                    ' NumBoxCox 5 give -2, -1, 0, 1, 2.
                    For I As Integer = 1 To NumBoxCox
                        BoxCox(I) = CType(BoxCox(0).Clone(), StatisticalTypes.BoxCoxType)
                        BoxCox(I).Lambda = MinLambda + (I - 1) * (MaxLambda - MinLambda) / (NumBoxCox - 1)
                        BoxCoxRegress(XData, YData, BoxCox(I))
                    Next I
                    Dim Tried As Integer
                    ' The golden search and both limits reuse the adjusted XData and YData that
                    ' the grid just used, and both limits start from the searched best point.
                    BoxCox(NumBoxCox + 1) = FindFinalMinBoxCox(BoxCox(0), NumParts, TolerL, MinLambda, MaxLambda, Tried)
                    BoxCox(NumBoxCox + 2) = FindLambdaLimit(0, NumParts, TolerL, AmtLimit, BoxCox(NumBoxCox + 1))
                    BoxCox(NumBoxCox + 3) = FindLambdaLimit(1, NumParts, TolerL, AmtLimit, BoxCox(NumBoxCox + 1))
                End If
                ' Called for every Y variable; when fewer than 4 pairs were kept it returns
                ' without plotting.
                DefineScatPlotFrm1()
            Next Q
        End Sub
    End Class
End Namespace
