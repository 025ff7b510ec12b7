' Reads the fit dialog's setting cells into a curve-fit descriptor, covering the plot parameters,
' transformations, model terms, numeric controls, report and plot flags, and storage targets. It
' also sizes the working arrays and counts the available observations. Validation is folded in:
' the first bad value sets FormError and returns, leaving every later field unset. A caller should
' therefore check FormError before using the descriptor.
#Region " Imports "

Imports System.Math

#End Region

Namespace Charting
    Partial Friend NotInheritable Class FitReportWriter2

        '-----------------------------------------------------------------------
        Private Sub LoadFitSettings(ByRef D As CurveFit.CFitType)

            ' D is passed ByRef, so every assignment made through the With block is seen by the
            ' caller.
            With D

                LoadDisplayOptions(D)

                ' Set up plot parameters to desired defaults
                .FPT.YVar = .YVar
                .FPT.LabY = ExportHelpers.BuildLabel(.VariableNames, 0, 0, .YVar)
                ' The stored cell value is shifted up by one to get the transform number. For
                ' example, a cell value of 5 gives YTransNo = 6, the same number X is given below,
                ' and that value later turns off the transformed plots.
                .FPT.YTransNo = CInt(_settingCells(2).Values(0) + 1)
                ' Builds the transformed Y label from text 3920, the function symbol for the
                ' chosen transform, and the plain Y label.
                .FPT.LabTranY = FormatHelpers.ReplaceAllOccurrences(0, .FuncSym(.FPT.YTransNo), StringTable2.GetText(3920), .FPT.LabY)

                .FPT.XVar = .XVar
                .FPT.LabX = ExportHelpers.BuildLabel(.VariableNames, 0, 0, .XVar)
                ' X always gets transform number 6, and its transformed label is the raw label
                ' unchanged.
                .FPT.XTransNo = 6
                .FPT.LabTranX = .FPT.LabX

                ' Initialize variables
                .FPT.ModelClass = CInt(_settingCells(45).Values(0))
                ' ModelClass decides how the term codes in Inn are filled.
                Select Case .FPT.ModelClass

                    ' Class 0 does not ReDim Add, Inn or Mult and does not change InnLimit. The
                    ' initialisation loop below therefore works with whatever those already hold.
                    Case 0

                    Case 1
                        ' Class 1 has one group of up to 16 terms, and every slot may hold a term.
                        .FPT.InnLimit = 16
                        .FPT.InnNumerLimit = 16

                        ReDim .FPT.Add(.FPT.InnLimit)
                        ReDim .FPT.Inn(.FPT.InnLimit)
                        ReDim .FPT.Mult(.FPT.InnLimit)

                        Dim i As Integer
                        ' i counts the checked boxes, so the codes are packed into Inn(1), Inn(2),
                        ' … in the fixed order of the checks below. Slots left over stay 0 from
                        ' the ReDim, and Inn(0) is never used. For example, if only cells 20 and
                        ' 16 are checked, the result is Inn(1)=6, Inn(2)=2 and Inn(3..16)=0.
                        i = 0
                        If CBool(_settingCells(20).Values(0)) Then
                            i = i + 1
                            .FPT.Inn(i) = 6
                        End If
                        If CBool(_settingCells(21).Values(0)) Then
                            i = i + 1
                            .FPT.Inn(i) = 7
                        End If
                        If CBool(_settingCells(22).Values(0)) Then
                            i = i + 1
                            .FPT.Inn(i) = 8
                        End If
                        If CBool(_settingCells(18).Values(0)) Then
                            i = i + 1
                            .FPT.Inn(i) = 4
                        End If
                        If CBool(_settingCells(19).Values(0)) Then
                            i = i + 1
                            .FPT.Inn(i) = 5
                        End If
                        If CBool(_settingCells(16).Values(0)) Then
                            i = i + 1
                            .FPT.Inn(i) = 2
                        End If
                        If CBool(_settingCells(17).Values(0)) Then
                            i = i + 1
                            .FPT.Inn(i) = 3
                        End If
                        If CBool(_settingCells(15).Values(0)) Then
                            i = i + 1
                            .FPT.Inn(i) = 1
                        End If

                        ' The second run of checkboxes continues packing from the current i, so
                        ' these codes follow straight after any codes from the first run.
                        If CBool(_settingCells(110).Values(0)) Then
                            i = i + 1
                            .FPT.Inn(i) = 24
                        End If
                        If CBool(_settingCells(111).Values(0)) Then
                            i = i + 1
                            .FPT.Inn(i) = 25
                        End If
                        If CBool(_settingCells(112).Values(0)) Then
                            i = i + 1
                            .FPT.Inn(i) = 26
                        End If
                        If CBool(_settingCells(113).Values(0)) Then
                            i = i + 1
                            .FPT.Inn(i) = 22
                        End If
                        If CBool(_settingCells(114).Values(0)) Then
                            i = i + 1
                            .FPT.Inn(i) = 23
                        End If
                        If CBool(_settingCells(115).Values(0)) Then
                            i = i + 1
                            .FPT.Inn(i) = 20
                        End If
                        If CBool(_settingCells(116).Values(0)) Then
                            i = i + 1
                            .FPT.Inn(i) = 21
                        End If
                        If CBool(_settingCells(117).Values(0)) Then
                            i = i + 1
                            .FPT.Inn(i) = 19
                        End If

                    Case 2

                        .FPT.InnLimit = 16
                        ' Class 2 splits the 16 slots into two halves of 8, which matches
                        ' InnNumerLimit = 8.
                        .FPT.InnNumerLimit = 8

                        ReDim .FPT.Add(.FPT.InnLimit)
                        ReDim .FPT.Inn(.FPT.InnLimit)
                        ReDim .FPT.Mult(.FPT.InnLimit)

                        Dim i As Integer
                        ' The first group (cells 37–44) packs into slots 1 to 8.
                        i = 0
                        If CBool(_settingCells(42).Values(0)) Then
                            i = i + 1
                            .FPT.Inn(i) = 6
                        End If
                        If CBool(_settingCells(43).Values(0)) Then
                            i = i + 1
                            .FPT.Inn(i) = 7
                        End If
                        If CBool(_settingCells(44).Values(0)) Then
                            i = i + 1
                            .FPT.Inn(i) = 8
                        End If
                        If CBool(_settingCells(40).Values(0)) Then
                            i = i + 1
                            .FPT.Inn(i) = 4
                        End If
                        If CBool(_settingCells(41).Values(0)) Then
                            i = i + 1
                            .FPT.Inn(i) = 5
                        End If
                        If CBool(_settingCells(38).Values(0)) Then
                            i = i + 1
                            .FPT.Inn(i) = 2
                        End If
                        If CBool(_settingCells(39).Values(0)) Then
                            i = i + 1
                            .FPT.Inn(i) = 3
                        End If
                        If CBool(_settingCells(37).Values(0)) Then
                            i = i + 1
                            .FPT.Inn(i) = 1
                        End If

                        ' i is forced to 8 whatever the first group filled, so the second group
                        ' (cells 6–13) always starts at slot 9. For example, if only cells 43 and
                        ' 12 are checked, the result is Inn(1)=7, Inn(2..8)=0, Inn(9)=7 and the
                        ' rest 0.
                        i = 8
                        If CBool(_settingCells(11).Values(0)) Then
                            i = i + 1
                            .FPT.Inn(i) = 6
                        End If
                        If CBool(_settingCells(12).Values(0)) Then
                            i = i + 1
                            .FPT.Inn(i) = 7
                        End If
                        If CBool(_settingCells(13).Values(0)) Then
                            i = i + 1
                            .FPT.Inn(i) = 8
                        End If
                        If CBool(_settingCells(9).Values(0)) Then
                            i = i + 1
                            .FPT.Inn(i) = 4
                        End If
                        If CBool(_settingCells(10).Values(0)) Then
                            i = i + 1
                            .FPT.Inn(i) = 5
                        End If
                        If CBool(_settingCells(7).Values(0)) Then
                            i = i + 1
                            .FPT.Inn(i) = 2
                        End If
                        If CBool(_settingCells(8).Values(0)) Then
                            i = i + 1
                            .FPT.Inn(i) = 3
                        End If
                        If CBool(_settingCells(6).Values(0)) Then
                            i = i + 1
                            .FPT.Inn(i) = 1
                        End If
                End Select

                ' Initial values
                For i As Integer = 1 To .FPT.InnLimit
                    ' Each term starts with an additive offset of 0 and a multiplier of 1, which
                    ' leaves it unchanged. Index 0 is not touched.
                    .FPT.Add(i) = 0
                    .FPT.Mult(i) = 1
                Next

                ' Numerics
                .FPT.Azero = MathHelper.ReadDouble(_settingCells(51).Values(0))

                ' A non-numeric entry in cell 71 falls back to Sqrt(1.570796326794895), which is
                ' about 1.2533, rather than being parsed.
                If IsNumeric(_settingCells(71).Values(0)) Then
                    .ScaleFactor = MathHelper.ReadDouble(_settingCells(71).Values(0))
                Else
                    .ScaleFactor = Sqrt(1.570796326794895)
                End If

                .Lambda = MathHelper.ReadDouble(_settingCells(46).Values(0))
                .LambdaIncrease = MathHelper.ReadDouble(_settingCells(47).Values(0))
                .LambdaDecrease = MathHelper.ReadDouble(_settingCells(48).Values(0))
                .NashPhi = MathHelper.ReadDouble(_settingCells(49).Values(0))

                ' Error checking
                If .Lambda < 1.0E-9 Or .Lambda > 1000 Then
                    .FormError = ReportSettings.Messages(578)
                    Return
                End If

                If .LambdaDecrease < 1.0E-9 Or .LambdaDecrease > 1000 Then
                    .FormError = ReportSettings.Messages(579)
                    Return
                End If

                If .LambdaIncrease < 1.0E-9 Or .LambdaIncrease > 1000 Then
                    .FormError = ReportSettings.Messages(580)
                    Return
                End If

                If .NashPhi < 0 Or .NashPhi > 100 Then
                    .FormError = ReportSettings.Messages(581)
                    Return
                End If

                ' The iteration limit is parsed as a double and then converted with CInt, which
                ' rounds it.
                .MaxIters = CInt(MathHelper.ReadDouble(_settingCells(50).Values(0)))

                ' Percentiles
                .ShowPercentiles = CInt(_settingCells(65).Values(0))

                ' Normality Test
                .ShowNormalityTest = CInt(_settingCells(64).Values(0))

                ' Iteration Details
                .ShowIters = CInt(_settingCells(56).Values(0))

                ' ShowRS comes from cell 55, the same cell read for NumFpts below.
                .ShowRS = CInt(_settingCells(55).Values(0))

                ' Parameter search - not used
                .ShowSearch = 0

                ' ShowEstimation
                .ShowEstimation = CInt(_settingCells(53).Values(0))

                ' High Precision Reports
                .ShowHighPrecision = CInt(_settingCells(62).Values(0))

                ' Show AOV
                .ShowAOV = CInt(_settingCells(61).Values(0))

                ' Show Correlations
                .ShowCorrs = CInt(_settingCells(57).Values(0))

                ' Show residual listing
                .ShowResid = CInt(_settingCells(58).Values(0))

                ' Get confidence limit
                .FPT.Alpha = MathHelper.ReadDouble(_settingCells(54).Values(0))
                ' The cell holds a confidence level in percent, and it is turned into a tail
                ' probability. For example, 95 gives (100 − 95) / 100 = 0.05.
                .FPT.Alpha = (100 - .FPT.Alpha) / 100

                ' Each store setting is parsed into a variable reference that says where fitted
                ' values, residuals and confidence limits will be written.
                .StoreYhat = ParserHelpers.ParseVariable(0, _settingCells(83).Values(0))
                .StoreResid = ParserHelpers.ParseVariable(0, _settingCells(84).Values(0))
                .StoreLCL = ParserHelpers.ParseVariable(0, _settingCells(85).Values(0))
                .StoreUCL = ParserHelpers.ParseVariable(0, _settingCells(86).Values(0))

                ' StoreFlag is the sum of the four store targets, so it is 0 when all four are 0.
                .StoreFlag = .StoreYhat + .StoreResid + .StoreLCL + .StoreUCL

                .ShowProbPlotRaw = CInt(_settingCells(89).Values(0))
                .ShowProbPlotTrans = CInt(_settingCells(90).Values(0))
                .ShowFuncPlotRaw = CInt(_settingCells(59).Values(0))
                .ShowFuncPlotTrans = CInt(_settingCells(60).Values(0))
                .ShowResidPlotRaw = CInt(_settingCells(87).Values(0))
                .ShowResidPlotTrans = CInt(_settingCells(88).Values(0))

                ' The number of function points is read as a double and rounded with CInt.
                .FPT.NumFpts = CInt(MathHelper.ReadDouble(_settingCells(55).Values(0)))

                ' Check on transformations
                If .FPT.YTransNo = 6 Then
                    .ShowProbPlotTrans = 0
                    .ShowResidPlotTrans = 0
                    .ShowFuncPlotTrans = 0
                End If

                ' The parameter count starts at zero, and the parameter arrays are sized to
                ' MaxBetas so that later code can add parameters up to that bound.
                .FPT.NumParms = 0
                ReDim .FPT.Beta(.MaxBetas)
                ReDim .FBeta(.MaxBetas)
                ReDim .FPT.FixedBound(.MaxBetas)

                ' Set up value types (Y and X)
                .NumVars = 2
                ' Vt uses slots 1 and 2, with X first and Y second. Slot 0 is unused.
                ReDim .Vt(.NumVars)

                .Vt(1).VarNo = .XVar
                .Vt(2).VarNo = .YVar

                ' Check sample size
                Dim RowDim As Integer
                ' The last data row of the sheet bounds the search for filled rows in each
                ' variable.
                RowDim = ExportHelpers.GetLastDataRow()
                ' Get # Observations from the Y variable
                Dim MaxObs As Integer
                ' MaxObs is seeded with Y's count, and the loop then keeps the larger of the X and
                ' Y counts. For example, if X is filled to row 40 and Y to row 37, NumObs becomes
                ' 40.
                MaxObs = ExportHelpers.FindLastFilledRow(.YVar, RowDim)

                For i As Integer = 1 To .NumVars
                    Dim NumObs As Integer
                    NumObs = ExportHelpers.FindLastFilledRow(.Vt(i).VarNo, RowDim)
                    If NumObs > MaxObs Then
                        MaxObs = NumObs
                    End If
                Next

                ' LabX is replaced by the column label here, after LabTranX was copied from the
                ' earlier BuildLabel value. The two labels can therefore differ.
                .FPT.LabX = ReportSettings.ColumnLabels(.XVar)
                .FPT.NumObs = MaxObs
                ' At least two observations are required. With fewer, the method returns before
                ' the iteration log is set up.
                If .FPT.NumObs < 2 Then
                    .FormError = StringTable2.GetText(824025)
                    Return
                End If

                ' The iteration log holds up to 50 lines. Its line count and the iteration counter
                ' both start at zero before fitting begins.
                .MaxIterLines = 50
                ReDim .Iter(.MaxIterLines)
                .NumIterLines = 0

                .Iteration = 0

            End With
        End Sub
    End Class
End Namespace
