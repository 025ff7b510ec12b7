' Finds, for each scenario column of a table of proportion-test inputs, the sample size or
' alternative proportion that reaches a target power, and then writes explanatory notes to a
' report. Run copies each column into the shared Metrics record through MakeSolution, which also
' fixes the test direction in acceptInput and computes exact critical values when they are needed.
' It then dispatches to SolveForN or SolveForP1 and stores a snapshot of Metrics in results. Both
' searches first grow an upper bracket until the power target is met and then bisect it, logging
' each midpoint to the panel's notes box. A failed search stores -1.7E+308 as a sentinel.
Imports BRAVATRO.EnumsFromPASS
Imports BRAVATRO.Enums
Imports BRAVATRO.ModFileIO
Imports BRAVATRO.ModMain
Imports System


Imports System.Math

Namespace Charting
''' <summary>
''' One Metrics record and one acceptInput record are shared by every column in Run, so each
''' column's setup in MakeSolution must overwrite whatever the previous column left in them.
''' </summary>
Friend NotInheritable Class PowerSolver
    Private loopIndex As Integer
    Private tempValue As System.Object
    Private rowIndex As Integer
    Private colIndex As Integer
    Private itemIndex As Integer
    Private cellValue As System.Object
    Private innerLoop As Integer
    Private outerLoop As Integer
    Private titleText As String
    Private subtitleText As String
    Private formatText As String
    Private rowCount As Integer
    Private colCount As Integer
    Private sectionCount As Integer
    Private lineCount As Integer
    Private pageCount As Integer
    Private startIndex As Integer
    Private endIndex As Integer
    Private xLabel As String
    Private yLabel As String
    Private minValue As Double
    Private maxValue As Double
    Private valueCount As Integer
    Private stepValue As Double
    Private lowerBound As Double
    Private upperBound As Double
    Private solveForMode As Integer
    Private searchMode As Integer
    Private p0Value As Double
    Private p1Value As Double
    Private alphaValue As Double
    Private betaValue As Double
    Private nValue As Integer
    Private powerValue As Double
    Private lowValue As Double
    Private highValue As Double
    Private diffValue As Double
    Private rowValues As System.Object
    Private headerWritten As Integer
    Private tolerance As Double
    Private printMode As Integer
    Private colLoop As Integer
    Private paramIndex As Integer
    Private reportTitle As String
    Private errorMessage As String
    Private defaultValue As Double
    Private noteText As String
    Private resultValue As Double
    ''' <summary>
    ''' Report target that Run hands to WriteResultsNotes once all columns are solved.
    ''' </summary>
    Private reportWriter As PlotData.HeType
    Private sectionList() As PlotData.SectionListType
    Private messages() As String
    Private rulers() As PlotData.RulerType
    Private labelsExtra() As String
    Private labels() As String
    ''' <summary>
    ''' Run settings. SetAltHypoDirection and MakeSolution write AltHypoDirection and AltHypo into
    ''' this record before any search reads it.
    ''' </summary>
    Private acceptInput As PassTypes.PassProp1Type
    Private elapsedTicks As Long
    ''' <summary>
    ''' Working record for the current column. It is rebuilt by MakeSolution on each pass and then
    ''' changed in place by the solver.
    ''' </summary>
    Private Metrics As PassTypes.PASSProp1aType
    Private chartTitles As PassChartTitlesType
    Private rowLabels() As String
    Private columnLabels() As String
    ''' <summary>
    ''' Indexed (input row 1 to 5, column). Index 0 of both dimensions is never read.
    ''' </summary>
    Private passValues(,) As Double
    Private columnValues() As Double
    ''' <summary>
    ''' One entry per column, filled from index 1. Slot 0 stays at its default.
    ''' </summary>
    Private results() As PassTypes.PASSProp1aType
    Private panel As BRAVATRO.PanelFrm
    Private dataRecords() As PlotData.VariableInfo
    Private startTicks As Long

    ''' <summary>
    ''' Finds the smallest whole N whose power reaches prop.Power. On success, prop.N is set and its
    ''' power is recomputed. On failure, N, Alpha and Power all become -1.7E+308.
    ''' </summary>
    Private Sub SolveForN(ByRef prop As PassTypes.PASSProp1aType _
            , ByRef accept As PassTypes.PassProp1Type, ByRef frm As BRAVATRO.PanelFrm)
        'Find N such that power >= desired
        Dim found As Integer
        Dim lowPower As Double
        Dim trial As PassTypes.PASSProp1aType
        Dim lowN As Double
        ' A tiny positive lower end keeps the first midpoint above zero.
        lowN = 0.00000000000000000001
        Dim iter1 As Integer
        Dim diff As Double
        Dim highN As Double
        Dim iter2 As Integer
        Dim highPower As Double
        ' The search starts from an upper end of 1000. With a finite population it is capped at
        ' PopN, because N cannot exceed it.
        highN = 1000.0#
        If accept.PopN > 0 Then
            highN = Math.Min(highN, accept.PopN)
        End If
        ' Trial values are evaluated on a deep copy, so the bracketing runs never change prop
        ' until the final result is written.
        trial = CType(AppHelpers.DeepCopy(prop), PassTypes.PASSProp1aType)
        found = 0
        ' When P0 equals P1 there is no effect to detect, so no N can reach the target. found
        ' stays 0 and the sentinel branch runs.
        If (trial.P0 <> trial.P1) Then
            For iter1 = 1 To 1000
                trial.N = highN
                ' In exact mode, critical values depend on N and must be rebuilt before every
                ' power evaluation.
                If (accept.CalcApproxPower = 0) Then
                    Call PowerCalculator2.ComputeCriticalValues(trial, accept)
                End If
                Call PowerCalculator2.ComputeApproxPower(trial, accept)
                If (trial.PowerTrial >= prop.Power) Then
                    highN = trial.N
                    found = 1
                    Exit For
                Else
                    ' Each shortfall moves the lower end to the N just tried and widens the upper
                    ' end tenfold, for example 1000, then 10000. If PopN caps it, the loop keeps
                    ' retrying PopN and ends unfound.
                    highN = highN * 10.0#
                    lowN = trial.N
                    If (accept.PopN > 0) Then
                        highN = Math.Min(highN, accept.PopN)
                    End If
                End If
            Next
        End If

        If found = 1 Then
            ' Starting the power gap at 20 keeps the tolerance exit from firing before both ends
            ' have a real power.
            highPower = 10.0#
            lowPower = -10.0#
            For iter2 = 1 To 1000
                ' The midpoint may be fractional. Only ceilings are compared and reported.
                trial.N = (lowN + highN) / 2.0#
                With frm
                  RichTextHelper.AppendNote( _
                        .RichTextBox_Notes, If(accept.CalcApproxPower <> 0, StringTable2.GetText(800442), StringTable2.GetText(800399)) + StringTable2.GetText(800463) + CStr(Math.Ceiling(trial.N)))
                End With

                If (accept.CalcApproxPower = 0) Then
                    Call PowerCalculator2.ComputeCriticalValues(trial, accept)
                End If
                Call PowerCalculator2.ComputeApproxPower(trial, accept)
                If (trial.PowerTrial >= prop.Power) Then
                    highN = trial.N
                    highPower = trial.PowerTrial
                Else
                    lowN = trial.N
                    lowPower = trial.PowerTrial
                End If
                diff = highPower - lowPower
                ' The search stops on a tiny power gap, or once both ends round up to the same
                ' whole N. For example, lowN 37.4 and highN 37.9 both give 38.
                If (diff < 0.00000001# Or Math.Ceiling(highN) = Math.Ceiling(lowN)) Then Exit For
                ' In exact mode, adjacent ceilings are close enough. For example, lowN 37.2 and
                ' highN 38.1 give 38 and 39, so the search stops and N becomes 39.
                If (accept.CalcApproxPower = 0 And Math.Ceiling(highN) - Math.Ceiling(lowN) <= 1) Then Exit For
            Next
            ' The upper end is the side known to meet the target, so its ceiling is the reported
            ' N.
            prop.N = Math.Ceiling(highN)
            Call PowerCalculator2.ComputeApproxPower(prop, accept)
        Else
            ' This sentinel marks that no solution was found, and callers see it in every solved
            ' field.
            prop.N = -1.7E+308
            prop.Alpha = -1.7E+308
            prop.Power = -1.7E+308
        End If

    End Sub
    ''' <summary>
    ''' Given N, this finds the alternative proportion that just reaches prop.Power. Search 1 looks
    ''' above P0 and Search 0 below it. Unlike SolveForN, it makes no ComputeCriticalValues call
    ''' between trials. For any other Search value, prop is left as it was.
    ''' </summary>
    Private Sub SolveForP1(ByRef prop As PassTypes.PASSProp1aType _
            , ByRef accept As PassTypes.PassProp1Type, ByRef frm As BRAVATRO.PanelFrm)
        'Given N, do Cross Search

        Dim found As Integer
        Dim lowP1 As Double
        Dim trial As PassTypes.PASSProp1aType
        Dim highP1 As Double
        Dim iter1 As Integer
        Dim lowPower As Double
        Dim highPower As Double
        Dim iter2 As Integer
        Dim diff As Double
        Dim endP1 As Double
        Dim startP1 As Double
        Dim iter3 As Integer

        Select Case accept.Search
            Case 1
                ' The upper-side search is bracketed between just above P0 and 1.
                lowP1 = prop.P0 + 1.0E-200

                highP1 = 1.0#

                trial = CType(AppHelpers.DeepCopy(prop), PassTypes.PASSProp1aType)
                found = 0
                ' If power at the upper end falls short, the lower end moves there and the upper
                ' end grows tenfold.
                For iter1 = 1 To 1000
                    trial.P1 = highP1
                    Call PowerCalculator2.ComputeApproxPower(trial, accept)
                    If (trial.PowerTrial >= prop.Power) Then
                        highP1 = trial.P1
                        found = 1
                        Exit For
                    Else
                        highP1 = highP1 * 10.0#
                        lowP1 = trial.P1
                    End If
                Next
                If (found = 1) Then
                    highPower = 10.0#
                    lowPower = -10.0#
                    ' The bisection is limited to 50 halvings, or fewer once the power gap between
                    ' the two ends drops under 1E-8.
                    For iter2 = 1 To 50
                        trial.P1 = (lowP1 + highP1) / 2.0#
                        With frm
                          RichTextHelper.AppendNote(.RichTextBox_Notes, StringTable2.GetText(800472) + CStr(trial.P1))
                        End With
                        Call PowerCalculator2.ComputeApproxPower(trial, accept)
                        If (trial.PowerTrial >= prop.Power) Then
                            highP1 = trial.P1
                            highPower = trial.PowerTrial
                        Else
                            lowP1 = trial.P1
                            lowPower = trial.PowerTrial
                        End If
                        diff = highPower - lowPower
                        If (diff < 0.00000001#) Then Exit For
                    Next
                    ' The upper end, which always meets the target, is re-evaluated so that
                    ' PowerTrial matches the P1 returned.
                    trial.P1 = highP1
                    Call PowerCalculator2.ComputeApproxPower(trial, accept)
                    prop.PowerTrial = trial.PowerTrial
                    prop.P1 = trial.P1
                Else
                    prop.PowerTrial = -1.7E+308
                    prop.P1 = -1.7E+308
                End If
            Case 0
                ' The lower-side search is bracketed from just above 0 to just below P0. Power is
                ' expected to fall as P1 approaches P0.
                startP1 = 1.0E-200
                endP1 = prop.P0 - 1.0E-200

                trial = CType(AppHelpers.DeepCopy(prop), PassTypes.PASSProp1aType)
                trial.P1 = startP1
                Call PowerCalculator2.ComputeApproxPower(trial, accept)
                ' The search only proceeds if the far end already exceeds the target. Otherwise no
                ' P1 below P0 can reach it, and the sentinel is stored.
                If (trial.PowerTrial > prop.Power) Then
                    lowPower = -10.0#
                    highPower = 10.0#
                    For iter3 = 1 To 50
                        trial.P1 = (startP1 + endP1) / 2.0#
                        With frm
                          RichTextHelper.AppendNote(.RichTextBox_Notes, StringTable2.GetText(800472) + CStr(trial.P1))
                        End With
                        Call PowerCalculator2.ComputeApproxPower(trial, accept)
                        ' Here startP1 is the side meeting the target, so the bracket closes
                        ' toward P0 from below.
                        If (trial.PowerTrial >= prop.Power) Then
                            startP1 = trial.P1
                            highPower = trial.PowerTrial
                        Else
                            endP1 = trial.P1
                            lowPower = trial.PowerTrial
                        End If
                        diff = highPower - lowPower
                        If (diff < 0.00000001#) Then Exit For
                    Next
                    ' startP1 is the proportion nearest P0 that still met the target.
                    trial.P1 = startP1
                    Call PowerCalculator2.ComputeApproxPower(trial, accept)
                    prop.PowerTrial = trial.PowerTrial
                    prop.P1 = trial.P1
                Else
                    prop.PowerTrial = -1.7E+308
                    prop.P1 = -1.7E+308
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Loads column col of values into prop. Row 1 is P0, row 2 is the entered parameter converted
    ''' to P1, row 3 is N, row 4 is alpha and row 5 is beta. It then sets accept.AltHypo from the P1
    ''' versus P0 order and, in exact mode, the critical values.
    ''' </summary>
    Private Sub MakeSolution(ByRef col As Integer, ByRef values As Double(,) _
            , ByRef prop As PassTypes.PASSProp1aType, ByRef accept As PassTypes.PassProp1Type)
        'Make a single solution
        Dim dummy As Integer

        prop.Finish = 0   'No user input here
        With prop
          .iter = 0   'Always starts at No. 1
            ' P1 is not read directly. SolveForParameter derives it from row 2 and P0 according to
            ' accept.ParmType.
            .P0 = values(1, col)
            'Next found to P1
            PowerCalculator2.SolveForParameter(0, accept.ParmType, values(2, col), .P0, .P1, dummy)
            .N = values(3, col)
            ' N is kept at least 1. For example, an entered 0 becomes 1.
            If (.N < 1) Then .N = 1
            .Alpha = values(4, col)
            .Beta = values(5, col)
            ' Target power is the complement of beta, so beta 0.2 gives power 0.8.
            .Power = 1.0# - .Beta

            'Although these are not in pass_prop_1 list, there are computed in some of the
            '   one_prop funs, but not in others; call them here with a dummy value for it
            .Old1 = -1.7E+308
            .Old2 = -1.7E+308  'Mean1 in binomial
        End With

        'Here is an interesting problem because the strings can either be < or > where the
        '   text in the output makes it appear that there is only one direction when there are two
        '   To make this easier, I'll fix alt_hypo of the pass_prop_1_temp structure here, and
        '   so then, in the main driving programs, there is no need to figure this out
        With accept
            Select Case .AltHypo2
              Case _AltHypo2.OneSided
                ' A P1 equal to P0 falls into the left-sided case.
                If (prop.P1 > prop.P0) Then
                  .AltHypo = _AltHypo.OneSidedRight
                Else
                  .AltHypo = _AltHypo.OneSidedLeft
                End If
              Case _AltHypo2.TwoSided
                .AltHypo = _AltHypo.TwoSided
            End Select
            ' Exact mode needs critical values for this column's N and alpha before any power
            ' call.
            If (.CalcApproxPower = 0) Then Call PowerCalculator2.ComputeCriticalValues(prop, accept)
        End With

    End Sub
    ''' <summary>
    ''' Combines the direction implied by every pairing of a P0 row with a parameter column into
    ''' accept.AltHypoDirection. It folds from whatever value that field already holds. dims(1) and
    ''' dims(2) are the loop limits, and dims(0) is not read.
    ''' </summary>
    Private Sub SetAltHypoDirection(ByVal dims() As Integer, ByVal parmValues() As Double _
      , ByVal p0Values() As Double, ByRef accept As PassTypes.PassProp1Type)
        'Determine if an Alt. of >, <, or two sided is possible; returns AlternativeNeither (ANy)
        Dim row As Integer
        Dim col As Integer
        Dim p1 As Double
        Dim dummy As Integer

        Select Case accept.AltHypo2
          Case _AltHypo2.OneSided
            Select Case accept.SolveFor
              Case 2  'Alpha
                Select Case accept.Search
                  Case 1
                    ' When solving for alpha there is no P1 ordering to inspect, so the direction
                    ' follows the Search setting alone.
                    accept.AltHypoDirection = _AltHypoDirection2.Up
                  Case Else
                    accept.AltHypoDirection = _AltHypoDirection2.Down
                End Select
              Case Else 'All other solve_for's
                'Do for each row
                For row = 1 To dims(1)
                    'Do for each column
                    For col = 1 To dims(2)
                      ' Each pairing is converted to its P1 the same way MakeSolution does, so the
                      ' direction here matches the one the solver later uses.
                      PowerCalculator2.SolveForParameter(0, _
                        accept.ParmType, parmValues(col), p0Values(row), p1, dummy)
                        accept.AltHypoDirection = PowerCalculator2.GetAltDirection(p1, p0Values(row), accept.AltHypoDirection)
                      ' Once both directions have appeared, no further pairing can change the
                      ' outcome.
                      If (accept.AltHypoDirection = _AltHypoDirection2.UpAndDown) Then Exit Sub
                    Next
                Next
            End Select 'Case/else
          Case _AltHypo2.TwoSided
            accept.AltHypoDirection = _AltHypoDirection2.TwoSided
        End Select

    End Sub

    ''' <summary>
    ''' Writes the closing notes about the power method used. Approximate mode writes one line.
    ''' Exact mode writes lines chosen by procType, by whether approximation replaced exact power
    ''' above MaxNExactPower, and by SolveFor.
    ''' </summary>
    Private Sub WriteResultsNotes(ByVal procType As Integer, ByRef accept As PassTypes.PassProp1Type _
      , ByVal writer As PlotData.HeType)
        'Make results sheet
        Dim sampleText As String
        ' Only the value 1 counts as approximate here, and any other value takes the exact-mode
        ' notes.
        If (accept.CalcApproxPower = 1) Then
            ReportPrinter.Commit(writer)
            Select Case procType
              Case 0
                ReportPrinter.WriteCell(StringTable2.GetText(800503), 0, writer)
              Case Else
                ReportPrinter.WriteCell(StringTable2.GetText(800622), 0, writer)
            End Select
        Else
            sampleText = StringTable2.GetText(800749)
            ' A finite population switches the wording used in every exact-mode note below.
            If (accept.PopN > 0) Then sampleText = StringTable2.GetText(800766)
            ' These notes state the N limit above which the approximation was used in place of
            ' exact power.
            If (accept.ApproxUsedForExact = 1) Then
                Select Case procType
                    Case 0 '1 samp p
                        ReportPrinter.Commit(writer)
                        ReportPrinter.WriteCell(StringTable2.GetText(800795) + sampleText + StringTable2.GetText(800886) _
                          + CStr(accept.MaxNExactPower) + StringTable2.GetText(172067), 0, writer)

                        ReportPrinter.WriteCell(StringTable2.GetText(800981), 0, writer)
                    Case 1 'Two p's
                        ReportPrinter.Commit(writer)
                        ReportPrinter.WriteCell(StringTable2.GetText(801189) + sampleText + StringTable2.GetText(800886) _
                          + CStr(accept.MaxNExactPower) + StringTable2.GetText(172067), 0, writer)
                        ReportPrinter.WriteCell(StringTable2.GetText(801252), 0, writer)

                    Case 2 '2 p's
                        ReportPrinter.Commit(writer)
                        ReportPrinter.WriteCell(StringTable2.GetText(801390) + sampleText + StringTable2.GetText(800886) _
                          + CStr(accept.MaxNExactPower) + StringTable2.GetText(172067), 0, writer)
                        ReportPrinter.WriteCell(StringTable2.GetText(801467), 0, writer)
                    Case 3
                        ReportPrinter.Commit(writer)

                        ReportPrinter.WriteCell(StringTable2.GetText(801550) _
                          + sampleText + StringTable2.GetText(801613), 0, writer)

                        ReportPrinter.WriteCell(StringTable2.GetText(801736) + CStr(accept.MaxNExactPower) + StringTable2.GetText(801745), 0, writer)

                  End Select
            Else
                Select Case procType
                    Case 0 '1 samp p
                        ReportPrinter.Commit(writer)
                        ReportPrinter.WriteCell(StringTable2.GetText(800795) + sampleText + StringTable2.GetText(801818), 0, writer)
                        ' Solving for alpha adds two extra note lines for the one-sample case.
                        If (accept.SolveFor = 2) Then
                            ReportPrinter.WriteCell(StringTable2.GetText(801895) + sampleText + StringTable2.GetText(802029), 0, writer)
                            ReportPrinter.WriteCell(StringTable2.GetText(802090), 0, writer)
                        End If
                    Case 1 'Two p's
                        ReportPrinter.Commit(writer)
                        ReportPrinter.WriteCell(StringTable2.GetText(801189) + sampleText + StringTable2.GetText(801818), 0, writer)
                    Case 2 '2 p's
                        ReportPrinter.Commit(writer)
                        ReportPrinter.WriteCell(StringTable2.GetText(801390) + sampleText + StringTable2.GetText(801818), 0, writer)
              End Select
            End If
        End If

    End Sub


    ''' <summary>
    ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
    ''' the panel, sets the test direction, solves each scenario column and writes the notes. The
    ''' scenario columns passValues(1 to 5, col) (P0, the entered P1, N, alpha, beta, as
    ''' MakeSolution reads them) and the settings acceptInput are read by no file.
    ''' </summary>
    Public Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
        ' The records and the panel are kept in fields, and the panel becomes the target of the
        ' search progress notes.
        dataRecords = Records
        panel = Frm
        ' With no scenario column there is nothing to solve.
        If passValues Is Nothing Then Exit Sub
        ' Dimension 1 is the column dimension, so colCount is the last scenario column.
        colCount = passValues.GetUpperBound(1)
        Dim p0Values(colCount) As Double, parmValues(colCount) As Double
        For colLoop = 1 To colCount
            p0Values(colLoop) = passValues(1, colLoop)
            parmValues(colLoop) = passValues(2, colLoop)
        Next
        ' Passing colCount as both limits pairs every column's P0 with every column's parameter,
        ' not only matching columns.
        SetAltHypoDirection(New Integer() {0, colCount, colCount}, parmValues, p0Values, acceptInput)
        ReDim results(colCount)
        For colLoop = 1 To colCount
            ' The T array is resized to NumTests before each column, so per-test storage has the
            ' right length for MakeSolution and the solvers.
            ReDim Metrics.T(Metrics.NumTests)
            MakeSolution(colLoop, passValues, Metrics, acceptInput)
            ' SolveFor 1 searches the proportion on the side Search gives (as
            ' PowerCalculator2.InitializeSolveFor reads it), 2 is alpha, for which no search is in
            ' the files; the others search N.
            Select Case acceptInput.SolveFor
                Case 1
                    SolveForP1(Metrics, acceptInput, panel)
                ' For alpha no search runs, and the column keeps the values MakeSolution loaded.
                Case 2
                Case Else
                    SolveForN(Metrics, acceptInput, panel)
            End Select
            ' Each column's outcome is stored here before the next column overwrites Metrics.
            results(colLoop) = Metrics
        Next
        ' procType 0 selects the one-sample wording in the notes.
        WriteResultsNotes(0, acceptInput, reportWriter)
    End Sub
End Class
End Namespace
