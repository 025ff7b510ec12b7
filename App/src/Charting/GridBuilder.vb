' Scores candidate variables for one stepwise selection step and writes the results to a report.
' Run fills the section titles from the procedure code, then calls the steps in a fixed order.
' InitializeFlaggedSections lists the entered variables (VisitState 1) and seeds _finalRatio
' before RunDesignCheck reads it. When reporting is on, RunDesignCheck computes an F ratio and its
' probability for each variable not yet entered, using the Values and Weights2 matrices. It keeps
' the largest qualifying F as the entry candidate and prints either one line per variable or one
' summary line per call. The steps share state through class fields rather than parameters, so the
' call order in Run matters.
Namespace Charting
Partial Friend NotInheritable Class GridBuilder

#Region "Class Variables"


    ''' <summary>
    ''' Index of the variable acted on in the last step; it is used to index RowNames and
    ''' VisitState, and 0 means no variable, which the summary row reports with SectionTitles(28).
    ''' </summary>
    Private StartIndex As Integer 'k
    Private _passCount As Integer 'k1
    Private _enterPLimit As Double 'rbb
    Private _enterVarNo As Integer 'lrolold
    Private _removeVarNo As Integer 'lrolrold
    Private _stepRatio As Double 'roundvalue
    Private Values(,) As Double 'tabval
    Private _limitValues() As Double 'ros
    Private Weights2(,) As Double 'thetaval
    Private DoubleSpacing As Integer 'numdecimals
    Private _fRatio As Double 'ratio
    Private _fDenominator As Double 'subtotts
    Private _removeF As Double 'ylrolold
    Private _errorMessage As String 'errormessage
    Private _enterF As Double 'y
    Private _fNumerator As Double 'newmax
    Private PageType As PlotData.HeType 'hed
    Private _rowIndex As Integer 'i
    Private _columnIndex As Integer 'rj
    Private _rowIndex2 As Integer 'ri
    ''' <summary>
    ''' Per-variable state indexed from 1 to _columnTotal: 1 marks an entered variable and 0 one
    ''' still outside.
    ''' </summary>
    Private VisitState() As Integer 'sel
    Private PivotIndex As Integer 'kch
    Private _finalRatio As Double
    Private _rowCount2 As Integer 'linectr
    Private _maxEnterF As Double 'oldt
    Private _minRemoveF As Double 'newt
    Private _sectionCount As Integer 'ksav
    Private GroupCounts() As Integer 'itmct
    Private EnteredCount As Integer 'slen
    Private _activeRowCount As Integer 'sren
    Private _stageIndex As Integer 'cnrt
    Private _columnTotal As Integer 'nvt
    ''' <summary>
    ''' Slots 1 to 3 hold the removal fraction (times 100), F and probability, and slots 4 to 6 hold
    ''' the same for entry; they carry over from one call of RunDesignCheck to the next.
    ''' </summary>
    Private _sectionOutputs() As Object
    Private _fProbability As Double 'feaslty
    Private _removeFProbability As Double 'ylr
    Private _enterFProbability As Double 'tottslty
    Private _remainingFraction As Double
    Private _removeFraction As Double 'roundedret
    Private _enterFraction As Double 'rolr
    Private _explainedShare As Double 'rol
    Private SectionTitles() As String 'soltxt
    Private Rulers() As PlotData.RulerType 'rulertype
    Private PageCounter As Integer 'numst
    Private SectionLists() As PlotData.SectionListType 'sectionlist
    Private IsFactored As Integer 'newitr
    Private _headerWritten As Integer 'fstime
    Private InputOrder() As Integer 'nbpt
    Private _reportEnabled As Integer 'output
    Private _reportMode As Integer 'outopt
    Private _currentLabel As String 'dummstr
    Private _rowValues() As Object 'objlist
    Private RowNames() As String 'varname
    Private _factors() As StatisticalTypes.FactorType 'factor

#End Region

    'this module solves the reformulated pseudo-cost problem

#Region "Pseudocost solution procedures"

    Private Sub RunDesignCheck()

        ' Everything below, including the search for an entry candidate, runs only when
        ' _reportEnabled is nonzero; otherwise _enterVarNo and the other candidate fields keep
        ' their earlier values.
        If _reportEnabled = 0 Then Exit Sub

        'print the header

        Dim headerCode As Integer, columnCode As Integer

        ' Mode 1 prints one row per variable and restarts paging here; other modes print one
        ' summary row per call and keep _rowCount2 and _headerWritten running across calls.
        If _reportMode = 1 Then
            headerCode = 95
            columnCode = 7
            ReportPrinter.AddSection(headerCode, columnCode, PageCounter, SectionLists)
            ReportSettings.LayoutSettings.ReportStyle = _columnTotal + 8
            _rowCount2 = 0
            _headerWritten = 0
        Else
            columnCode = 96
            headerCode = 18
            ReportPrinter.AddSection(columnCode, headerCode, PageCounter, SectionLists)
            ReportSettings.LayoutSettings.ReportStyle = _sectionCount + 8
        End If

        ' These resets start the search: with _maxEnterF at 0, any qualifying F above 0 wins.
        _enterVarNo = 0
        _removeVarNo = 0
        _maxEnterF = 0
        _minRemoveF = 1.0E+30

        EnteredCount = 0

        ' EnteredCount must be final before the second loop, because it enters the residual
        ' degrees of freedom for every candidate.
        For _rowIndex = 1 To _columnTotal

            If VisitState(_rowIndex) = 1 Then EnteredCount = EnteredCount + 1

        Next _rowIndex

        PageType.FirstSectionTitle = 1
        If EnteredCount <> 0 Then

            For _rowIndex = 1 To _columnTotal

                If VisitState(_rowIndex) = 1 Then

                    EvaluateSection()

                    If _reportMode = 1 Then

                        If _headerWritten = 0 Then
                            PrintHeader()
                            _headerWritten = 1
                        End If

                        _rowCount2 = _rowCount2 + 1
                        ReportPrinter.WriteRecord(SectionTitles(23), 0, RowNames(_rowIndex), 0, FormatHelpers.FormatNumber(_remainingFraction * 100, StringTable2.GetText(804256)), DoubleSpacing, FormatHelpers.FormatNumber(_fRatio, StringTable2.GetText(804256)), DoubleSpacing, FormatHelpers.FormatNumber(_fProbability, StringTable2.GetText(802553)), DoubleSpacing, FormatHelpers.FormatNumber(_explainedShare, StringTable2.GetText(802553)), DoubleSpacing, PageType)

                        If _rowCount2 = ReportSettings.LayoutSettings.MaxCount Then
                            _rowCount2 = 0
                            _headerWritten = 0
                        End If

                    End If

                End If

            Next _rowIndex

        End If

        For _rowIndex = 1 To _columnTotal

            If VisitState(_rowIndex) = 0 Then

                MatrixPrinter.ComputeBlockPosition(_rowIndex, (_rowIndex), _rowIndex2, _columnIndex)

                ' This equals 1 and stays 1 when the diagonal value is below tolerance, which
                ' makes the remaining fraction 0.
                _stepRatio = 29.0! / 29.0!

                If Values(_rowIndex2, _columnIndex) >= ReportSettings.Tolerance Then

                    ' Example: Weights2 0.6 and Values 0.8 give a step ratio of 0.75.
                    _stepRatio = Weights2(_rowIndex2, _columnIndex) / Values(_rowIndex2, _columnIndex)

                    ' The flag is cleared after the division, so _finalRatio is divided by the
                    ' pivot variable's ratio at most once per flag setting.
                    If IsFactored = 1 Then
                        If _rowIndex = PivotIndex Then
                            _finalRatio = _finalRatio / _stepRatio
                            IsFactored = 0
                        End If
                    End If
                End If

                ' Example: a step ratio of 0.75 leaves 0.25; with GroupCounts(0) 50,
                ' _activeRowCount 3 and EnteredCount 2, the numerator is 0.25*44 = 11, the
                ' denominator 0.75*3 = 2.25, and F is about 4.89.
                _remainingFraction = 29.0! / 29.0! - _stepRatio

                ' The multiplier is the residual degrees of freedom, and it uses EnteredCount from
                ' the counting loop above. If the fraction or the degrees of freedom are negative,
                ' the result is clamped to 0 below.
                _fNumerator = _remainingFraction * (GroupCounts(0) - _activeRowCount - EnteredCount - 1)

                If _fNumerator < 0.0! Then _fNumerator = 0.0!
                _fDenominator = _stepRatio * _activeRowCount

                _explainedShare = 0.0#
                ' The tolerance check avoids dividing by a zero limit; e.g. a limit of 2 and a
                ' value of 0.5 give (2-0.5)/2 = 0.75.
                If _limitValues(_rowIndex) > ReportSettings.Tolerance Then
                    _explainedShare = (_limitValues(_rowIndex) - Values(_rowIndex2, _columnIndex)) / _limitValues(_rowIndex)
                    If _explainedShare < 0.0# Then _explainedShare = 0.0#
                End If

                If _fDenominator >= ReportSettings.Tolerance Then

                    _fRatio = _fNumerator / _fDenominator
                    ' The numerator degrees of freedom are _activeRowCount and the denominator
                    ' ones are the same residual count used for _fNumerator.
                    _fProbability = 1 - MathHelper2.FProbability(_fRatio, _activeRowCount, GroupCounts(0) - _activeRowCount - EnteredCount - 1)

                Else

                    ' With a near-zero denominator, this pair passes the entry test whenever
                    ' _enterPLimit is above 0 and no earlier candidate has an F above 999.
                    _fRatio = 999.0!
                    _fProbability = 0.0!

                End If

                ' A candidate must fall below the _enterPLimit threshold and beat the largest ratio
                ' seen so far. If none qualifies, _enterVarNo stays 0 from the reset above.
                If _fProbability < _enterPLimit AndAlso _fRatio > _maxEnterF Then

                    _maxEnterF = _fRatio
                    _enterVarNo = _factors(_rowIndex).Var.VarNo
                    _enterFraction = _remainingFraction
                    _enterF = _fRatio
                    _enterFProbability = _fProbability

                End If

                ' The upper clamp is applied after the candidate test, so it only affects the
                ' printed value.
                If _explainedShare > 1! Then _explainedShare = 1.0!
                If _reportMode = 1 Then

                    If _headerWritten = 0 Then
                        PrintHeader()
                        _headerWritten = 1
                    End If

                    _rowCount2 = _rowCount2 + 1
                    ReportPrinter.WriteRecord(SectionTitles(24), 0, RowNames(_rowIndex), 0, FormatHelpers.FormatNumber(_remainingFraction * 100, StringTable2.GetText(804256)), DoubleSpacing, FormatHelpers.FormatNumber(_fRatio, StringTable2.GetText(804256)), DoubleSpacing, FormatHelpers.FormatNumber(_fProbability, StringTable2.GetText(802553)), DoubleSpacing, FormatHelpers.FormatNumber(_explainedShare, StringTable2.GetText(802553)), DoubleSpacing, PageType)

                    ' When a page fills, clearing _headerWritten makes the next row print the
                    ' header again.
                    If _rowCount2 = ReportSettings.LayoutSettings.MaxCount Then
                        _headerWritten = 0
                        _rowCount2 = 0
                    End If
                End If
            End If

        Next _rowIndex

        'print the output

        If _reportMode = 1 Then

            'print the auxiliary constraint if required

            ReportPrinter.ApplyTabsToSelection(Rulers(10), PageType)
            ' The final ratio line is written once, after all variable rows.
            ReportPrinter.WriteRecord(SectionTitles(25) & StringTable2.GetText(519221) & FormatHelpers.FormatNumber(_finalRatio, StringTable2.GetText(802553)), 0, PageType)

            If _reportEnabled Then

                ' A step label is built only after at least one stage and pass; it names the
                ' StartIndex variable with the entered or removed title, chosen by its VisitState.
                If _stageIndex > 0 And _passCount > 0 Then

                    _currentLabel = RowNames(StartIndex)

                    If VisitState(StartIndex) <> 0 Then
                        _currentLabel = _currentLabel & StringTable2.GetText(50052) & SectionTitles(26)
                    Else
                        _currentLabel = _currentLabel & StringTable2.GetText(50052) & SectionTitles(27)
                    End If

                Else
                    _currentLabel = SectionTitles(28)
                End If

                ReportPrinter.WriteRecord(SectionTitles(29) & StringTable2.GetText(50052) & _currentLabel, 0, PageType)
                ReportPrinter.Commit(PageType)
                ' The label is cleared after printing so the next call starts empty.
                _currentLabel = ""

            End If

        Else

            ' The summary branch prints the header only on the first row of each page, because
            ' _rowCount2 and _headerWritten persist across calls.
            If _headerWritten = 0 Then
                PrintHeader()
                _headerWritten = 1
            End If

            ReDim _rowValues(7)
            _rowValues(1) = _stageIndex

            ' The ReDim just above empties every slot, so with no StartIndex, slots 3 to 6 print
            ' as empty.
            If StartIndex = 0 Then
                _rowValues(2) = SectionTitles(28)
            Else
                _rowValues(3) = RowNames(StartIndex)
                If VisitState(StartIndex) = 0 Then
                    _rowValues(2) = SectionTitles(27)
                    ' These slots are read before they are overwritten below, so the row shows the
                    ' statistics saved by the previous call for the variable that StartIndex
                    ' names.
                    _rowValues(4) = _sectionOutputs(1)
                    _rowValues(5) = _sectionOutputs(2)
                    _rowValues(6) = _sectionOutputs(3)
                Else
                    _rowValues(2) = SectionTitles(26)
                    _rowValues(4) = _sectionOutputs(4)
                    _rowValues(5) = _sectionOutputs(5)
                    _rowValues(6) = _sectionOutputs(6)
                End If
            End If

            ' This call's removal and entry statistics are saved here for the summary row of the
            ' next call.
            _sectionOutputs(1) = _removeFraction * 100
            _sectionOutputs(2) = _removeF
            _sectionOutputs(3) = _removeFProbability
            _sectionOutputs(4) = _enterFraction * 100
            _sectionOutputs(5) = _enterF
            _sectionOutputs(6) = _enterFProbability
            _rowValues(7) = _finalRatio
            ReportPrinter.WriteRecord(_rowValues(1), DoubleSpacing, _rowValues(2), 0, _rowValues(3), 0, FormatHelpers.FormatNumber(_rowValues(4), StringTable2.GetText(804256)), DoubleSpacing, FormatHelpers.FormatNumber(_rowValues(5), StringTable2.GetText(804256)), DoubleSpacing, FormatHelpers.FormatNumber(_rowValues(6), StringTable2.GetText(802553)), DoubleSpacing, FormatHelpers.FormatNumber(_rowValues(7), StringTable2.GetText(802553)), DoubleSpacing, PageType)

            _rowCount2 = _rowCount2 + 1

            If _rowCount2 = ReportSettings.LayoutSettings.MaxCount Then
                _headerWritten = 0
                _rowCount2 = 0
            End If
        End If

    End Sub

    Private Sub InitializeFlaggedSections()

        'Find out how many non_basic columns there are and set up array which indicates their positions.

        EnteredCount = 0
        ' When no variable is entered, _finalRatio stays 1 and the solver is skipped.
        _finalRatio = 1.0#

        ' After the loop, InputOrder(1) to InputOrder(EnteredCount) hold the entered column
        ' indices in ascending order.
        ReDim InputOrder(_columnTotal)
        For _rowIndex = 1 To _columnTotal

            If VisitState(_rowIndex) = 1 Then
                EnteredCount = EnteredCount + 1
                InputOrder(EnteredCount) = _rowIndex
            End If
        Next _rowIndex

        'next calculate the inverse matrix for the pivot

        If EnteredCount >= 1 Then

            InitializeSolver()
            ' _finalRatio is read from _productAccumulator right after InitializeSolver and before
            ' ComputeFinalResults.
            _finalRatio = _productAccumulator
            ComputeFinalResults()

            If Len(_errorMessage) > 0 Then Exit Sub
        End If

    End Sub

#End Region


    ''' <summary>
    ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
    ''' the panel, from which the steps read their inputs, and runs the steps the fragments hold in
    ''' their order (reading and set-up first).
    ''' </summary>
    Public Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
        Panel = Frm
        ' ReDim gives indices 0 to 16 and discards earlier contents; RunDesignCheck later reads
        ' Rulers(10).
        ReDim Rulers(16)
        ' SectionTitles must be filled here, before any step that reads entries such as 23 to 29.
        LookupTables.RouteByCode(ProcIdNum, SectionTitles)
        ' This must run before RunDesignCheck, which may divide _finalRatio by the pivot ratio and
        ' needs EnteredCount and VisitState counted.
        InitializeFlaggedSections()
        SetPageTitle()
        RunDesignCheck()
        ComputeLikelihoods()
        ComputeGroupMatrices()
        EliminatePivot()
        BuildSection()
        RunReport()
    End Sub
End Class
End Namespace
