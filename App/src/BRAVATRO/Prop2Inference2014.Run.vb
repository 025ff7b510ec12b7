' Writes a fixed series of result groups into the report held in _heReport, one group after
' another in the order the code lists them. For each group, Run clears _options.NumFormats and
' stores that group's option values in _offsets. It then sets _options.CurrentLine from NCols plus
' DimLen of that array and calls Charting.ReportWriter3.FillResult with a numeric result id for
' each option in the group that is nonzero. After a group, Charting.ReportPrinter.Format3 runs
' only when NumFormats equals exactly 1. State passes through the shared _options, _bootOptions
' and _heReport objects, so the steps in each group must stay in this order.
Imports System

Namespace BRAVATRO
    Partial Public NotInheritable Class Prop2Inference2014

#Region " Data Arrays "

        ''' <summary>
        ''' Groups are written in code order, not by id: 61–69, then 80–81, 85–86, 90–91, 153–158,
        ''' 169–174, 121–126, 137–142, 105–110 and last 95–100, so moving a block moves its output
        ''' within the report.
        ''' </summary>
        Private Sub Run()
            ' NCols is a fixed base added to every group's CurrentLine, so changing it shifts the
            ' starting value of every group alike.
            Dim NCols As Int32 = 8

            ' Run itself never raises NumFormats; it only clears it here, so any value seen by the
            ' check after the FillResult calls comes from code that receives _options. Clearing it
            ' before each group keeps one group's count from reaching the next group's check.
            _options.NumFormats = 0

            ' _offsets is a field rebuilt for each group and overwritten by the next, so after Run
            ' it holds only the last group's array. Its element order matches the order of the
            ' FillResult calls below.
            _offsets = New Int32() {_options.pMann1, _options.pMannCorrect1, _options.pMannZCorr1, _options.pMannZ1, _options.pMannU1, _options.pMannSU1, _options.pMannSU2, _options.pMannTable1, _options.pMannTable2}
            ' CurrentLine is set before any FillResult call of the group, so every call in the
            ' group sees the value computed from this group's array rather than the previous
            ' group's.
            _options.CurrentLine = NCols + DimLen(_offsets)
            ' Each option is only tested against zero: any nonzero value, positive or negative,
            ' triggers its call, and a group whose options are all zero writes nothing. Ids 61
            ' through 69 follow the array's order one to one.
            If _options.pMann1 <> 0 Then Charting.ReportWriter3.FillResult(61, _options, _bootOptions, _heReport)
            If _options.pMannCorrect1 <> 0 Then Charting.ReportWriter3.FillResult(62, _options, _bootOptions, _heReport)
            If _options.pMannZCorr1 <> 0 Then Charting.ReportWriter3.FillResult(63, _options, _bootOptions, _heReport)
            If _options.pMannZ1 <> 0 Then Charting.ReportWriter3.FillResult(64, _options, _bootOptions, _heReport)
            If _options.pMannU1 <> 0 Then Charting.ReportWriter3.FillResult(65, _options, _bootOptions, _heReport)
            If _options.pMannSU1 <> 0 Then Charting.ReportWriter3.FillResult(66, _options, _bootOptions, _heReport)
            If _options.pMannSU2 <> 0 Then Charting.ReportWriter3.FillResult(67, _options, _bootOptions, _heReport)
            If _options.pMannTable1 <> 0 Then Charting.ReportWriter3.FillResult(68, _options, _bootOptions, _heReport)
            If _options.pMannTable2 <> 0 Then Charting.ReportWriter3.FillResult(69, _options, _bootOptions, _heReport)
            ' Format3 runs only for a count of exactly 1; a count of 0, 2 or more skips it, and
            ' the next group then clears the count regardless.
            If _options.NumFormats = 1 Then Charting.ReportPrinter.Format3(_heReport)

            _options.NumFormats = 0

            ' The 5, 10 and 25 groups each hold two options, giving the id pairs 80–81, 85–86 and
            ' 90–91.
            _offsets = New Int32() {_options.pMann5, _options.pMann2Tailed5}
            _options.CurrentLine = NCols + DimLen(_offsets)
            If _options.pMann5 <> 0 Then Charting.ReportWriter3.FillResult(80, _options, _bootOptions, _heReport)
            If _options.pMann2Tailed5 <> 0 Then Charting.ReportWriter3.FillResult(81, _options, _bootOptions, _heReport)
            If _options.NumFormats = 1 Then Charting.ReportPrinter.Format3(_heReport)

            _options.NumFormats = 0

            _offsets = New Int32() {_options.pMann10, _options.pMann2Tailed10}
            _options.CurrentLine = NCols + DimLen(_offsets)
            If _options.pMann10 <> 0 Then Charting.ReportWriter3.FillResult(85, _options, _bootOptions, _heReport)
            If _options.pMann2Tailed10 <> 0 Then Charting.ReportWriter3.FillResult(86, _options, _bootOptions, _heReport)
            If _options.NumFormats = 1 Then Charting.ReportPrinter.Format3(_heReport)

            _options.NumFormats = 0

            _offsets = New Int32() {_options.pMann25, _options.pMann2Tailed25}
            _options.CurrentLine = NCols + DimLen(_offsets)
            If _options.pMann25 <> 0 Then Charting.ReportWriter3.FillResult(90, _options, _bootOptions, _heReport)
            If _options.pMann2Tailed25 <> 0 Then Charting.ReportWriter3.FillResult(91, _options, _bootOptions, _heReport)
            If _options.NumFormats = 1 Then Charting.ReportPrinter.Format3(_heReport)

            _options.NumFormats = 0

            ' Ids 153–158 are written before the binomial and normal groups even though those
            ' groups use lower ids.
            _offsets = New Int32() {_options.pFisher, _options.pFisherLeft, _options.pFisherLeftP, _options.pFisherRight, _options.pFisherRightP, _options.pFisher2}
            _options.CurrentLine = NCols + DimLen(_offsets)
            If _options.pFisher <> 0 Then Charting.ReportWriter3.FillResult(153, _options, _bootOptions, _heReport)
            If _options.pFisherLeft <> 0 Then Charting.ReportWriter3.FillResult(154, _options, _bootOptions, _heReport)
            If _options.pFisherLeftP <> 0 Then Charting.ReportWriter3.FillResult(155, _options, _bootOptions, _heReport)
            If _options.pFisherRight <> 0 Then Charting.ReportWriter3.FillResult(156, _options, _bootOptions, _heReport)
            If _options.pFisherRightP <> 0 Then Charting.ReportWriter3.FillResult(157, _options, _bootOptions, _heReport)
            If _options.pFisher2 <> 0 Then Charting.ReportWriter3.FillResult(158, _options, _bootOptions, _heReport)
            If _options.NumFormats = 1 Then Charting.ReportPrinter.Format3(_heReport)

            _options.NumFormats = 0

            _offsets = New Int32() {_options.pG1, _options.pG1Fix, _options.pG1P, _options.pG1Rel, _options.pG1Borr1, _options.pG1Borr2}
            _options.CurrentLine = NCols + DimLen(_offsets)
            If _options.pG1 <> 0 Then Charting.ReportWriter3.FillResult(169, _options, _bootOptions, _heReport)
            If _options.pG1Fix <> 0 Then Charting.ReportWriter3.FillResult(170, _options, _bootOptions, _heReport)
            If _options.pG1P <> 0 Then Charting.ReportWriter3.FillResult(171, _options, _bootOptions, _heReport)
            If _options.pG1Rel <> 0 Then Charting.ReportWriter3.FillResult(172, _options, _bootOptions, _heReport)
            If _options.pG1Borr1 <> 0 Then Charting.ReportWriter3.FillResult(173, _options, _bootOptions, _heReport)
            If _options.pG1Borr2 <> 0 Then Charting.ReportWriter3.FillResult(174, _options, _bootOptions, _heReport)
            If _options.NumFormats = 1 Then Charting.ReportPrinter.Format3(_heReport)

            _options.NumFormats = 0

            _offsets = New Int32() {_options.pBinom1, _options.pBinom2tail, _options.pBinom1P, _options.pBinom2tailP, _options.pBinomCumLower, _options.pBinomCumUpper}
            _options.CurrentLine = NCols + DimLen(_offsets)
            If _options.pBinom1 <> 0 Then Charting.ReportWriter3.FillResult(121, _options, _bootOptions, _heReport)
            If _options.pBinom2tail <> 0 Then Charting.ReportWriter3.FillResult(122, _options, _bootOptions, _heReport)
            If _options.pBinom1P <> 0 Then Charting.ReportWriter3.FillResult(123, _options, _bootOptions, _heReport)
            ' The test names pBinom2TailP while the array names pBinom2tailP; Visual Basic
            ' identifiers ignore case, so both refer to the same member.
            If _options.pBinom2TailP <> 0 Then Charting.ReportWriter3.FillResult(124, _options, _bootOptions, _heReport)
            If _options.pBinomCumLower <> 0 Then Charting.ReportWriter3.FillResult(125, _options, _bootOptions, _heReport)
            If _options.pBinomCumUpper <> 0 Then Charting.ReportWriter3.FillResult(126, _options, _bootOptions, _heReport)
            If _options.NumFormats = 1 Then Charting.ReportPrinter.Format3(_heReport)

            _options.NumFormats = 0

            _offsets = New Int32() {_options.pNorm1, _options.pNorm2Tail, _options.pNorm1P, _options.pNorm2TailP, _options.pNorm1Z, _options.pNorm2TailZ}
            _options.CurrentLine = NCols + DimLen(_offsets)
            If _options.pNorm1 <> 0 Then Charting.ReportWriter3.FillResult(137, _options, _bootOptions, _heReport)
            If _options.pNorm2Tail <> 0 Then Charting.ReportWriter3.FillResult(138, _options, _bootOptions, _heReport)
            If _options.pNorm1P <> 0 Then Charting.ReportWriter3.FillResult(139, _options, _bootOptions, _heReport)
            If _options.pNorm2TailP <> 0 Then Charting.ReportWriter3.FillResult(140, _options, _bootOptions, _heReport)
            If _options.pNorm1Z <> 0 Then Charting.ReportWriter3.FillResult(141, _options, _bootOptions, _heReport)
            If _options.pNorm2TailZ <> 0 Then Charting.ReportWriter3.FillResult(142, _options, _bootOptions, _heReport)
            If _options.NumFormats = 1 Then Charting.ReportPrinter.Format3(_heReport)

            _options.NumFormats = 0

            ' pFreqOneSampleHeader is tested first, so its id 105 is requested before ids 106–110
            ' of the same group.
            _offsets = New Int32() {_options.pFreqOneSampleHeader, _options.pFrequency1Sample, _options.pTestStatistic, _options.pdf, _options.pPValue, _options.pBoth}
            _options.CurrentLine = NCols + DimLen(_offsets)
            If _options.pFreqOneSampleHeader <> 0 Then Charting.ReportWriter3.FillResult(105, _options, _bootOptions, _heReport)
            If _options.pFrequency1Sample <> 0 Then Charting.ReportWriter3.FillResult(106, _options, _bootOptions, _heReport)
            If _options.pTestStatistic <> 0 Then Charting.ReportWriter3.FillResult(107, _options, _bootOptions, _heReport)
            If _options.pdf <> 0 Then Charting.ReportWriter3.FillResult(108, _options, _bootOptions, _heReport)
            If _options.pPValue <> 0 Then Charting.ReportWriter3.FillResult(109, _options, _bootOptions, _heReport)
            If _options.pBoth <> 0 Then Charting.ReportWriter3.FillResult(110, _options, _bootOptions, _heReport)
            If _options.NumFormats = 1 Then Charting.ReportPrinter.Format3(_heReport)

            _options.NumFormats = 0

            ' The last group, ids 95–100, is written after groups with higher ids, following the
            ' same reset, array and CurrentLine steps.
            _offsets = New Int32() {_options.pCorrelation1S, _options.pCorrelationPValue, _options.pCorr1SAsymmetric, _options.pCorr1SNumber, _options.pCorr1SInclude, _options.pCorr1SCoverage}
            _options.CurrentLine = NCols + DimLen(_offsets)
            If _options.pCorrelation1S <> 0 Then Charting.ReportWriter3.FillResult(95, _options, _bootOptions, _heReport)
            If _options.pCorrelationPValue <> 0 Then Charting.ReportWriter3.FillResult(96, _options, _bootOptions, _heReport)
            If _options.pCorr1SAsymmetric <> 0 Then Charting.ReportWriter3.FillResult(97, _options, _bootOptions, _heReport)
            If _options.pCorr1SNumber <> 0 Then Charting.ReportWriter3.FillResult(98, _options, _bootOptions, _heReport)
            If _options.pCorr1SInclude <> 0 Then Charting.ReportWriter3.FillResult(99, _options, _bootOptions, _heReport)
            If _options.pCorr1SCoverage <> 0 Then Charting.ReportWriter3.FillResult(100, _options, _bootOptions, _heReport)
            ' This final check ends Run without clearing NumFormats, so the count left by this
            ' group's calls remains in _options afterward.
            If _options.NumFormats = 1 Then Charting.ReportPrinter.Format3(_heReport)

        End Sub

#End Region

    End Class

End Namespace
