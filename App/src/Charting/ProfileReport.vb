' Runs one step of a stepwise-style regression over the panel's records and writes the results as
' a formatted report. Run fixes the order of steps. ComputeMoments builds weighted means and
' corrected sums of squares and cross-products. InitializeModel checks the predictors and seeds
' the working matrix. PrepareSearch resets it from the sums. RunStep scores candidates through
' EvaluateRemoval and EvaluateEntering, and LocateOptimum turns the chosen column id into a
' predictor index. The methods pass their data through shared fields rather than parameters, so
' loop counters, matrix positions and page counters all depend on that order.
Namespace Charting
Friend NotInheritable Class ProfileReport

    Private stdDev As Double
    ''' <summary>
    ''' Copy of validRowsCount taken after the case loop; ComputeMoments's success test reads this
    ''' copy.
    ''' </summary>
    Private validCount2 As Integer
    ''' <summary>
    ''' -1 when a case that did not enter the sums has any predictor that is DBNull or equal to
    ''' -1.7E+308, otherwise 0.
    ''' </summary>
    Private allMissing As Integer
    Private stepScale As Double
    Private residualTemp As Double
    ''' <summary>
    ''' Set by ApplyRowValues for each accepted case; only a value of 0 lets the case enter the
    ''' sums.
    ''' </summary>
    Private recordCount As Integer
    Private obsIndex As Integer
    ''' <summary>
    ''' Counts accepted cases that were either used or had no predictor equal to DBNull or
    ''' -1.7E+308; copied into obsCount on success.
    ''' </summary>
    Private lastPrintedObs As Integer
    Private obsCount As Integer
    Private matrixCols As Integer
    Private matrixRows As Integer
    Private resultText As String
    Private weightSum As Double
    Private fullVarCount As Integer
    Private popCol As Integer
    Private popRow As Integer
    Private diagCol As Integer
    Private diagRow As Integer
    Private colLoop As Integer
    Private innerIndex As Integer
    Private varPosition As Integer
    Private fullCol As Integer
    Private fullRow As Integer
    Private innerLoop As Integer
    Private ssrSaved As Double
    Private partialCoef As Double
    Private probLevel As Double
    Private degFreedom As Double
    Private tValue As Double
    Private deltaValue As Double
    Private cpPercent As Double
    Private fRatio As Double
    Private meanSquare As Double
    Private rSquaredChange As Double
    Private ssrIncrement As Double
    Private crossCol As Integer
    Private crossRow As Integer
    Private pivotCol As Integer
    Private pivotRow As Integer
    ''' <summary>
    ''' 0 until ruler 9 has been applied in the current EvaluateEntering call, then -1.
    ''' </summary>
    Private rulerApplied As Integer
    Private stepVarName As String
    ''' <summary>
    ''' 0 makes an evaluator compute and print its rows without recording a candidate; any other
    ''' value lets it set optimumVariable.
    ''' </summary>
    Private searchType As Integer
    ''' <summary>
    ''' Largest rSquaredChange among included predictors in this call, reset by RunStep and printed
    ''' in its summary row.
    ''' </summary>
    Private maxRSquaredChange As Double
    ''' <summary>
    ''' Rows written since the last heading; 0 makes the evaluators open a new heading, and reaching
    ''' LayoutSettings.MaxCount forces a page break.
    ''' </summary>
    Private titleRowCount As Integer
    Private bestRemoveProb As Double
    Private bestEnterProb As Double
    Private minCp As Double
    Private meanSquareError As Double
    ''' <summary>
    ''' Number of cases that entered the sums, unweighted; every degree of freedom and the
    ''' descriptive standard deviation use it as n.
    ''' </summary>
    Private validRowsCount As Integer
    ''' <summary>
    ''' Number of predictors currently flagged in includedFlags, recounted at the start of each
    ''' RunStep.
    ''' </summary>
    Private includedCount As Integer
    Private rootMse As Double
    Private rSquared As Double
    ''' <summary>
    ''' depRow and depCol locate the dependent's diagonal entry; in workMatrix that entry is the
    ''' residual sum of squares of the current model.
    ''' </summary>
    Private depCol As Integer
    Private depRow As Integer
    ''' <summary>
    ''' Dependent's corrected sum of squares taken by PrepareSearch; R squared and the share columns
    ''' divide by it.
    ''' </summary>
    Private totalSs As Double
    Private actionText As String
    Private rowPointer As Integer
    Private modelText As String
    Private variableFound As Integer
    Private currentOptimum As Integer
    ''' <summary>
    ''' A column id taken from columnIds, not a predictor index; 0 means no candidate was chosen.
    ''' </summary>
    Private optimumVariable As Integer
    Private errorMessage As String
    ''' <summary>
    ''' -1 after ComputeMoments used at least one case with a positive weight total, otherwise 0;
    ''' Run stops on 0.
    ''' </summary>
    Private calcSucceeded As Integer
    ''' <summary>
    ''' -1 after InitializeModel rejects the input, otherwise 0.
    ''' </summary>
    Private setupFailed As Integer
    ''' <summary>
    ''' Predictor index (1 to varCount) of the variable acted on in the current step; 0 means none.
    ''' </summary>
    Private stepIndex As Integer
    Private printOption As Integer
    ''' <summary>
    ''' State for search method 2: 0 makes the next RunStep try entering, any other value makes it
    ''' try removal.
    ''' </summary>
    Private stepDirection As Integer
    Private reportOption As Integer
    ''' <summary>
    ''' Printed in the step heading and summary row; values below 1 add an extra title line in
    ''' PrintStepHeading.
    ''' </summary>
    Private stepNumber As Integer
    Private pageOption As Integer
    Private sectionCount As Integer
    Private printMode As Integer
    Private lastRow As Integer
    Private firstRow As Integer
    Private startOption As Integer
    ''' <summary>
    ''' 1 selects one table row per candidate; any other value gives one summary row per RunStep
    ''' call.
    ''' </summary>
    Private printAllSteps As Integer
    ''' <summary>
    ''' Margin for the cp rule: a candidate is chosen only when minCp falls below -cpTolerance.
    ''' </summary>
    Private cpTolerance As Double
    Private maxIterations As Integer
    ''' <summary>
    ''' 0 records only entering candidates, 1 only removal candidates, and also makes PrepareSearch
    ''' pivot in all predictors; 2 alternates by stepDirection, and any other value scores both by
    ''' cp.
    ''' </summary>
    Private searchMethod As Integer
    ''' <summary>
    ''' 0 copies the corrected sums into workMatrix in InitializeModel; any other value builds raw
    ''' cross-products there.
    ''' </summary>
    Private popModelFlag As Integer
    Private modelOption As Integer
    Private showDescriptives As Integer
    Private paramIndex As Integer
    Private maxColumn As Integer
    Private caseWeight As Double
    Private rowOffset As Integer
    Private filterOption As Integer
    ''' <summary>
    ''' Column in rawValues holding the case weight; 0 or less means every used case has weight 1.
    ''' </summary>
    Private weightColumn As Integer
    ''' <summary>
    ''' Index of the dependent, one past the predictors; Run and PrepareSearch both set it to
    ''' varCount + 1.
    ''' </summary>
    Private depIndex As Integer
    ''' <summary>
    ''' Number of variables summed by ComputeMoments; the matrices, means and includedFlags are
    ''' sized by it.
    ''' </summary>
    Private totalVarCount As Integer
    Private zeroCount As Integer
    ''' <summary>
    ''' Number of predictors; the search loops run over indexes 1 to varCount.
    ''' </summary>
    Private varCount As Integer
    Private rowsPerPage As Integer
    Private reportWriter As PlotData.HeType
    Private sectionList() As PlotData.SectionListType
    Private currentValue As ValueModule.ValueType
    Private valueRecords() As ValueModule.ValueType
    Private matWriter As MatrixPrinter.MatPrintType
    Private valueHolder As Object
    Private savedValue As ValueModule.ValueType
    Private tableSettings As PlotData.AnalysisRow
    Private cellValue As Object
    ''' <summary>
    ''' Tab rulers indexed 1 to 10, sized in Run and filled by DefineRulers.
    ''' </summary>
    Private rulers() As PlotData.RulerType
    ''' <summary>
    ''' Report and message texts, read only by fixed index throughout the class.
    ''' </summary>
    Private messages() As String
    ''' <summary>
    ''' For each predictor, the first predictor index carrying the same column id; used to detect
    ''' repeated ids.
    ''' </summary>
    Private positionMap() As Integer
    ''' <summary>
    ''' 0 or 1 per predictor for excluded or included; RunStep sums the flags and the evaluators
    ''' test for exactly 0 and exactly 1.
    ''' </summary>
    Private includedFlags() As Integer
    ''' <summary>
    ''' One case's values indexed by column id, sized to maxColumn and refilled by ApplyRowValues
    ''' for each case.
    ''' </summary>
    Private rawValues() As Object
    ''' <summary>
    ''' Working copy of the sums that the search pivots and reads; its dependent diagonal is the
    ''' current residual sum of squares.
    ''' </summary>
    Private workMatrix(,) As Double
    ''' <summary>
    ''' Corrected sums of squares and cross-products from ComputeMoments; the search keeps it
    ''' unchanged as the reference for ratios.
    ''' </summary>
    Private sscpMatrix(,) As Double
    Private sdValues() As Double
    Private means() As Double
    Private variableNames() As String
    Private labelText() As String
    ''' <summary>
    ''' Largest two-sided level at which EvaluateEntering may still record a predictor.
    ''' </summary>
    Private probToEnter As Double
    ''' <summary>
    ''' Running largest |t| among entering candidates that passed probToEnter.
    ''' </summary>
    Private maxEnterT As Double
    Private minRemoveT As Double
    ''' <summary>
    ''' Level above which EvaluateRemoval may record a predictor for removal.
    ''' </summary>
    Private probToRemove As Double
    Private dataRecords() As PlotData.VariableInfo
    Private panel As BRAVATRO.PanelFrm
    Private selectedFlags() As Integer
    ''' <summary>
    ''' Column id of each variable by index; used to read rawValues and to identify the chosen
    ''' variable.
    ''' </summary>
    Private columnIds() As Integer
    Private columnLabels() As String
    Private extraData As Object

    ''' <summary>
    ''' Maps optimumVariable back to its predictor index in stepIndex, so the next heading and
    ''' summary can name it. The scan runs over every predictor without stopping, but
    ''' InitializeModel has rejected repeated ids, so at most one index matches. If the id is
    ''' absent, variableFound stays 0 and stepIndex keeps its previous value. Example: columnIds 7,
    ''' 3, 9 and optimumVariable 9 give stepIndex 3.
    ''' </summary>
    Private Sub LocateOptimum()
        'Locate current value in heid array
        Call AppHelpers.Tick()

        currentOptimum = optimumVariable
        If currentOptimum <> 0 Then
            'Locate current value in idarray
            variableFound = 0
            For paramIndex = 1 To varCount
                If currentOptimum = columnIds(paramIndex) Then  'idarray(i,1)
                    stepIndex = paramIndex
                    variableFound = 1
                End If
            Next
        Else
            ' 0 tells PrintStepHeading and RunStep to print messages(53) instead of a variable
            ' name.
            stepIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Writes a dialog section: the title line, then one cell listing the labels of predictors
    ''' flagged in includedFlags, joined by separator text 280137. With labels A, B, C and flags 1,
    ''' 0, 1 the cell reads A, separator, C; with nothing included the cell is empty.
    ''' </summary>
    Private Sub PrintModelTitle() '*
        '------------------------------------------------------------------------------
        'Print title & model being fit
        '------------------------------------------------------------------------------
        'Open Dialog Section
        Call ReportPrinter.SetPosition(reportWriter, 1, 1)
        Call ReportPrinter.Commit(reportWriter)
        reportWriter.FirstSectionTitle = 1

        'Print Title
        Call ReportPrinter.WriteTitle(StringTable2.GetText(1200417), 0, reportWriter)

        Call ReportPrinter.SetPosition(reportWriter, 0, 0)
        modelText = ""
        For paramIndex = 1 To varCount
            If includedFlags(paramIndex) <> 0 Then
                ' The first label goes in bare, so the separator appears only between labels.
                If Len(modelText) = 0 Then
                    modelText = columnLabels(paramIndex)
                Else
                    modelText = modelText & StringTable2.GetText(280137) & _
                                columnLabels(paramIndex)
                End If
            End If
        Next
        Call ReportPrinter.WriteCell(modelText, 0, reportWriter)
        modelText = ""       'Close dialog section

        Call ReportPrinter.Commit(reportWriter)
    End Sub

    ''' <summary>
    ''' Starts a page for the one-row-per-call summary table that RunStep writes when printAllSteps
    ''' is not 1. It writes a title under ruler 1, then two heading rows under ruler 3. RunStep
    ''' calls it after EndTable once titleRowCount reaches the page limit.
    ''' </summary>
    Private Sub PrintGroupHeading() '*
        reportWriter.TitleRuler = rulers(6)
        Call ReportPrinter.PrintReport(reportWriter)
        Call ReportPrinter.ApplyTabsToSelection(rulers(1), reportWriter)
        'Print Variable Names
        Call ReportPrinter.SetPosition(reportWriter, 1, 1)
        Call ReportPrinter.WriteTitle(messages(70), 0, reportWriter)
        Call ReportPrinter.Commit(reportWriter)
        'Print Group IDs
        Call ReportPrinter.ApplyTabsToSelection(rulers(3), reportWriter)
        'Full border, don't center in column
        Call ReportPrinter.SetPosition(reportWriter, 1, 0)
        Call ReportPrinter.WriteCell(messages(58), 0, _
                                     "", 0, "", 0, "", 0, "", 0, messages(75), 0, reportWriter)
        'No border, center in column
        Call ReportPrinter.SetPosition(reportWriter, 1, 1)
        Call ReportPrinter.WriteCell(messages(74), 0, _
                                     messages(76), 0, _
                                     messages(7), 0, _
                                     messages(30), 0, _
                                     messages(48), 0, _
                                     messages(29), 0, reportWriter)
        Call ReportPrinter.SetPosition(reportWriter, 0, 0)
        'Increment row pointer
        rowPointer = rowPointer + 4
    End Sub

    ''' <summary>
    ''' Writes the heading for one step of the per-candidate tables. The step line names the action
    ''' and variable taken from stepIndex, then two rows of column headings are written under ruler
    ''' 8. Both evaluators call it whenever titleRowCount is 0, so it opens every page of candidate
    ''' rows.
    ''' </summary>
    Private Sub PrintStepHeading() '*
        '------------------------------------------------------------
        ' This program creates the parameter title to be printed with each
        ' fixed value observation.
        '------------------------------------------------------------
        Call AppHelpers.Tick()
        reportWriter.TitleRuler = rulers(6)
        Call ReportPrinter.PrintReport(reportWriter)
        Call ReportPrinter.ApplyTabsToSelection(rulers(1), reportWriter)
        ' The wording depends on whether the stepped variable is currently included, and its name
        ' is wrapped between two copies of separator text 50052.
        If stepIndex = 0 Then
            actionText = messages(53)
        Else
            actionText = variableNames(stepIndex)
            If includedFlags(stepIndex) = 0 Then
                actionText = messages(55) & StringTable2.GetText(50052) & actionText & StringTable2.GetText(50052) & messages(56)
            Else
                actionText = messages(54) & StringTable2.GetText(50052) & actionText & StringTable2.GetText(50052) & messages(61)
            End If
        End If

        Call ReportPrinter.SetPosition(reportWriter, 1, 1)
        ' Before the first step the messages(70) title is committed as its own line ahead of the
        ' step line.
        If stepNumber < 1 Then
            Call ReportPrinter.WriteCell(messages(70), 0, reportWriter)
            Call ReportPrinter.Commit(reportWriter)
        End If
        Call ReportPrinter.WriteCell(messages(49) & CStr(stepNumber) & StringTable2.GetText(279486) & _
                                     actionText, 0, reportWriter)

        Call ReportPrinter.Commit(reportWriter)
        Call ReportPrinter.ApplyTabsToSelection(rulers(8), reportWriter)
        ' The first heading row is written without underline and the second with Underline -1, so
        ' only the lower row is ruled; each row has eight cells, the same count as the candidate
        ' rows.
        reportWriter.Underline = 0
        Call ReportPrinter.WriteCell("", 0, "", 0, messages(52), 0, _
                                     messages(30), 0, messages(30), 0, _
                                     "", 0, messages(28), 0, _
                                     messages(35), 0, reportWriter)
        reportWriter.Underline = -1
        Call ReportPrinter.WriteCell(messages(8), 0, _
                                     messages(7), 0, _
                                     messages(43), 0, _
                                     messages(31), 0, _
                                     messages(29), 0, _
                                     messages(25), 0, _
                                     messages(27), 0, _
                                     messages(48), 0, reportWriter)
        Call ReportPrinter.SetPosition(reportWriter, 0, 0)
        'Increment row pointer
        rowPointer = rowPointer + 4
    End Sub

    ''' <summary>
    ''' Writes one cell with R squared and root MSE for the model in workMatrix. Both evaluators
    ''' call it to close a full page of candidate rows. RunStep calls it after the candidates when
    ''' printAllSteps is 1.
    ''' </summary>
    Private Sub PrintStepSummary() '*
        '------------------------------------------------------------
        'This program prints most of the output of the regression program
        '------------------------------------------------------------
        rowPointer = rowPointer + 1
        ' R squared is the share of totalSs the model removes: totalSs 100 and residual 32 give
        ' 0.68. It is 0 when totalSs is not above Tolerance, which includes the zero PrepareSearch
        ' may set.
        If totalSs > ReportSettings.Tolerance Then
            rSquared = (totalSs - workMatrix(depRow, depCol)) / totalSs
        Else
            rSquared = 0
        End If
        Call ReportPrinter.WriteCell(messages(30) & StringTable2.GetText(519221) & _
                                     FormatHelpers.FormatNumber(rSquared, StringTable2.GetText(802553)) & _
                                     StringTable2.GetText(271949) & messages(48) & StringTable2.GetText(519221) & _
                                     Format(CSng(rootMse), ""), _
                                     0, reportWriter)
        Call ReportPrinter.Commit(reportWriter)
    End Sub

    ''' <summary>
    ''' Evaluates one search step on the current working matrix. It computes the model's MSE, resets
    ''' the best-candidate trackers and lets searchMethod decide which evaluator may record a
    ''' candidate in optimumVariable. It then writes a summary and leaves optimumVariable, a column
    ''' id or 0, for LocateOptimum. With too few cases it sets errorMessage and returns before any
    ''' output.
    ''' </summary>
    Private Sub RunStep() '*
        '-------------------------------------------------------------
        ' This program performs regression analysis on the variables
        ' selected by the user.
        '-------------------------------------------------------------
        Call AppHelpers.Tick()                     ' If user clicks stop button, raise exception

        includedCount = 0
        For paramIndex = 1 To varCount
            ' A plain sum of the flags, so includedFlags must hold only 0 or 1 for this to count
            ' predictors.
            includedCount = includedCount + includedFlags(paramIndex)
        Next
        ' Needs more cases than included predictors plus one: with 4 included predictors, at least
        ' 5 cases are needed.
        If includedCount + 1 > validRowsCount Then
            errorMessage = StringTable2.GetText(712851)
            Exit Sub
        End If
        meanSquareError = 0
        rootMse = 0
        ' MSE is the residual over n - k - 1: residual 32, n 20 and k 3 give 2, and rootMse is
        ' about 1.414. With no degrees of freedom left, both stay 0. That switches off cp in both
        ' evaluators and the removal F statistic, since each is tested against Tolerance.
        If validRowsCount - includedCount - 1 > 0 Then
            meanSquareError = (workMatrix(depRow, depCol) / (validRowsCount - includedCount - 1))
            rootMse = Math.Sqrt(meanSquareError)
        End If

        ' The trackers are reset on every call, so the choice covers only this step's candidates.
        optimumVariable = 0           'set opt_xpm = zero, no optimum yet
        minCp = 0
        bestEnterProb = 1
        maxEnterT = 0
        bestRemoveProb = 0
        ' maxEnterT starts at 0 and minRemoveT at 1.7E+308, so the first candidate passing its
        ' probability test always replaces them. minCp starts at 0, so the cp rule considers only
        ' candidates with a negative cp.
        minRemoveT = Math.Abs(-1.7E+308)
        ' With printAllSteps 1 every call starts a fresh page of candidates; otherwise the count
        ' of summary rows carries over between calls.
        If printAllSteps = 1 Then titleRowCount = 0 'counter for number of outputs per page
        maxRSquaredChange = 0

        ' The evaluator run with searchType 0 only computes and prints. Method 0 lets entering
        ' candidates be recorded, method 1 removal candidates, and any other value outside 0 to 2
        ' lets both record under the cp rule, removal first.
        Select Case searchMethod
            Case 0
                searchType = 0                       'Type of search (backward, forward or stepwise)
                Call EvaluateRemoval()
                searchType = -1                      'type of search (backward, forward or stepwise)
                Call EvaluateEntering()
            Case 1
                searchType = -1                      'Type of search (backward, forward or stepwise)
                Call EvaluateRemoval()
                searchType = 0                       'type of search (backward, forward or stepwise)
                Call EvaluateEntering()
            Case 2
                ' Method 2 uses stepDirection as a state. From 0 it tries entering: a candidate
                ' found moves it to 1, none moves it to 2. From any other value it tries removal:
                ' none found moves it to 0, a candidate found moves it to 1.
                If stepDirection = 0 Then
                    searchType = 0                   'Type of search (backward, forward or stepwise)
                    Call EvaluateRemoval()
                    searchType = -1                  'type of search (backward, forward or stepwise)
                    Call EvaluateEntering()
                    If optimumVariable > 0 Then
                        stepDirection = 1
                    Else
                        stepDirection = 2
                    End If
                Else
                    searchType = -1                  'Type of search (backward, forward or stepwise)
                    Call EvaluateRemoval()
                    searchType = 0                   'type of search (backward, forward or stepwise)
                    Call EvaluateEntering()
                    If optimumVariable = 0 Then
                        stepDirection = 0
                    Else
                        stepDirection = 1
                    End If
                End If
            Case Else
                searchType = -1                      'Type of search (backward, forward or stepwise)
                Call EvaluateRemoval()
                searchType = -1                      'type of search (backward, forward or stepwise)
                Call EvaluateEntering()
        End Select


        '-------------------------------------------------------------
        ' Print final Farley-Hotelling model
        '-------------------------------------------------------------
        If printAllSteps = 1 Then
            Call PrintStepSummary()
        Else
            '-------------------------------------------------------------
            ' This program prints most of the output of the regression program
            '-------------------------------------------------------------

            rowPointer = rowPointer + 1         'Counts total # rows output
            ' Same R squared as PrintStepSummary, computed here because this branch writes its own
            ' row.
            If totalSs > ReportSettings.Tolerance Then
                rSquared = (totalSs - workMatrix(depRow, depCol)) / totalSs
            Else
                rSquared = 0
            End If
            ' stepIndex is the value left by an earlier LocateOptimum or PrepareSearch, not the
            ' candidate chosen in this call, which LocateOptimum sets afterwards.
            If stepIndex = 0 Then
                actionText = messages(53)
                stepVarName = ""
            Else
                stepVarName = variableNames(stepIndex)
                If includedFlags(stepIndex) = 0 Then
                    actionText = messages(55)
                Else
                    actionText = messages(54)
                End If
            End If
            ' Six cells: step number, action, variable name, R squared, root MSE and the largest
            ' rSquaredChange found by EvaluateRemoval, which stays 0 when no predictor is
            ' included.
            Call ReportPrinter.WriteCell(stepNumber, 0, actionText, 0, _
                                         stepVarName, 0, _
                                         FormatHelpers.FormatNumber(rSquared, StringTable2.GetText(802553)), printMode, _
                                         rootMse, printMode, _
                                         FormatHelpers.FormatNumber(maxRSquaredChange, StringTable2.GetText(802553)), printMode, reportWriter)
            titleRowCount = titleRowCount + 1

            ' At the page limit the table is closed and fresh headings are printed; the test also
            ' requires paramIndex, as the evaluator loops left it, to differ from varCount.
            If titleRowCount >= ReportSettings.LayoutSettings.MaxCount And paramIndex <> varCount Then
                Call ReportPrinter.EndTable(reportWriter)           'Print bottomline of table
                titleRowCount = 0                   'reset counter to zero
                Call PrintGroupHeading()                         'Print top headings
            End If

        End If
        '-------------------------------------------------------------
        ' End of Farley-Hotelling

    End Sub


    ''' <summary>
    ''' For each predictor not yet included, estimates from the working matrix what adding it would
    ''' do. It computes the drop in residual sum of squares, its overlap with the included
    ''' predictors, F and t with one fewer degree of freedom, and cp as the percentage change in
    ''' root MSE. When searchType is nonzero it may record the predictor; with printAllSteps 1 it
    ''' writes one row per predictor.
    ''' </summary>
    Private Sub EvaluateEntering() '*
        '------------------------------------------------------------- 
        ' This routine calculates all the statistics needed for criteria
        ' 1? 4
        '-------------------------------------------------------------
        rulerApplied = 0

        Call AppHelpers.Tick()                     'If user clicks stop button, raise exception
        For paramIndex = 1 To varCount
            If includedFlags(paramIndex) = 0 Then
                '----------------------------------------------------------------------
                'Print variables not yet included
                '----------------------------------------------------------------------

                If printAllSteps = 1 Then            'Print all possible regression routine
                    If titleRowCount = 0 Then             'start new page if current page full
                        Call PrintStepHeading()       'Print title and heading 

                        Call ReportPrinter.ApplyTabsToSelection(rulers(9), reportWriter)
                        rulerApplied = -1
                    End If
                    ' EvaluateRemoval runs earlier in the same call and may leave titleRowCount
                    ' above 0, so no heading is due here; this flag still applies ruler 9 once
                    ' before the first row.
                    If rulerApplied = 0 Then
                        Call ReportPrinter.ApplyTabsToSelection(rulers(9), reportWriter)
                        rulerApplied = -1

                    End If

                    titleRowCount = titleRowCount + 1
                End If

                ' pivotRow/pivotCol give the predictor's diagonal position and crossRow/crossCol
                ' its position against the dependent, used in both matrices.
                MatrixPrinter.ComputeBlockPosition(paramIndex, _
                                            paramIndex, _
                                            pivotRow, pivotCol)
                MatrixPrinter.ComputeBlockPosition(paramIndex, _
                                            depIndex, _
                                            crossRow, crossCol)
                '----------------------------------------------------------------------
                'Calculate Full and reduced regression model
                '----------------------------------------------------------------------
                ssrIncrement = 0
                ' The squared predictor-dependent entry over the predictor's diagonal is taken as
                ' the residual it would remove: entry 6 and diagonal 4 give 9. A diagonal not
                ' above Tolerance leaves 0.
                If workMatrix(pivotRow, pivotCol) > ReportSettings.Tolerance Then
                    ssrIncrement = Math.Abs(workMatrix(crossRow, crossCol) * workMatrix(crossRow, crossCol) / workMatrix(pivotRow, pivotCol))         'SSR(m|m+1)
                End If
                If ssrIncrement < 0 Then
                    ssrIncrement = 0
                End If
                rSquaredChange = 0
                ' 1 minus working diagonal over original diagonal: 40 against 100 gives 0.6. It
                ' stays 0 when the original diagonal is not above Tolerance and is clamped at 0
                ' below.
                If sscpMatrix(pivotRow, pivotCol) > ReportSettings.Tolerance Then
                    rSquaredChange = 1 - (workMatrix(pivotRow, pivotCol) / sscpMatrix(pivotRow, pivotCol))
                End If
                If rSquaredChange < 0 Then
                    rSquaredChange = 0
                End If
                meanSquare = workMatrix(depRow, depCol) - ssrIncrement
                ' Residual mean square with the predictor added has n - k - 2 degrees of freedom:
                ' residual 32, removal 9, n 20 and k 3 give 23 / 15, about 1.533; with no degrees
                ' left it is 0.
                If validRowsCount - includedCount - 2 > 0 Then
                    meanSquare = meanSquare / (validRowsCount - includedCount - 2)          'This is a modfication to avoid division by zero 
                Else
                    meanSquare = 0
                End If
                fRatio = 0
                ' F is the removed amount over that mean square: 9 / 1.533 is about 5.87.
                If meanSquare > ReportSettings.Tolerance Then
                    fRatio = ssrIncrement / meanSquare
                End If
                cpPercent = 0        'cp statistic
                ' cp: sqrt(1.533), about 1.238, against rootMse 1.414 gives about -12.4; a
                ' negative value means root MSE would fall.
                If rootMse > ReportSettings.Tolerance Then
                    cpPercent = 100 * (Math.Sqrt(meanSquare) - rootMse) / rootMse
                End If
                ' The raw amount is kept in deltaValue and the printed value becomes a share of
                ' totalSs: 9 out of 100 prints as 0.09.
                deltaValue = ssrIncrement
                ssrIncrement = 0
                If totalSs > ReportSettings.Tolerance Then
                    ssrIncrement = deltaValue / totalSs
                End If
                '============================================================================
                'Calculate X1, X2 and other statistics identified in manual
                '============================================================================
                tValue = Math.Sqrt(fRatio)
                ' t is sqrt(F) and never negative here; one more parameter leaves n - k - 2
                ' degrees of freedom.
                degFreedom = validRowsCount - includedCount - 2                'Subtract 2 to allow for new parameter
                probLevel = MathHelper2.TDistribution(Math.Abs(tValue), degFreedom)
                ' Two-sided level is twice one minus the TDistribution value at |t|, clamped at 0.
                probLevel = 2 * (1 - MathHelper2.TDistribution(Math.Abs(tValue), degFreedom))
                If probLevel < 0 Then
                    probLevel = 0
                End If

                '============================================================================
                'Store statistics for determining best model
                '============================================================================
                If searchType <> 0 Then
                    ' Methods 0 and 2: among predictors at or below probToEnter, the largest |t|
                    ' wins and bestEnterProb keeps its level. Method 1 records nothing here.
                    Select Case searchMethod
                        Case 0, 2
                            If probLevel <= probToEnter Then

                                If Math.Abs(tValue) > maxEnterT Then
                                    maxEnterT = Math.Abs(tValue)
                                    bestEnterProb = probLevel
                                    optimumVariable = columnIds(paramIndex)
                                End If
                            End If
                        Case 1
                        Case Else
                            ' Other methods use cp. minCp, shared with EvaluateRemoval in the same
                            ' call, drops with each better candidate, but the choice changes only
                            ' once it is below -cpTolerance. With cpTolerance 5, cp -3 then -7
                            ' skips the first and chooses the second.
                            If cpPercent < minCp Then
                                minCp = cpPercent
                                If minCp < -cpTolerance Then
                                    optimumVariable = columnIds(paramIndex)
                                End If
                            End If
                    End Select
                End If
                '----------------------------------------------------------------------
                'Print all possible models (using Furnival & Wilson method)
                '----------------------------------------------------------------------
                If printAllSteps = 1 Then

                    ' Candidate row: messages(51), name, an empty coefficient cell, share of
                    ' totalSs, rSquaredChange, t, level and cp, formatted with texts 802553 and
                    ' 804723.
                    Call ReportPrinter.WriteCell(messages(51), 0, _
                                                 variableNames(paramIndex), 0, _
                                                 "", 0, _
                                                 FormatHelpers.FormatNumber(ssrIncrement, StringTable2.GetText(802553)), printMode, _
                                                 FormatHelpers.FormatNumber(rSquaredChange, StringTable2.GetText(802553)), printMode, _
                                                 FormatHelpers.FormatNumber(tValue, StringTable2.GetText(804723)), printMode, _
                                                 FormatHelpers.FormatNumber(probLevel, StringTable2.GetText(802553)), printMode, _
                                                 FormatHelpers.FormatNumber(cpPercent, StringTable2.GetText(804723)), printMode, _
                                                 reportWriter)


                    ' A full page is closed with the step summary and the counter is reset, so the
                    ' next predictor opens a new heading; no break follows the last predictor.
                    If titleRowCount >= ReportSettings.LayoutSettings.MaxCount And paramIndex <> varCount Then
                        Call PrintStepSummary()
                        titleRowCount = 0                   'reset counter to zero
                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' For each included predictor, estimates from the working matrix what removing it would do. It
    ''' derives a scaled coefficient that signs t, the residual it accounts for, its overlap with
    ''' the others, F and t against the current MSE, and cp without it. It raises maxRSquaredChange
    ''' for RunStep's summary and may record a candidate when searchType is nonzero. Rows are
    ''' written as in EvaluateEntering.
    ''' </summary>
    Private Sub EvaluateRemoval() '*

        '------------------------------------------------------------- 
        ' This procedure calculates test statistics for models including
        ' criteria 2 and 5 (forward selection and stepwise selection)
        '-------------------------------------------------------------
        Call AppHelpers.Tick()
        For paramIndex = 1 To varCount
            ' Tests for exactly 1, while EvaluateEntering tests for 0, so the two loops split the
            ' predictors only when every flag is 0 or 1.
            If includedFlags(paramIndex) = 1 Then
                '----------------------------------------------------------------------
                'Print variables yet included
                '----------------------------------------------------------------------
                If printAllSteps = 1 Then            'Print all possible regression routine
                    ' RunStep has just reset titleRowCount when printAllSteps is 1, so the first
                    ' included predictor opens a heading, and ruler 9 is applied right after it.
                    If titleRowCount = 0 Then             'start new page if current page full
                        Call PrintStepHeading()     'Print title 

                        Call ReportPrinter.ApplyTabsToSelection(rulers(9), reportWriter)
                    End If
                    titleRowCount = titleRowCount + 1
                End If

                MatrixPrinter.ComputeBlockPosition(paramIndex, _
                                            paramIndex, _
                                            pivotRow, pivotCol)
                MatrixPrinter.ComputeBlockPosition(paramIndex, _
                                            depIndex, _
                                            crossRow, crossCol)
                '----------------------------------------------------------------------
                'Calculate Full and reduced regression model
                '----------------------------------------------------------------------
                partialCoef = 0
                ' The cross entry is scaled by sqrt of original diagonal over totalSs: entry 0.5,
                ' diagonal 36 and totalSs 100 give 0.3. It stays 0 when totalSs is not above
                ' Tolerance, and Math.Sign of 0 then makes t 0.
                If totalSs > ReportSettings.Tolerance Then
                    deltaValue = sscpMatrix(pivotRow, pivotCol) / totalSs          'SSY(m+1)/(N-m-1)
                    partialCoef = workMatrix(crossRow, crossCol) * Math.Sqrt(deltaValue)   'Prli(m+1,dep)
                End If
                ssrIncrement = 0           'SSR(m|m+1)
                ' Same squared-entry-over-diagonal amount as in EvaluateEntering, clamped at 0.
                If workMatrix(pivotRow, pivotCol) > ReportSettings.Tolerance Then
                    ssrIncrement = workMatrix(crossRow, crossCol) * workMatrix(crossRow, crossCol) / workMatrix(pivotRow, pivotCol)
                End If
                If ssrIncrement < 0 Then
                    ssrIncrement = 0
                End If
                ' 1 minus the reciprocal of working diagonal times original diagonal: a product of
                ' 4 gives 0.75. It defaults to 1 when the product is not above Tolerance.
                rSquaredChange = 1
                If workMatrix(pivotRow, pivotCol) * sscpMatrix(pivotRow, pivotCol) > ReportSettings.Tolerance Then
                    rSquaredChange = 1 - (1 / (workMatrix(pivotRow, pivotCol) * sscpMatrix(pivotRow, pivotCol)))
                End If
                If rSquaredChange < 0 Then
                    rSquaredChange = 0
                End If
                If maxRSquaredChange < rSquaredChange Then
                    maxRSquaredChange = rSquaredChange
                End If

                fRatio = 0        '(1-Rsq(m|m+1))(N-m-2)/(N-m-1)
                ' F uses the current model's MSE from RunStep: an amount of 4 and MSE 2 give 2.
                If meanSquareError > ReportSettings.Tolerance Then
                    fRatio = ssrIncrement / meanSquareError
                End If
                meanSquare = 0
                ' Residual mean square without the predictor gains one degree of freedom, n - k:
                ' residual 32, amount 4, n 20 and k 3 give 36 / 17, about 2.118.
                If validRowsCount - includedCount > 0 Then
                    meanSquare = (workMatrix(depRow, depCol) + ssrIncrement) / (validRowsCount - includedCount)
                End If

                cpPercent = 0           'Calculate fcp statistic
                ' cp: sqrt(2.118), about 1.455, against rootMse 1.414 gives about +2.9, so a
                ' positive value means root MSE would rise.
                If rootMse > ReportSettings.Tolerance Then
                    cpPercent = (Math.Sqrt(meanSquare) - rootMse) / rootMse * 100
                End If
                ' The raw amount is kept in ssrSaved and the printed value becomes a share of
                ' totalSs.
                ssrSaved = ssrIncrement
                ssrIncrement = 0
                If totalSs > ReportSettings.Tolerance Then
                    ssrIncrement = ssrSaved / totalSs
                End If

                '============================================================================
                'Calculate X1, X2 and other statistics identified in manual
                '============================================================================
                tValue = Math.Sqrt(fRatio) * Math.Sign(partialCoef)
                ' t carries the sign of partialCoef; the level uses the current model's n - k - 1
                ' degrees of freedom and is clamped at 0.
                degFreedom = validRowsCount - includedCount - 1
                probLevel = 2 * (1 - MathHelper2.TDistribution(Math.Abs(tValue), degFreedom))
                If probLevel < 0 Then
                    probLevel = 0
                End If

                '============================================================================
                'Store statistics for determining best model
                '============================================================================
                If searchType <> 0 Then
                    ' Methods 1 and 2: among predictors above probToRemove, the smallest |t| is
                    ' recorded, measured against minRemoveT from RunStep. Method 0 records nothing
                    ' here.
                    Select Case searchMethod
                        Case 0
                        Case 1, 2
                            If probLevel > probToRemove Then

                                If Math.Abs(tValue) < minRemoveT Then
                                    minRemoveT = Math.Abs(tValue)
                                    bestRemoveProb = probLevel
                                    optimumVariable = columnIds(paramIndex)
                                End If
                            End If
                        Case Else
                            ' Same cp rule and running minCp as EvaluateEntering. For these
                            ' methods this loop runs first, so an entering candidate replaces a
                            ' removal candidate only with a lower cp.
                            If cpPercent < minCp Then
                                minCp = cpPercent
                                If minCp < -cpTolerance Then
                                    optimumVariable = columnIds(paramIndex)

                                End If
                            End If
                    End Select
                End If
                '----------------------------------------------------------------------
                'Print all possible models (using Furnival & Wilson method)
                '----------------------------------------------------------------------
                If printAllSteps = 1 Then

                    ' Candidate row: messages(50), name, partialCoef, share of totalSs,
                    ' rSquaredChange, t, level and cp.
                    Call ReportPrinter.WriteCell(messages(50), 0, _
                                                 variableNames(paramIndex), 0, _
                                                 FormatHelpers.FormatNumber(partialCoef, StringTable2.GetText(804723)), printMode, _
                                                 FormatHelpers.FormatNumber(ssrIncrement, StringTable2.GetText(802553)), printMode, _
                                                 FormatHelpers.FormatNumber(rSquaredChange, StringTable2.GetText(802553)), printMode, _
                                                 FormatHelpers.FormatNumber(tValue, StringTable2.GetText(804723)), printMode, _
                                                 FormatHelpers.FormatNumber(probLevel, StringTable2.GetText(802553)), printMode, _
                                                 FormatHelpers.FormatNumber(cpPercent, StringTable2.GetText(804723)), printMode, _
                                                 reportWriter)


                    If titleRowCount >= ReportSettings.LayoutSettings.MaxCount And paramIndex <> varCount Then
                        Call PrintStepSummary()
                        titleRowCount = 0                   'reset counter to zero
                    End If
                End If
            End If
        Next paramIndex      '++++ Loop End Of For 
    End Sub

    ''' <summary>
    ''' Resets the model to no included predictors and copies the original sums into workMatrix for
    ''' each pair of indexes up to depIndex, then reads totalSs from the dependent's diagonal. For
    ''' searchMethod 1 it passes every predictor to ApplyPivotToBasis in turn. It relies on depRow
    ''' and depCol from InitializeModel.
    ''' </summary>
    Private Sub PrepareSearch()
        '-------------------------------------------------------------
        ' This program prepares the search for all regressions and
        ' forward and stepwise regression programs. Note, at the end of
        ' execution, cp level (x(lp)) will be stored in a double precision
        ' variable (y) and the y-values will be decoded into y-values
        ' for output
        '-------------------------------------------------------------

        Call AppHelpers.Tick()
        'Increment count for first independent variable not being regressed
        depIndex = varCount + 1
        ' Clears the flag of each predictor and of the dependent's slot before the matrix copy.
        For innerLoop = 1 To depIndex              'Initialize variables.....reduced model output
            includedFlags(innerLoop) = 0
            For paramIndex = innerLoop To depIndex
                MatrixPrinter.ComputeBlockPosition(innerLoop, _
                                            paramIndex, _
                                            fullRow, _
                                            fullCol)              'Initialize variables....full model output
                workMatrix(fullRow, fullCol) = sscpMatrix(fullRow, fullCol)
            Next paramIndex
        Next innerLoop
        totalSs = workMatrix(depRow, depCol)
        ' A value below Tolerance is stored as exactly 0, which makes R squared, the share columns
        ' and partialCoef 0 through their own Tolerance tests.
        If totalSs < ReportSettings.Tolerance Then
            totalSs = 0
            workMatrix(depRow, depCol) = 0
        End If
        If searchMethod = 1 Then
            For stepIndex = 1 To varCount
                MatrixRoutines.ApplyPivotToBasis(stepIndex, _
                                                 varCount + 1, _
                                                 workMatrix, _
                                                 includedFlags)
            Next stepIndex
            ' The For loop leaves stepIndex at varCount + 1; 0 makes the heading and summary
            ' report no variable instead of reading the dependent's name.
            stepIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Checks predictor ids and variances, then seeds the working matrix. Each id must appear once,
    ''' and each variable from 1 to depIndex must have an original diagonal at or above Tolerance.
    ''' The first failure shows a message box, sets setupFailed to -1 and returns. On success it
    ''' fills workMatrix by popModelFlag and sets depRow and depCol.
    ''' </summary>
    Private Sub InitializeModel() '*
        '------------------------------------------------------------- 
        ' This program sets up the starting model for the search.
        '------------------------------------------------------------- 
        setupFailed = 0
        Call AppHelpers.Tick()
        '-------------------------------------------------------------
        'Initialize counts to zero
        '-------------------------------------------------------------
        For paramIndex = 1 To varCount
            positionMap(paramIndex) = 0
        Next paramIndex
        For paramIndex = 1 To varCount
            ' Tick on every fifth predictor keeps the stop check running on long lists.
            If paramIndex Mod 5 = 0 Then
                Call AppHelpers.Tick()
            End If
            varPosition = columnIds(paramIndex)                 'Read position to locate variable
            innerIndex = 0
            ' Each earlier predictor's positionMap entry points at the first index with its id, so
            ' a match with varPosition means the id repeats. Setting colLoop past the limit ends
            ' the scan early.
            If paramIndex > 1 Then
                For colLoop = 1 To paramIndex - 1
                    If columnIds(positionMap(colLoop)) = varPosition Then
                        innerIndex = 1
                        colLoop = paramIndex + 1
                    End If
                Next colLoop
            End If
            If innerIndex = 1 Then
                MsgBox(messages(7) & CStr(varPosition) & StringTable2.GetText(50052) & messages(5), _
                       MsgBoxStyle.OkOnly)
                setupFailed = -1
                Exit Sub
            End If
            ' Finds the first predictor index carrying this id, stopping the loop the same way.
            For colLoop = 1 To varCount
                If varPosition = columnIds(colLoop) Then
                    positionMap(paramIndex) = colLoop
                    colLoop = varCount + 1
                End If
            Next colLoop  '++++ Loop End Of For 
            If positionMap(paramIndex) = 0 Then
                MsgBox(messages(7) & CStr(varPosition) & StringTable2.GetText(50052) & messages(5), _
                       MsgBoxStyle.OkOnly)
                setupFailed = -1                                               'Variable not found
                Exit Sub
            End If
        Next paramIndex
        ' A variable, the dependent included, whose original diagonal is below Tolerance has no
        ' spread in the used cases and is rejected.
        For paramIndex = 1 To depIndex                  'Make sure all variables considered in search are valid
            MatrixPrinter.ComputeBlockPosition(paramIndex, _
                                        paramIndex, _
                                        diagRow, _
                                        diagCol)
            If sscpMatrix(diagRow, diagCol) < ReportSettings.Tolerance Then
                MsgBox(messages(7) & CStr(columnIds(paramIndex)) & StringTable2.GetText(50052) & messages(12), _
                    MsgBoxStyle.OkOnly)
                setupFailed = -1
                Exit Sub
            End If
        Next paramIndex
        '-------------------------------------------------------------
        'Add original popular model first if one given
        '-------------------------------------------------------------
        If popModelFlag = 0 Then
            Call AppHelpers.Tick()
            MatrixPrinter.ComputeBlockPosition(depIndex, _
                                               depIndex, _
                                               popRow, _
                                               popCol)
            Call MatrixPrinter.CopySubmatrix(1, _
                                             popRow, _
                                             1, _
                                             popCol, _
                                             sscpMatrix, _
                                             workMatrix, _
                                             0)
        Else                                           'Add regression model of highest correlated variable without dependent var
            fullVarCount = varCount + 1
            ' The dependent maps to itself so it takes part in the raw sums below.
            positionMap(depIndex) = depIndex
            For paramIndex = 1 To totalVarCount
                If paramIndex Mod 5 = 0 Then
                    Call AppHelpers.Tick()
                End If
                If positionMap(paramIndex) <> 0 Then
                    For innerIndex = 1 To totalVarCount
                        If positionMap(innerIndex) <> 0 Then
                            MatrixPrinter.ComputeBlockPosition(positionMap(innerIndex), _
                                                        positionMap(paramIndex), _
                                                        crossRow, _
                                                        crossCol)
                            ' Corrected cross-product plus weightSum times both means gives the
                            ' weighted cross-product about zero. For one variable with values 2
                            ' and 4, this is 2 + 2 x 3 x 3 = 20, which equals 4 + 16.
                            workMatrix(crossRow, crossCol) = sscpMatrix(crossRow, crossCol) + weightSum * means(positionMap(innerIndex)) * means(positionMap(paramIndex))
                        End If
                    Next innerIndex  '++++ Loop End Of For 
                End If
            Next paramIndex ' END OF LOOP
        End If
        ' depRow and depCol are read by PrepareSearch, RunStep and both evaluators.
        Call MatrixPrinter.ComputeBlockPosition(depIndex, _
                                         depIndex, _
                                         depRow, _
                                         depCol)
    End Sub

    ''' <summary>
    ''' Reads the cases from firstRow to lastRow and builds weighted means and corrected sums of
    ''' squares and cross-products in one pass. A case is used only when TryAdvance accepts it and
    ''' ApplyRowValues leaves recordCount at 0. calcSucceeded becomes -1 only when at least one case
    ''' entered and the weights sum above 0.
    ''' </summary>
    Private Sub ComputeMoments() '*
        'This subroutine converts data values to moments

        calcSucceeded = 0         'Set d1 = 0 in case an error occurs in that observation
        resultText = ""          'Set d1a = "" in case an error occurs in that observation
        '-------------------------------------------------------------
        'Allocate arrays and initialize
        '-------------------------------------------------------------
        Call MatrixPrinter.ComputeBlockPosition(totalVarCount, _
                                                (totalVarCount), _
                                                matrixRows, _
                                                matrixCols)
        ' The matrices and per-variable arrays are re-created on each call, so no sums carry over
        ' from earlier runs.
        ReDim sscpMatrix(matrixRows, matrixCols)
        ReDim workMatrix(matrixRows, matrixCols)
        ReDim means(totalVarCount)
        ReDim includedFlags(totalVarCount)
        validRowsCount = 0                           'zero the count of included cases
        weightSum = 0                           'zero the sum of the weights
        ReDim rawValues(maxColumn)
        obsCount = 0
        lastPrintedObs = 0
        '-------------------------------------------------------------
        'Cycle through each case
        '-------------------------------------------------------------
        For obsIndex = firstRow To lastRow
            ' Every hundredth row ticks and appends a progress note with the row number to the
            ' panel.
            If obsIndex Mod 100 = 0 Then
                Call AppHelpers.Tick()
                RichTextHelper.AppendNote(panel.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(obsIndex))
            End If
            '-------------------------------------------------------------
            'Get the case and count if it is a valid case
            '-------------------------------------------------------------
            If ConditionChecker.TryAdvance(obsIndex) Then
                obsCount = obsCount + 1
                Call ExportHelpers.ApplyRowValues(obsIndex, rowOffset, valueRecords, rawValues, recordCount)
                '-------------------------------------------------------------
                'Collect subtotals for each variable on the basis of the group id variable
                '-------------------------------------------------------------
                If recordCount = 0 Then    'Data printed for this observation?
                    lastPrintedObs = obsCount   'Record observation
                    If weightColumn > 0 Then      'group id variable included or not?
                        ' The weight is the case's own value in weightColumn; without one every
                        ' used case counts 1.
                        caseWeight = CDbl(rawValues(weightColumn))     'get weight
                    Else
                        caseWeight = 1       'no group id variable, so set weight to 1
                    End If
                    '-------------------------------------------------------------
                    'Carry out cumulative sums ... mean and variance calculations
                    '-------------------------------------------------------------
                    validRowsCount = validRowsCount + 1
                    ' validRowsCount counts cases; weightSum adds their weights.
                    weightSum = weightSum + caseWeight
                    ' One-pass update: delta is weight times distance from the old mean over the
                    ' new weight total. Each entry (i, p) with i >= p grows by (W - w) x delta x
                    ' (x_i minus its old mean). Later means change only on their own turn, so
                    ' every product uses old means.
                    For paramIndex = 1 To totalVarCount
                        residualTemp = CDbl(rawValues(columnIds(paramIndex)))
                        ' Example with weight 1: values 2 then 4 give W 2, delta 1 and stepScale
                        ' 1, so the entry grows by 1 x (4 - 2) = 2 and the mean moves to 3.
                        If validRowsCount > 1 Then
                            deltaValue = caseWeight * (residualTemp - means(paramIndex)) / weightSum
                            stepScale = (weightSum - caseWeight) * deltaValue
                            For innerIndex = paramIndex To totalVarCount
                                Call MatrixPrinter.ComputeBlockPosition(innerIndex, _
                                                                 paramIndex, _
                                                                 crossRow, _
                                                                 crossCol)
                                sscpMatrix(crossRow, crossCol) = sscpMatrix(crossRow, crossCol) + stepScale * (rawValues(columnIds(innerIndex)) - means(innerIndex))
                            Next innerIndex  '++++ Loop End Of For 
                        Else
                            ' For the first case W equals the weight and the mean starts at 0, so
                            ' delta equals the value and the mean becomes it.
                            deltaValue = caseWeight * (residualTemp - means(paramIndex)) / weightSum
                        End If
                        means(paramIndex) = means(paramIndex) + deltaValue    'Update mean
                    Next  '++++ Loop End Of For 
                Else           'Data value not in dialog
                    allMissing = 0     'Are all the variables missing?
                    ' A case that did not enter still advances lastPrintedObs when none of its
                    ' predictors is DBNull or -1.7E+308.
                    For paramIndex = 1 To varCount
                        If IsDBNull(rawValues(columnIds(paramIndex))) OrElse rawValues(columnIds(paramIndex)) = -1.7E+308 Then allMissing = -1            'Plottable variable contains nan flag
                    Next  '++++ Loop End Of For 
                    If allMissing = 0 Then lastPrintedObs = lastPrintedObs + 1       'increment if have blank line in output
                End If
            End If
        Next  '++++ Loop End Of For 
        '-------------------------------------------------------------
        'Only proceed if number of finished cases is>0 and w>0.
        '-------------------------------------------------------------
        validCount2 = validRowsCount                                   'Store number of valid rows
        ' obsCount takes lastPrintedObs only on success; otherwise it keeps the number of cases
        ' TryAdvance accepted.
        If validCount2 > 0 And weightSum > 0 Then
            calcSucceeded = -1                               'Calculations were successful
            obsCount = lastPrintedObs                       'Record last observation that was printed
        End If
    End Sub

    ''' <summary>
    ''' Fills the page title: the dependent's name from variableNames(totalVarCount) and, when a
    ''' weight column is used, the name at totalVarCount + 1; the third line is left blank.
    ''' ReportStyle depends on depIndex, so Run sets depIndex before this call.
    ''' </summary>
    Private Sub PrintHeadings() '*
        '-------------------------------------------------------------
        'This routine prints the headings
        '-------------------------------------------------------------
        ReportSettings.LayoutSettings.CurrentCount = 0
        ReportSettings.LayoutSettings.ReportStyle = 7 + depIndex

        reportWriter.PageTitle.Title = messages(1)

        reportWriter.PageTitle.Line1a = messages(21)
        reportWriter.PageTitle.Line1b = variableNames(totalVarCount)
        If weightColumn > 0 Then
            reportWriter.PageTitle.Line2a = messages(4)            'plotable=
            reportWriter.PageTitle.Line2b = variableNames(totalVarCount + 1)    'plotable name
        Else
            reportWriter.PageTitle.Line2a = ""
            reportWriter.PageTitle.Line2b = ""
        End If
        reportWriter.PageTitle.Line3a = ""
        reportWriter.PageTitle.Line3b = ""

        ReportSettings.LayoutSettings.PageIndex = 0
        ' PrintDescriptives sets ReportStyle to 4 + depIndex, replacing the 7 + depIndex set
        ' above.
        If showDescriptives <> 0 Then
            Call PrintDescriptives()
        End If
    End Sub

    ''' <summary>
    ''' Page title under ruler 6, a section title under ruler 1, then two heading rows under ruler
    ''' 10. The first row is bordered with text only in its fourth cell; the second row is centred
    ''' with four column names.
    ''' </summary>
    Private Sub PrintDescriptiveHeading()
        reportWriter.TitleRuler = rulers(6)
        Call ReportPrinter.PrintReport(reportWriter)
        Call ReportPrinter.ApplyTabsToSelection(rulers(1), reportWriter)
        Call ReportPrinter.SetPosition(reportWriter, 1, 1)
        Call ReportPrinter.WriteTitle(messages(6), 0, reportWriter)
        Call ReportPrinter.ApplyTabsToSelection(rulers(10), reportWriter)
        Call ReportPrinter.SetPosition(reportWriter, 1, 0)
        Call ReportPrinter.WriteCell("", 0, "", 0, "", 0, messages(77), 0, reportWriter)
        Call ReportPrinter.SetPosition(reportWriter, 1, 1)
        Call ReportPrinter.WriteCell(messages(7), 0, _
                                     messages(9), 0, _
                                     messages(18), 0, _
                                     messages(20), 0, _
                                     reportWriter)
        Call ReportPrinter.SetPosition(reportWriter, 0, 0)
    End Sub

    ''' <summary>
    ''' Adds a report section and writes one row per variable from 1 to depIndex with its name, case
    ''' count, mean and standard deviation. The heading is repeated when titleRowCount reaches
    ''' MaxCount before the last variable.
    ''' </summary>
    Private Sub PrintDescriptives()

        Call AppHelpers.Tick()
        Call ReportPrinter.AddSection(46, 6, _
                                      sectionCount, sectionList)
        ReportSettings.LayoutSettings.ReportStyle = 4 + depIndex
        'this routine prints the variables entered... after output has exceeded space limitation of one line

        titleRowCount = 0                   'reset counter to zero
        reportWriter.FirstSectionTitle = 1

        '-------------------------------------------------------------
        'Print variable
        '-------------------------------------------------------------
        For paramIndex = 1 To depIndex
            If titleRowCount = 0 Then
                Call PrintDescriptiveHeading()            'Print top heading
            End If
            titleRowCount = titleRowCount + 1
            MatrixPrinter.ComputeBlockPosition(paramIndex, _
                                        paramIndex, _
                                        diagRow, _
                                        diagCol)
            ' Divides the corrected sum of squares by the case count minus 1, not the weight
            ' total: 18 over 10 cases gives sqrt(2), about 1.414. With no spread or only one case
            ' it writes -1.7E+308, the value ComputeMoments checks predictors against.
            If sscpMatrix(diagRow, diagCol) > 0 And validRowsCount > 1 Then
                stdDev = Math.Sqrt(sscpMatrix(diagRow, diagCol) / (validRowsCount - 1))
            Else
                stdDev = -1.7E+308
            End If
            Call ReportPrinter.WriteCell(variableNames(paramIndex), 0, _
                                         validRowsCount, printMode, _
                                         means(paramIndex), printMode, _
                                         stdDev, printMode, _
                                         reportWriter)
            ' Resetting the counter makes the next row print the heading again; no reset follows
            ' the last variable.
            If paramIndex < depIndex And titleRowCount >= ReportSettings.LayoutSettings.MaxCount Then
                titleRowCount = 0                   'reset counter to zero
            End If

        Next paramIndex  '++++ Loop End Of For
        Call ReportPrinter.Commit(reportWriter)
    End Sub

    ''' <summary>
    ''' Sets the tab stops for the rulers. After the ruler, the first number is the count of stops
    ''' and the next numbers their positions, with unused slots 0; ruler 1 gets 2 stops at 0.5 and
    ''' 1. Rulers 6 and 1 are used for titles, 3 for the summary table, 8 for step headings, 9 for
    ''' candidate rows and 10 for descriptives.
    ''' </summary>
    Private Sub DefineRulers() '*
        'this routine assigns defaults for the predefined page sizes.
        'first, define the general structure of all the pages
        Call ReportPrinter.SetTabStops(rulers(1), 2, 0.5, 1, 0, 0, 0, 0, 0, 0, _
        0, 0, 0, 0, 0, 0)
        Call ReportPrinter.SetTabStops(rulers(2), 7, 0.5, 1.75, 3, 4.25, 5.25, 6, 7, 0, _
        0, 0, 0, 0, 0, 0)
        Call ReportPrinter.SetTabStops(rulers(3), 6, 0.5, 1, 2, 4, 5, 6, 7, 0, _
        0, 0, 0, 0, 0, 0)
        Call ReportPrinter.SetTabStops(rulers(5), 7, 0.5, 1, 2.25, 3.5, 4.75, 6, 7.25, 0, _
        0, 0, 0, 0, 0, 0)
        Call ReportPrinter.SetTabStops(rulers(10), 4, 0.5, 2, 3, 4, 0, 0, 0, 0, _
        0, 0, 0, 0, 0, 0)
        Call ReportPrinter.SetTabStops(rulers(6), 4, 0.5, 2, 3.5, 5, 0, 0, 0, 0, _
        0, 0, 0, 0, 0, 0)
        Call ReportPrinter.SetTabStops(rulers(7), 6, 0.5, 1.75, 3, 4.25, 5.5, 6.75, 0, 0, _
        0, 0, 0, 0, 0, 0)
        ' Rulers 8 and 9 take the wide form for 8 stops; ruler 9 also passes nonzero values in
        ' three of its trailing slots.
        Call ReportPrinter.SetTabStopsWide(rulers(8), 8, 0.5, 0.85, 2.25, 3.1, 3.95, 4.8, 5.55, 6.3, _
        0, 0, 0, 0, 0, 0, 0, 0)
        Call ReportPrinter.SetTabStopsWide(rulers(9), 8, 0.5, 0.85, 2.4, 3.1, 3.95, 4.95, 5.55, 6.45, _
        0, 0, 3, 0, 0, 3, 0, 3)
    End Sub

    ''' <summary>
    ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
    ''' the panel, from which the steps read their inputs, and runs the steps the fragments hold in
    ''' their order (reading and set-up first).
    ''' </summary>
    Public Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
        dataRecords = Records
        ' The panel supplies the notes box that ComputeMoments writes progress to.
        panel = Frm
        ' The procedure code and the messages array go to RouteByCode; every heading and error
        ' text below reads messages by fixed index.
        LookupTables.RouteByCode(ProcIdNum, messages)
        ' Rulers 1 to 10 (DefineRulers sets their stops); nothing else sizes the array.
        ReDim rulers(10)
        DefineRulers()
        ' The sums come first: the model's set-up checks them, and the search starts from them
        ' with the dependent's place (depRow, depCol) that InitializeModel sets.
        ComputeMoments()
        ' 0 means no case entered or the weights did not sum above 0; nothing is printed then.
        If calcSucceeded = 0 Then Exit Sub
        ' The dependent follows the varCount predictors; InitializeModel places it there before
        ' PrepareSearch sets the same index again.
        depIndex = varCount + 1
        ' Headings and optional descriptives are written before the checks, so a failed
        ' InitializeModel leaves them already in the report.
        PrintHeadings()
        InitializeModel()
        ' Set to -1 after the message box for a repeated id or a variable with no spread.
        If setupFailed <> 0 Then Exit Sub
        PrepareSearch()
        ' Runs after PrepareSearch, so the listed predictors reflect includedFlags as that step
        ' left them.
        PrintModelTitle()
        RunStep()
        ' RunStep leaves the chosen variable as a column id; LocateOptimum converts it to
        ' stepIndex for later headings.
        LocateOptimum()
    End Sub
End Class
End Namespace
