' Reads a curve-fit dialog's cell values into the fit record FIT and checks them, filling axis
' labels, the model's term list, optimizer settings, report and plot toggles, storage targets and
' the observation count. Each setting comes from Values(0) of an indexed cell and is converted on
' the way in. ReadFormatsAndPercentiles runs first. A failed range check sets FIT.FormError and
' leaves at once, so every field after that check keeps its earlier value. Arrays are resized near
' the end, and the iteration log is reset last.
Option Strict Off

Namespace Charting

    Partial Friend NotInheritable Class FitReportWriter

        ''' <summary>
        ''' FIT is passed ByRef so that every assignment made through the With block reaches the
        ''' caller's record, including FormError on failure.
        ''' </summary>
        Private Sub LoadSettings(ByRef FIT As CurveFit.CFitType)
            Dim I As Integer
            Call ReadFormatsAndPercentiles(FIT)

            With FIT
                .FPT.YVar = .YVar
                .FPT.LabY = ExportHelpers.BuildLabel(.VariableNames, 0, 0, .YVar)
                ' The cell holds a zero-based choice and YTransNo is one-based, so a stored 0
                ' gives transformation 1.
                .FPT.YTransNo = CInt(Cells(2).Values(0) + 1)
                ' Builds the transformed Y label from LabY, using the function symbol for YTransNo
                ' and a string-table text.
                .FPT.LabTranY = FormatHelpers.ReplaceAllOccurrences(0, .FuncSym(.FPT.YTransNo), StringTable2.GetText(3920), .FPT.LabY)
                .FPT.XVar = .XVar
                .FPT.LabX = ExportHelpers.BuildLabel(.VariableNames, 0, 0, .XVar)
                ' X is always given code 6, the same code that turns off Y's transformed plots
                ' further down, and its transformed label is simply the plain label.
                .FPT.XTransNo = 6
                .FPT.LabTranX = .FPT.LabX

                .FPT.ModelClass = CInt(Cells(45).Values(0)) 'Model Type selection  (0-Custom,1-NL,2-Lin,3-VarGp,4- Quantal)

                Select Case .FPT.ModelClass
                    ' Nothing is read here, so InnLimit and the Add, Inn and Mult arrays keep
                    ' whatever they held before this call.
                    Case 0  ' Custom
                    Case 1  ' NL
                        .FPT.InnLimit = 16
                        .FPT.InnNumerLimit = 16
                        ' ReDim without Preserve clears these arrays, so any slot that no checkbox
                        ' fills stays 0.
                        ReDim .FPT.Add(.FPT.InnLimit)
                        ReDim .FPT.Inn(.FPT.InnLimit)
                        ReDim .FPT.Mult(.FPT.InnLimit)
                        ' J counts the checked boxes and packs their codes into Inn(1..J) in the
                        ' order tested, not in cell order. For example, if only cells 22 and 15
                        ' are checked, Inn(1) = 8 and Inn(2) = 1. Sixteen checkboxes fit exactly
                        ' within InnLimit.
                        Dim J As Integer = 0

                        If CBool(Cells(20).Values(0)) Then
                            J = J + 1 : .FPT.Inn(J) = 6
                        End If

                        If CBool(Cells(21).Values(0)) Then
                            J = J + 1 : .FPT.Inn(J) = 7
                        End If

                        If CBool(Cells(22).Values(0)) Then
                            J = J + 1 : .FPT.Inn(J) = 8
                        End If

                        If CBool(Cells(18).Values(0)) Then
                            J = J + 1 : .FPT.Inn(J) = 4
                        End If

                        If CBool(Cells(19).Values(0)) Then
                            J = J + 1 : .FPT.Inn(J) = 5
                        End If

                        If CBool(Cells(16).Values(0)) Then
                            J = J + 1 : .FPT.Inn(J) = 2
                        End If

                        If CBool(Cells(17).Values(0)) Then
                            J = J + 1 : .FPT.Inn(J) = 3
                        End If

                        If CBool(Cells(15).Values(0)) Then
                            J = J + 1 : .FPT.Inn(J) = 1
                        End If

                        If CBool(Cells(110).Values(0)) Then
                            J = J + 1 : .FPT.Inn(J) = 24
                        End If

                        If CBool(Cells(111).Values(0)) Then
                            J = J + 1 : .FPT.Inn(J) = 25
                        End If

                        If CBool(Cells(112).Values(0)) Then
                            J = J + 1 : .FPT.Inn(J) = 26
                        End If

                        If CBool(Cells(113).Values(0)) Then
                            J = J + 1 : .FPT.Inn(J) = 22
                        End If

                        If CBool(Cells(114).Values(0)) Then
                            J = J + 1 : .FPT.Inn(J) = 23
                        End If

                        If CBool(Cells(115).Values(0)) Then
                            J = J + 1 : .FPT.Inn(J) = 20
                        End If

                        If CBool(Cells(116).Values(0)) Then
                            J = J + 1 : .FPT.Inn(J) = 21
                        End If

                        If CBool(Cells(117).Values(0)) Then
                            J = J + 1 : .FPT.Inn(J) = 19
                        End If

                    Case 2  ' LR
                        .FPT.InnLimit = 16
                        ' This case uses two groups of eight slots. The first group fills
                        ' Inn(1..8) and the second fills Inn(9..16), which matches InnNumerLimit =
                        ' 8.
                        .FPT.InnNumerLimit = 8
                        ReDim .FPT.Add(.FPT.InnLimit)
                        ReDim .FPT.Inn(.FPT.InnLimit)
                        ReDim .FPT.Mult(.FPT.InnLimit)
                        Dim K As Integer = 0
                        If CBool(Cells(42).Values(0)) Then
                            K = K + 1 : .FPT.Inn(K) = 6
                        End If
                        If CBool(Cells(43).Values(0)) Then
                            K = K + 1 : .FPT.Inn(K) = 7
                        End If
                        If CBool(Cells(44).Values(0)) Then
                            K = K + 1 : .FPT.Inn(K) = 8
                        End If
                        If CBool(Cells(40).Values(0)) Then
                            K = K + 1 : .FPT.Inn(K) = 4
                        End If
                        If CBool(Cells(41).Values(0)) Then
                            K = K + 1 : .FPT.Inn(K) = 5
                        End If
                        If CBool(Cells(38).Values(0)) Then
                            K = K + 1 : .FPT.Inn(K) = 2
                        End If
                        If CBool(Cells(39).Values(0)) Then
                            K = K + 1 : .FPT.Inn(K) = 3
                        End If
                        If CBool(Cells(37).Values(0)) Then
                            K = K + 1 : .FPT.Inn(K) = 1
                        End If
                        ' K jumps to 8 whatever the first group held, so the second group always
                        ' starts at Inn(9). Unchecked slots left in the first group stay 0.
                        K = 8
                        If CBool(Cells(11).Values(0)) Then
                            K = K + 1 : .FPT.Inn(K) = 6
                        End If
                        If CBool(Cells(12).Values(0)) Then
                            K = K + 1 : .FPT.Inn(K) = 7
                        End If
                        If CBool(Cells(13).Values(0)) Then
                            K = K + 1 : .FPT.Inn(K) = 8
                        End If
                        If CBool(Cells(9).Values(0)) Then
                            K = K + 1 : .FPT.Inn(K) = 4
                        End If
                        If CBool(Cells(10).Values(0)) Then
                            K = K + 1 : .FPT.Inn(K) = 5
                        End If
                        If CBool(Cells(7).Values(0)) Then
                            K = K + 1 : .FPT.Inn(K) = 2
                        End If
                        If CBool(Cells(8).Values(0)) Then
                            K = K + 1 : .FPT.Inn(K) = 3
                        End If
                        If CBool(Cells(6).Values(0)) Then
                            K = K + 1 : .FPT.Inn(K) = 1
                        End If
                End Select

                ' Resets every term to an additive offset of 0 and a multiplier of 1, up to the
                ' InnLimit in force, including a limit carried over from the Custom case.
                For I = 1 To .FPT.InnLimit
                    .FPT.Add(I) = 0
                    .FPT.Mult(I) = 1
                Next I

                .FPT.Azero = MathHelper.ReadDouble(Cells(51).Values(0))
                If IsNumeric(Cells(71).Values(0)) Then
                    .ScaleFactor = MathHelper.ReadDouble(Cells(71).Values(0))
                Else
                    ' The default applies when cell 71 is not numeric and gives about 1.2533.
                    .ScaleFactor = Math.Sqrt(Math.PI / 2)   ' pi/2
                End If
                .Lambda = MathHelper.ReadDouble(Cells(46).Values(0))
                .LambdaIncrease = MathHelper.ReadDouble(Cells(47).Values(0))
                .LambdaDecrease = MathHelper.ReadDouble(Cells(48).Values(0))
                .NashPhi = MathHelper.ReadDouble(Cells(49).Values(0))

                ' Each optimizer setting must lie between 1e-9 and 1000 inclusive. The checks run
                ' in order, so only the first bad value is reported.
                If .Lambda < 0.000000001 Or .Lambda > 1000 Then
                    .FormError = ReportSettings.Messages(578) : Exit Sub
                End If
                If .LambdaDecrease < 0.000000001 Or .LambdaDecrease > 1000 Then
                    .FormError = ReportSettings.Messages(579) : Exit Sub
                End If
                If .LambdaIncrease < 0.000000001 Or .LambdaIncrease > 1000 Then
                    .FormError = ReportSettings.Messages(580) : Exit Sub
                End If
                ' NashPhi allows 0 through 100 inclusive.
                If .NashPhi < 0 Or .NashPhi > 100 Then
                    .FormError = ReportSettings.Messages(581) : Exit Sub
                End If

                ' CInt rounds to the nearest integer, with halves going to the even number, so 2.5
                ' becomes 2.
                .MaxIters = CInt(MathHelper.ReadDouble(Cells(50).Values(0)))

                '   Read Booleans and data saving toggles
                .ShowPercentiles = CInt(Cells(65).Values(0))
                .ShowNormalityTest = CInt(Cells(64).Values(0))
                .ShowIters = CInt(Cells(56).Values(0))
                .ShowRS = CInt(Cells(55).Values(0))
                ' The search display is always off, whatever the form holds.
                .ShowSearch = 0
                .ShowEstimation = CInt(Cells(53).Values(0))
                .ShowHighPrecision = CInt(Cells(62).Values(0))
                .ShowAOV = CInt(Cells(61).Values(0))
                .ShowCorrs = CInt(Cells(57).Values(0))
                .ShowResid = CInt(Cells(58).Values(0))
                .FPT.Alpha = MathHelper.ReadDouble(Cells(54).Values(0))
                ' Turns a confidence percentage into a tail fraction. For example, 95 gives (100 -
                ' 95) / 100 = 0.05.
                .FPT.Alpha = ((100 - .FPT.Alpha) / 100)
                .StoreYhat = ParserHelpers.ParseVariable(0, Cells(83).Values(0))
                .StoreResid = ParserHelpers.ParseVariable(0, Cells(84).Values(0))
                .StoreLCL = ParserHelpers.ParseVariable(0, Cells(85).Values(0))
                .StoreUCL = ParserHelpers.ParseVariable(0, Cells(86).Values(0))
                ' StoreFlag is the sum of the four parsed targets, so it is 0 when all four parse
                ' to 0.
                .StoreFlag = .StoreYhat + .StoreResid + .StoreLCL + .StoreUCL
                .ShowProbPlotRaw = CInt(Cells(89).Values(0))
                .ShowProbPlotTrans = CInt(Cells(90).Values(0))
                .ShowFuncPlotRaw = CInt(Cells(59).Values(0))
                .ShowFuncPlotTrans = CInt(Cells(60).Values(0))
                .ShowResidPlotRaw = CInt(Cells(87).Values(0))
                .ShowResidPlotTrans = CInt(Cells(88).Values(0))
                .FPT.NumFpts = CInt(MathHelper.ReadDouble(Cells(55).Values(0)))

                ' With Y transformation 6, the transformed plots are switched off.
                If .FPT.YTransNo = 6 Then
                    .ShowProbPlotTrans = 0
                    .ShowResidPlotTrans = 0
                    .ShowFuncPlotTrans = 0
                End If
                .FPT.NumParms = 0
                ' The parameter arrays are resized to MaxBetas and cleared, starting with no
                ' parameters.
                ReDim .FPT.Beta(.MaxBetas)
                ReDim .FBeta(.MaxBetas)
                ReDim .FPT.FixedBound(.MaxBetas)

                .NumVars = 2 :  'total number of variables
                ' Vt is sized from 0 to 2. Only slots 1 and 2 are filled, with X and then Y.
                ReDim .Vt(.NumVars)     'Dimension array to .NumVars
                .Vt(1).VarNo = .XVar 'needed to load into Vt
                .Vt(2).VarNo = .YVar
                'Find the RowLimit
                Dim RowLimit As Integer
                Dim SheetRows As Integer = ExportHelpers.GetLastDataRow()
                ' RowLimit becomes the largest last filled row among Y and the Vt variables. For
                ' example, if X ends at row 40 and Y at row 35, RowLimit is 40.
                RowLimit = ExportHelpers.FindLastFilledRow(.YVar, SheetRows)
                Dim TempRowLimit As Integer
                Dim V As Integer
                For V = 1 To .NumVars
                    TempRowLimit = ExportHelpers.FindLastFilledRow(.Vt(V).VarNo, SheetRows)
                    If TempRowLimit > RowLimit Then
                        RowLimit = TempRowLimit
                    End If
                Next V

                ' LabX is replaced by the column label here, but LabTranX keeps the label built
                ' earlier.
                .FPT.LabX = ReportSettings.ColumnLabels(.XVar)  'variable name

                .FPT.NumObs = RowLimit

                ' The observation count is the last filled row, not a count of non-empty cells.
                If .FPT.NumObs < 2 Then .FormError = StringTable2.GetText(824025) : Exit Sub 'must have at least two observations
                .MaxIterLines = 50
                ' The iteration log holds 50 lines, indexed 0 to 50, and both counters start at
                ' zero for a new fit.
                ReDim .Iter(.MaxIterLines)
                .NumIterLines = 0 'no iteration lines yet
                .Iteration = 0  'no iterations yet!
            End With
        End Sub

    End Class

End Namespace
