' Runs a regression procedure and fits its models. Run stores the panel's records and form, loads
' the label texts, parses the model formula, then builds the model data and runs the regression,
' both working on the shared _summary and _subModel. A non-empty FormError stops the run with a
' note before any report is written; otherwise the report sections are written in a fixed order.
' FitCountModel is a Newton-style fit of a count model with a dispersion term, filling the
' sub-model's coefficients, fit criteria and per-row residuals. BuildNormalEquations solves a
' weighted least-squares problem through the inverted X'WX matrix.
Imports System.Math
Imports Charting

Namespace BRAVATRO

Partial Public NotInheritable Class GeoRegCode

    Private _bestVariable As Integer
    Private _coefficientBuffer() As Double
    Private _factorTypes() As StatisticalTypes.FactorType
    Private _columnGap As Integer
    Private _formatStrings() As String
    Private _currentDf As Double
    ''' <summary>
    ''' The panel whose notes box receives error text, set by Run before any step executes.
    ''' </summary>
    Private _panelForm As PanelFrm
    Private Factors() As StatisticalTypes.FactorType
    Private _alphaDisplacement As Double
    Private _categoryTypes As Statistics.MLCatType
    Private _header As PlotData.HeType
    Private _numSubTerms As Integer
    Private _activeXCount As Integer
    Private _rowsOnPage As Integer
    Private _defaultAmount As Double
    Private _iterationLimit As Integer
    Private VarMaximums() As Double
    Private _rowCount As Integer
    Private VarTotals() As Double
    Private VarMinimums() As Double
    Private _currentModel As GeoSubModelType
    Private _bestModel As GeoSubModelType
    Private _status As Integer
    ''' <summary>
    ''' The panel's records as handed to Run; the array reference is stored, not copied element by
    ''' element.
    ''' </summary>
    Private _dataRecords() As PlotData.VariableInfo
    Private _dataPoints() As DataPoint
    Private _detailSteps() As GeoSSDetType
    Private SubsetSums() As GeoSSSumType
    ''' <summary>
    ''' Filled by LoadLabelTexts, indexed from 1; index 1 becomes the page title in Run.
    ''' </summary>
    Private _labelTexts() As String
    Private _rulers() As PlotData.RulerType
    Private SectionCount As Integer
    Private _sectionLists() As PlotData.SectionListType
    Private _isStepwise As Integer
    Private _elementCount As Integer
    Private TFactors() As StatisticalTypes.FactorType
    Private _valueCount As Integer
    Private _valueTypes() As ValueModule.ValueType
    Private _priorWeight As Double
    Private _factorNames() As String
    Private _rawValues() As Object
    Private _filteredFactors() As StatisticalTypes.FactorType
    Private _scaleBuffer() As Double
    ' The regression and its fitted model, which Run hands from step to step.
    Private _summary As GeoRegSumType
    Private _subModel As GeoSubModelType

    ''' <summary>
    ''' Newton fit of a count model with a dispersion term. Beta(0) is the dispersion and
    ''' Beta(1..NumActiveXs) are slopes on the design columns (JDX) picked through IXD. Rows 1..NumRows.Total
    ''' of MySection are read, and every row gets a fitted value.
    ''' </summary>
    Private Sub FitCountModel(ByRef MyRowSum As GeoRegSumType, ByRef MySubModel As GeoSubModelType, ByRef MySection() As DataPoint, ByRef w_Frm As PanelFrm)
        Dim i, j, k, l, TempIteration, u2 As Integer
        Dim TempReal, LastLogLike, u, v, WW As Double
        Dim SumLogFactorialY, SumX, SumXLF, SumC0, WSum, SumLogMuFactorialY, SumXLMuFactorial As Double
        Dim Mu As Double
        Dim DevI As Double
        Dim SampleMean, LogMean As Double
        Dim temp1, MuFactorial, log_Mu_plus_X, x_Over_Mu As Double
        Dim Diff As Double
        Dim MinDisp As Double
        Dim Det As Double
        Dim Grad() As Double
        Dim Factor() As Double
        Dim GradOutput As Boolean

        ' Index 0 of Beta and BetaNew is the dispersion and indices 1..NumActiveXs are the slopes,
        ' so both arrays need NumActiveXs+1 slots.
        ReDim MySubModel.Beta(MySubModel.NumActiveXs)
        ReDim MySubModel.BetaNew(MySubModel.NumActiveXs)

        ' Factor is filled from 1 upward by a counter of valid rows, so sizing it to the total row
        ' count always leaves room.
        ReDim Factor(MyRowSum.NumRows.Total)

        ' start NB ML, modeled from original RENLEVO code

        For i = 0 To MySubModel.NumActiveXs
            MySubModel.Beta(i) = 0.0#
            MySubModel.BetaNew(i) = 0.0#
        Next i
        ' The dispersion starts at the fixed AlphaDisp when AlphaDispFlag is 1 and at 1.0
        ' otherwise; the first slope starts at 1.0 and the rest at 0.
        If MyRowSum.AlphaDispFlag = 1 Then
            MySubModel.BetaNew(0) = MyRowSum.AlphaDisp
        Else
            MySubModel.BetaNew(0) = 1.0#
        End If
        If MySubModel.NumActiveXs > 0 Then MySubModel.BetaNew(1) = 1.0#
        LastLogLike = 0.0#
        MySubModel.PctDiffLL = 0.0#
        GradOutput = False
        ' Passes run for k = 0..MaxIterations, so up to MaxIterations+1 passes. Each pass first
        ' copies BetaNew into Beta, which means the step computed at the end of a pass is only
        ' used on the next pass.
        For k = 0 To CInt(MyRowSum.MaxIterations)
            MySubModel.Iterations = k
            For i = 0 To MySubModel.NumActiveXs
                MySubModel.Beta(i) = MySubModel.BetaNew(i)
            Next i

            AppHelpers.Tick()

            'Initialize variables and arrays
            TempIteration = 0
            ' ReDim zeroes the gradient and Hessian, so each pass sums its row contributions from
            ' scratch.
            ReDim MySubModel.Grad(MySubModel.NumActiveXs)
            ReDim MySubModel.Hess(MySubModel.NumActiveXs, MySubModel.NumActiveXs)
            For i = 0 To MySubModel.NumActiveXs
                MySubModel.Grad(i) = 0.0#
                For j = 0 To MySubModel.NumActiveXs
                    MySubModel.Hess(i, j) = 0.0#
                Next j
            Next i
            SumLogFactorialY = MySubModel.SumLogFactorialY
            SumX = 0.0#
            SumXLF = 0.0#
            SumC0 = 0.0#
            SumLogMuFactorialY = 0.0#
            SumXLMuFactorial = 0.0#
            WSum = 0.0#
            MyRowSum.DevP = 0.0#
            MyRowSum.Pearson = 0.0#
            ' Mu holds the dispersion alpha, not a row mean. MuFactorial is 1/alpha and MinDisp is
            ' 1/alpha²; for alpha = 0.5 they are 2 and 4. With alpha = 0 both stay 0, which avoids
            ' dividing by zero.
            Mu = MySubModel.Beta(0)

            If (Mu = 0.0#) Then
                MuFactorial = 0.0#
                MinDisp = 0.0#
            Else
                MuFactorial = 1 / Mu
                MinDisp = MuFactorial * MuFactorial
            End If

            Diff = 0.0#
            ' Diff is log(alpha) and feeds SumC0; it stays 0 when alpha is not positive.
            If (Mu > 0.0#) Then Diff = Log(Mu)

            For j = 1 To MyRowSum.NumRows.Total

                ' The linear predictor is the offset LnT plus each slope times the design column
                ' selected through IXD(i).
                temp1 = 0.0#
                With MySection(j)
                    temp1 = .LnT
                    For i = 1 To MySubModel.NumActiveXs
                        temp1 = temp1 + MySubModel.Beta(i) * .JDX(MySubModel.IXD(i))
                    Next i
                    ' Exp of a value above about 709.78 overflows a Double, so at 700 or more the
                    ' prediction is capped at 1E+300.
                    If (temp1 < 700.0#) Then
                        .Predicted = Exp(temp1)
                    Else
                        .Predicted = 1.0E+300
                    End If

                    ' Despite its name, this is the standard deviation sqrt(mu + alpha·mu²). For
                    ' mu = 4 and alpha = 0.5 it is sqrt(4 + 8) ≈ 3.46. Abs keeps Sqrt defined if
                    ' alpha is negative.
                    SampleMean = Sqrt(Abs(.Predicted + MySubModel.Beta(0) * .Predicted * .Predicted))

                    ' Only rows with YVar and FVar both 0 enter the likelihood, gradient and
                    ' Hessian; every other row gets the marker residuals.
                    If (.YVar = 0) And (.FVar = 0) Then

                        TempIteration = TempIteration + 1
                        ' On the first pass only, the row weight F is recorded in the order the
                        ' valid rows appear.
                        If MySubModel.Iterations = 0 Then Factor(TempIteration) = .F

                        .Residual = .D - .Predicted
                        ' Rows with a zero prediction keep their raw Residual but add nothing to
                        ' the sums, weights or residual statistics.
                        If (.Predicted > 0.0#) Then

                            WSum = WSum + .F

                            If (SampleMean > 0.0#) Then
                                .PearsonResidual = .Residual / SampleMean
                            Else : .PearsonResidual = .Residual
                            End If

                            ' LogMean is 1 + alpha·mu; for alpha = 0.5 and mu = 4 it is 3.
                            LogMean = 1.0# + Mu * .Predicted

                            log_Mu_plus_X = Log(LogMean)
                            ' These three weighted sums form the log-likelihood assembled after
                            ' the row loop: SumX − SumLogFactorialY − SumXLF + SumC0. SumXLF adds
                            ' (y + 1/alpha)·log(1 + alpha·mu) and SumC0 adds y·(eta + log alpha).
                            SumX = SumX + .F * XLogFactorialY(.D, MuFactorial)
                            SumXLF = SumXLF + .F * (.D + MuFactorial) * log_Mu_plus_X

                            SumC0 = SumC0 + .F * .D * (temp1 + Diff)

                            ' Deviance parts: the first sum adds f·y·log(y/mu) and the second adds
                            ' f·(y + 1/alpha)·log((1 + alpha·y)/(1 + alpha·mu)). A zero count
                            ' skips the first term because y/mu is not positive.
                            If (.Predicted > 0.0#) Then
                                x_Over_Mu = .D / .Predicted
                                If (x_Over_Mu > 0.0#) Then SumLogMuFactorialY = SumLogMuFactorialY + .F * .D * Log(x_Over_Mu)
                            End If

                            If (LogMean > 0.0#) Then
                                x_Over_Mu = (1.0# + Mu * .D) / LogMean
                                If (x_Over_Mu > 0.0#) Then SumXLMuFactorial = SumXLMuFactorial + .F * (.D + MuFactorial) * Log(x_Over_Mu)
                            End If

                            ' The i = 0 case runs first, so it reads log(1 + alpha·mu) from
                            ' log_Mu_plus_X before the slope cases reuse that variable, and
                            ' x_Over_Mu, as scratch for design values.
                            For i = 0 To MySubModel.NumActiveXs
                                ' This code forms the gradient.
                                Select Case i
                                    Case 0
                                        u = 0.0#
                                        If .D > 0.0# Then
                                            ' u sums 1/(m + 1/alpha) for m = 0..y−1. For y = 2 and
                                            ' alpha = 0.5 that is 1/2 + 1/3 ≈ 0.833. CInt rounds
                                            ' y−1, so a non-integer count is rounded.
                                            For u2 = 0 To CInt(.D - 1)
                                                u = u + 1.0# / (u2 + MuFactorial)
                                            Next u2
                                        End If
                                        v = log_Mu_plus_X - u
                                        WW = v * MinDisp
                                        ' The dispersion gradient adds f·(v/alpha² + (y −
                                        ' mu)/(alpha·(1 + alpha·mu))). Hess(0,0) adds f·(WW² +
                                        ' mu/(alpha²·(1 + alpha·mu))), which is never negative.
                                        If Mu > 0.0# And LogMean > 0.0# Then MySubModel.Grad(0) = MySubModel.Grad(0) + .F * (WW + (.D - .Predicted) / (Mu * LogMean))
                                        u = WW * WW
                                        If LogMean > 0.0# Then u = u + .Predicted * MinDisp / LogMean
                                        MySubModel.Hess(0, 0) = MySubModel.Hess(0, 0) + .F * u
                                    Case Else
                                        x_Over_Mu = .JDX(MySubModel.IXD(i))
                                        ' The slope gradient adds f·x_i·(y − mu)/(1 + alpha·mu).
                                        ' The Hessian adds f·x_i·x_l·mu/(1 + alpha·mu) over l ≥ i
                                        ' and mirrors it. Hess(0,i) is never filled, so the
                                        ' dispersion and the slopes are stepped separately.
                                        MySubModel.Grad(i) = MySubModel.Grad(i) + .F * x_Over_Mu * ((.D - .Predicted) / LogMean)
                                        For l = i To MySubModel.NumActiveXs
                                            log_Mu_plus_X = .JDX(MySubModel.IXD(l))
                                            If LogMean > 0.0# Then
                                                MySubModel.Hess(i, l) = MySubModel.Hess(i, l) + .F * x_Over_Mu * log_Mu_plus_X * .Predicted / LogMean
                                                MySubModel.Hess(l, i) = MySubModel.Hess(i, l)
                                            End If
                                        Next l
                                End Select
                            Next i
                            ' The row deviance is y·log(y/mu) − (y − mu), which reduces to mu when
                            ' y = 0. The deviance residual is sqrt(2·DevI), given the sign of the
                            ' raw residual.
                            If .D = 0.0# Then
                                DevI = -.Residual
                            Else
                                DevI = .D * Log(.D / .Predicted) - .Residual
                            End If
                            MyRowSum.DevP = MyRowSum.DevP + .F * DevI
                            .DevianceResidual = Sqrt(Abs(DevI + DevI))
                            If (.Residual < 0.0#) Then .DevianceResidual = -.DevianceResidual
                        End If
                    Else
                        ' Rows with an invalid count or weight carry -1.7E+308 as a marker, and the same
                        ' marker flags undefined criteria below.
                        .DevianceResidual = -1.7E+308
                        .PearsonResidual = -1.7E+308
                        .Residual = -1.7E+308
                    End If
                End With
            Next j
            ' The log-likelihood is stored on the sub-model each pass.
            MySubModel.LogLike = SumX - SumLogFactorialY - SumXLF + SumC0

            ' This resets the previous log like so that we can test for convergence
            If MySubModel.Iterations = 0 Then
                LastLogLike = MySubModel.LogLike
                MySubModel.PctDiffLL = Abs(MySubModel.LogLike)
            ElseIf MySubModel.LogLike <> 0.0# Then
                MySubModel.PctDiffLL = Abs((LastLogLike - MySubModel.LogLike) / MySubModel.LogLike)
                If MySubModel.PctDiffLL < MyRowSum.MinBetaChange Then GradOutput = True
                LastLogLike = MySubModel.LogLike
            End If
            MySubModel.Deviance = 2.0# * (SumLogMuFactorialY - SumXLMuFactorial)
            ' LogLikeMax = Deviance/2 + LogLike; it keeps the −1.7E+308 marker if either input
            ' carries it.
            MySubModel.LogLikeMax = -1.7E+308
            If (MySubModel.Deviance <> -1.7E+308) And (MySubModel.LogLike <> -1.7E+308) Then
                MySubModel.LogLikeMax = MySubModel.Deviance / 2.0# + MySubModel.LogLike
                MyRowSum.LogLikeMax = MySubModel.LogLikeMax
            End If

            ' AIC1 counts only the NumActiveXs slopes, not the dispersion. The criteria below
            ' scale by WSum, the total weight of the fitted rows, and become markers when that
            ' total is 0.
            MySubModel.AIC1 = -2.0# * (MySubModel.LogLike - MySubModel.NumActiveXs)
            If WSum > 0.0# Then
                MySubModel.AICn = MySubModel.AIC1 / WSum
                MySubModel.BIC_R = MySubModel.Deviance - (WSum - MySubModel.NumActiveXs) * Log(WSum)
                MySubModel.BIC_L = -2.0# * MySubModel.LogLike + MySubModel.NumActiveXs * Log(WSum)
                MySubModel.BIC_Q = -2.0# * (MySubModel.LogLike - MySubModel.NumActiveXs * Log(MySubModel.NumActiveXs)) / WSum
            Else
                MySubModel.AICn = -1.7E+308
                MySubModel.BIC_R = -1.7E+308
                MySubModel.BIC_L = -1.7E+308
                MySubModel.BIC_Q = -1.7E+308
            End If
            With w_Frm
                ' A note is appended each pass with the iteration number and its log-likelihood.
                RichTextHelper.AppendNote(.RichTextBox_Notes, StringTable2.GetText(884118) & CStr(MySubModel.Iterations) & StringTable2.GetText(960674) & CStr(MySubModel.LogLike))
            End With

            TempReal = SumX - SumLogFactorialY - SumXLF + SumC0

            ' Only the slope block of the Hessian is copied and passed to InvertGaussJordan; row
            ' and column 0 are set apart and the dispersion entry is filled separately below.
            ReDim MySubModel.HessInv(MySubModel.NumActiveXs, MySubModel.NumActiveXs)
            For i = 1 To MySubModel.NumActiveXs
                MySubModel.HessInv(i, 0) = 0.0#
                MySubModel.HessInv(0, i) = 0.0#
                For j = 1 To MySubModel.NumActiveXs
                    MySubModel.HessInv(i, j) = MySubModel.Hess(i, j)
                Next j
            Next i

            MatrixPrinter.InvertGaussJordan(MySubModel.HessInv, MySubModel.NumActiveXs, Det, ReportSettings.Tolerance)

            ' With a free dispersion its step uses 1/Hess(0,0), or 0 when that is not positive.
            ' With the dispersion fixed (flag 1) the step is 0, so alpha stays at AlphaDisp.
            Select Case MyRowSum.AlphaDispFlag
                Case 0
                    ' disp is not fixed
                    If MySubModel.Hess(0, 0) > 0.0# Then
                        MySubModel.HessInv(0, 0) = 1.0# / MySubModel.Hess(0, 0)
                    Else
                        MySubModel.HessInv(0, 0) = 0.0#
                    End If
                Case 1
                    ' alpha is fixed
                    MySubModel.HessInv(0, 0) = 0.0#
            End Select

            ' AlphaDispFlag doubles as the start index, so a fixed dispersion skips row and column
            ' 0 of the step product.
            TempIteration = MyRowSum.AlphaDispFlag

            'Calculate Beta new
            ReDim Grad(MySubModel.NumActiveXs)
            For i = TempIteration To MySubModel.NumActiveXs
                For j = TempIteration To MySubModel.NumActiveXs
                    Grad(i) = Grad(i) + MySubModel.HessInv(i, j) * MySubModel.Grad(j)
                Next j
            Next i

            ' Grad(0) is already 0 when the flag is 1, since that loop starts at index 1; this
            ' assignment keeps the fixed dispersion unchanged.
            If MyRowSum.AlphaDispFlag = 1 Then Grad(0) = 0.0#
            ' Each coefficient is moved by HessInv times the gradient; because Hess accumulates
            ' positive information terms, the step is added rather than subtracted.
            For i = 0 To MySubModel.NumActiveXs
                MySubModel.BetaNew(i) = MySubModel.BetaNew(i) + Grad(i)
            Next i

            ' Thrown in because the first coefficient is negative about 1 time per thousand
            MySubModel.BetaNew(0) = Abs(MySubModel.BetaNew(0))

            ' This is a convergence criterion that stops the iteration if the previous likelihood was essentially the same as the current.
            If GradOutput Then Exit For
        Next
    End Sub

    ''' <summary>
    ''' Accumulates the weighted X'X and X'Y over rows 1..w_NumObs, with X indexed (variable, row).
    ''' It inverts X'X in place and multiplies by X'Y to get B. For x = 1, 2, y = 2, 4 and unit
    ''' weights, X'X = 5, X'Y = 10 and B(1) = 2. On return s_XPXi holds the inverse, and s_Code is
    ''' set to 0.
    ''' </summary>
    Private Sub BuildNormalEquations(ByRef w_NumObs As Integer, ByRef w_NumX As Integer, ByRef Y() As Double, ByRef X(,) As Double, ByRef W() As Double, ByRef B() As Double, ByRef s_XPXi(,) As Double, ByRef s_Code As Integer)
        '    Variables and Keywords
        '  w_NumObs Number of rows to be analyzed.
        '  w_NumX Number of independent variables.
        '  Y(i) Dependent variable for row i.
        '  X(j,i) Independent variable j for row i.
        '  W(i) Weight of row i.
        '  B(j) Regression coefficients.
        '  XPXi(j1,j2) The weighted (X'X)-Inverse matrix.

        Dim i, j, k As Integer
        Dim Det As Double
        Dim XPY() As Double

        s_Code = 0
        ' ReDim gives fresh zeroed arrays, so the sums start from zero and the caller's B and
        ' s_XPXi are replaced.
        ReDim s_XPXi(w_NumX, w_NumX)
        ReDim XPY(w_NumX)
        ReDim B(w_NumX)

        '' Calculating X'X and X'Y
        For i = 1 To w_NumObs
            For j = 1 To w_NumX
                ' Only the lower triangle (k ≤ j) is summed; the loop after the row pass mirrors
                ' it into the upper triangle.
                For k = 1 To j
                    s_XPXi(j, k) = s_XPXi(j, k) + W(i) * X(j, i) * X(k, i)
                Next k
                XPY(j) = XPY(j) + W(i) * X(j, i) * Y(i)
            Next j
        Next i
        For j = 1 To w_NumX
            For k = 1 To j
                s_XPXi(k, j) = s_XPXi(j, k)
            Next k
        Next j

        '' Calculating regression coefficients
        MatrixPrinter.InvertGaussJordan(s_XPXi, w_NumX, Det, ReportSettings.Tolerance)
        MatrixRoutines.MultiplyByMode(0, w_NumX, w_NumX, s_XPXi, XPY, B)

    End Sub

    ''' <summary>
    ''' Slots 1–25 and 35–37 come from the string table and 26–28 are empty strings. Slots 0 and
    ''' 29–34 are left unset. ReDim discards any earlier texts.
    ''' </summary>
    Private Sub LoadLabelTexts()
        ReDim _labelTexts(37)
        _labelTexts(1) = StringTable2.GetText(960697)
        _labelTexts(2) = StringTable2.GetText(960738)
        _labelTexts(3) = StringTable2.GetText(776224)
        _labelTexts(4) = StringTable2.GetText(776267)
        _labelTexts(5) = StringTable2.GetText(776330)
        _labelTexts(6) = StringTable2.GetText(775678)
        _labelTexts(7) = StringTable2.GetText(776381)
        _labelTexts(8) = StringTable2.GetText(776406)
        _labelTexts(9) = StringTable2.GetText(776441)
        _labelTexts(10) = StringTable2.GetText(767916)
        _labelTexts(11) = StringTable2.GetText(540382)
        _labelTexts(12) = StringTable2.GetText(776490)
        _labelTexts(13) = StringTable2.GetText(710027)
        _labelTexts(14) = StringTable2.GetText(776583)
        _labelTexts(15) = StringTable2.GetText(775615)
        _labelTexts(16) = StringTable2.GetText(620030)
        _labelTexts(17) = StringTable2.GetText(776618)
        _labelTexts(18) = StringTable2.GetText(606066)
        _labelTexts(19) = StringTable2.GetText(13672)
        _labelTexts(20) = StringTable2.GetText(597219)
        _labelTexts(21) = StringTable2.GetText(597250)
        _labelTexts(22) = StringTable2.GetText(776643)
        _labelTexts(23) = StringTable2.GetText(606759)
        _labelTexts(24) = StringTable2.GetText(703466)
        _labelTexts(25) = StringTable2.GetText(475126)
        _labelTexts(26) = ""
        _labelTexts(27) = ""
        _labelTexts(28) = ""
        _labelTexts(35) = StringTable2.GetText(768867)
        _labelTexts(36) = StringTable2.GetText(776778)
        _labelTexts(37) = StringTable2.GetText(960811)
    End Sub


    ''' <summary>
    ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
    ''' the panel, from which the steps read their inputs, and runs the steps the fragments hold in
    ''' their order (reading and set-up first).
    ''' </summary>
    Friend Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
        ' Records and Frm are kept in fields so later steps can read the inputs and write notes to
        ' the panel.
        _dataRecords = Records
        _panelForm = Frm
        LoadLabelTexts()
        ' The ruler and format-string arrays are recreated for each run with 14 and 15 slots.
        ReDim _rulers(13)
        ReDim _formatStrings(14)
        ' The first label text is the report's title, as in the other report headers.
        _header.PageTitle.Title = _labelTexts(1)
        ' The model statement (Mdl.InModel) becomes the term list BuildModelTerms reads (OutModel).
        ModelFitter.ParseModelFormula(_summary.Mdl)
        _summary.FormError = _summary.Mdl.FormError
        ' Each step runs only while FormError is still empty, so the first step to report an error
        ' stops all later ones.
        If Len(_summary.FormError) = 0 Then BuildModelData(_summary, _subModel)
        If Len(_summary.FormError) = 0 Then RunRegression(_summary, _subModel)
        ' On an error the message goes to the panel's notes and the run ends before any report
        ' section is written.
        If Len(_summary.FormError) > 0 Then
            RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, _summary.FormError)
            Exit Sub
        End If
        WriteModelReport(_summary, _subModel)
        ' The subset tables exist only when a subset search ran (SSType other than 0).
        If _summary.SSType <> 0 Then
            WriteSubsetTable(_summary, _subModel)
            WriteSubModelReport(_summary)
        End If
        ' These sections are written whatever SSType is, in this fixed order.
        WriteTermTests(_summary, _subModel)
        WriteCoefficientTable(_summary, _subModel)
        WriteCoefficients(_summary, _subModel)
        WriteEquation(_summary, _subModel)
        WriteSummaryReport(_summary)
        WriteRegressionReport(_summary, _subModel)
    End Sub
End Class
End Namespace
