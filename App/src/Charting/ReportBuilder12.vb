' Runs one report procedure for a panel. Run stores the panel's records and its form in fields,
' then calls a fixed chain of steps. Apart from ReadOptions, which gets the procedure id, none of
' these calls takes arguments or returns a value that is used. Any data one step hands to the next
' must therefore move through the instance fields declared here, so the order of the calls
' matters. A single message field gates the chain: once it holds text after the first three steps,
' that text is appended to the panel's notes and the run stops.
Namespace Charting
Partial Friend NotInheritable Class ReportBuilder12
    ''' <summary>
    ''' Every field here is a private instance field, so values outlive a single call on the same
    ''' object. A second Run starts with whatever the previous run left in them, apart from the two
    ''' fields Run assigns on entry.
    ''' </summary>
    Dim IntOption01 As Integer
    Dim RealOption01 As Double
    Dim RealOption02 As Double
    Dim RealOption03 As Double
    Dim IntOption02 As Integer
    Dim TextOption01 As String
    Dim IntOption03 As Integer
    Dim IntOption04 As Integer
    Dim IntOption05 As Integer
    Dim TextOption02 As String
    Dim TextOption03 As String
    Dim TextOption04 As String
    Dim TextOption05 As String
    Dim _tieGroup As Integer
    Dim RealOption04 As Double
    Dim _tieState As Integer
    Dim _previousScore As Double
    Dim _tieGroupCount As Integer
    Dim IntOption09 As Integer
    Dim IntOption10 As Integer
    Dim RealOption06 As Double
    Dim IntOption11 As Integer
    Dim IntOption12 As Integer
    Dim IntOption13 As Integer
    Dim IntOption14 As Integer
    Dim RealOption07 As Double
    Dim RealOption08 As Double
    Dim RealOption09 As Double
    Dim IntOption15 As Integer
    Dim RealOption10 As Double
    Dim IntOption16 As Integer
    Dim IntOption17 As Integer
    Dim IntOption18 As Integer
    Dim IntOption19 As Integer
    Dim RealOption11 As Double
    Dim RealOption12 As Double
    Dim RealOption13 As Double
    Dim RealOption14 As Double
    Dim RealOption15 As Double
    Dim RealOption16 As Double
    Dim RealOption17 As Double
    Dim RealOption18 As Double
    Dim IntOption20 As Integer
    Dim RealOption19 As Double
    Dim IntOption21 As Integer
    Dim IntOption22 As Integer
    Dim RealOption20 As Double
    Dim RealOption21 As Double
    Dim IntOption23 As Integer
    Dim IntOption24 As Integer
    Dim TextOption06 As String
    Dim RealOption22 As Double
    Dim IntOption25 As Integer
    Dim IntOption26 As Integer
    Dim IntOption27 As Integer
    Dim IntOption28 As Integer
    Dim IntOption29 As Integer
    Dim IntOption30 As Integer
    Dim RealOption23 As Double
    Dim IntOption31 As Integer
    Dim IntOption32 As Integer
    Dim RealOption24 As Double
    Dim RealOption25 As Double
    Dim RealOption26 As Double
    Dim IntOption33 As Integer
    Dim IntOption34 As Integer
    Dim RealOption27 As Double
    Dim IntOption35 As Integer
    Dim IntOption36 As Integer
    Dim IntOption37 As Integer
    Dim IntOption38 As Integer
    Dim TextOption07 As String
    Dim RealOption28 As Double
    Dim RealOption29 As Double
    Dim RealOption30 As Double
    Dim RealOption31 As Double
    Dim RealOption32 As Double
    Dim RealOption33 As Double
    Dim RealOption34 As Double
    Dim RealOption35 As Double
    Dim RealOption36 As Double
    Dim RealOption37 As Double
    Dim RealOption38 As Double
    Dim RealOption39 As Double
    Dim RealOption40 As Double
    Dim RealOption41 As Double
    Dim RealOption42 As Double
    Dim RealOption43 As Double
    Dim RealOption44 As Double
    Dim RealOption45 As Double
    Dim RealOption46 As Double
    Dim RealOption47 As Double
    Dim RealOption48 As Double
    Dim RealOption49 As Double
    Dim TextOption08 As String
    Dim TextOption09 As String
    Dim TextOption10 As String
    Dim RealOption50 As Double
    Dim IntOption39 As Integer
    Dim RealOption51 As Double
    Dim RealOption52 As Double
    Dim TextOption11 As String
    Dim TextOption12 As String
    Dim IntOption40 As Integer
    Dim IntOption41 As Integer
    Dim TextOption13 As String
    Dim TextOption14 As String
    Dim TextOption15 As String
    Dim TextOption16 As String
    Dim IntOption42 As Integer
    Dim LabelListed As Integer
    Dim TextOption17 As String
    Dim IntOption44 As Integer
    Dim IntOption45 As Integer
    Dim IntOption46 As Integer
    Dim IntOption47 As Integer
    Dim _pureErrorMS As Double
    Dim _lackOfFitDf As Double
    Dim _pureErrorDf As Double
    Dim _lackOfFitSS As Double
    Dim _pureErrorSS As Double
    Dim _modelSS As Double
    Dim _totalMS As Double
    Dim _errorMS As Double
    Dim _errorDf As Double
    Dim _modelDf As Double
    Dim _keptTermCount As Integer
    Dim _totalDf As Double
    Dim _residualSS As Double
    Dim IntOption49 As Integer
    Dim IntOption50 As Integer
    Dim IntOption51 As Integer
    Dim IntOption52 As Integer
    Dim IntOption53 As Integer
    Dim _rowIndex As Integer
    Dim IntOption55 As Integer
    Dim IntOption56 As Integer
    Dim IntOption57 As Integer
    Dim IntOption58 As Integer
    Dim _rSquared As Double
    Dim _totalSS As Double
    Dim IntOption59 As Integer
    Dim IntOption60 As Integer
    Dim RealOption67 As Double
    Dim ColumnCount As Integer
    Dim IntOption62 As Integer
    Dim IntOption63 As Integer
    Dim TextOption18 As String
    Dim IntOption64 As Integer
    Dim _missingRowCount As Integer
    Dim _rowCount As Integer
    Dim TextOption19 As String
    Dim IntOption67 As Integer
    Dim RealOption68 As Double
    Dim IntOption68 As Integer
    Dim IntOption69 As Integer
    Dim IntOption70 As Integer
    Dim IntOption71 As Integer
    Dim IntOption72 As Integer
    Dim RealOption69 As Double
    Dim RealOption70 As Double
    Dim SeriesArray01 As Double()
    Dim IntOption73 As Integer
    Dim RealOption71 As Double
    Dim IntOption74 As Integer
    Dim IntOption75 As Integer
    Dim IntOption76 As Integer
    Dim TextOption20 As String
    Dim IntOption77 As Integer
    Dim RealOption72 As Double
    Dim RealOption73 As Double
    Dim TextOption21 As String
    Dim TextOption22 As String
    Dim TextOption23 As String
    Dim IntOption78 As Integer
    Dim IntOption79 As Integer
    Dim _lastRow As Integer
    Dim _firstRow As Integer
    Dim _lastDataRow As Integer
    Dim _maxVarNumber As Integer
    Dim IntOption84 As Integer
    Dim _listedCount As Integer
    Dim _slotCount As Integer
    ''' <summary>
    ''' This field is the failure signal for the first part of Run. Run tests it with Len, which
    ''' returns 0 both for an empty string and for Nothing, so either value means no failure so far.
    ''' </summary>
    Dim _errorMessage As String
    Dim _size As Integer
    Dim IntOption88 As Integer
    Dim IntOption89 As Integer
    Dim IntOption90 As Integer
    Dim IntOption91 As Integer
    Dim IntOption92 As Integer
    Dim IntOption93 As Integer
    Dim IntOption94 As Integer
    Dim IntOption95 As Integer
    Dim IntOption96 As Integer
    Dim IntOption97 As Integer
    Dim RealOption74 As Double
    Dim IntOption98 As Integer
    Dim IntOption99 As Integer
    Dim IntOption100 As Integer
    Dim RealOption75 As Double
    Dim IntOption101 As Integer
    Dim TextOption25 As String
    Dim IntOption102 As Integer
    Dim IntOption103 As Integer
    Dim IntOption104 As Integer
    Dim IntOption105 As Integer
    Dim IntOption106 As Integer
    Dim IntOption107 As Integer
    Dim IntOption108 As Integer
    Dim _dependentVar As Integer
    Dim IntOption110 As Integer
    Dim IntOption111 As Integer
    Dim IntOption112 As Integer
    Dim IntOption113 As Integer
    Dim ObjectArray01 As Object()
    Dim PlotArrayA As Global.Charting.ChartStructures.PlotArrayType
    Dim PlotArrayB As Global.Charting.ChartStructures.PlotArrayType
    Dim ReportBlock As Global.Charting.PlotData.HeType
    Dim ScatterInputA As Global.Charting.PlotData.ScatPlotInType
    Dim ScatterPlotArray As Global.Charting.ChartStructures.ScatterPlotType()
    Dim ScatterInputB As Global.Charting.PlotData.ScatPlotInType
    Dim SectionListArray As Global.Charting.PlotData.SectionListType()
    Dim ValueArray As Global.Charting.ValueModule.ValueType()
    Dim MatrixPrintValue As Global.Charting.MatrixPrinter.MatPrintType
    Dim ObjectValue01 As Object
    Dim TextArray01 As String()
    Dim SpreadOptionsValue As Global.Charting.PlotData.AnalysisRow
    Dim ObjectValue02 As Object
    Dim ObjectValue03 As Object
    Dim _rulers As Global.Charting.PlotData.RulerType()
    Dim _messageTexts As String()
    Dim SeriesArray02 As Double()
    Dim SeriesArray03 As Double()
    Dim SeriesArray04 As Double()
    Dim IntArray01 As Integer()
    Dim _tieSums As Double()
    Dim _sortOrder As Integer()
    Dim IntArray03 As Integer()
    Dim _tieSumSquares As Double()
    Dim IntArray04 As Integer()
    Dim _tieSizes As Integer()
    Dim Matrix01 As Double(,)
    Dim _rowNumbers As Integer()
    Dim _dependentValues As Double()
    Dim SeriesArray08 As Double()
    Dim SeriesArray09 As Double()
    Dim _listedVars As Integer()
    Dim _slotVarNumbers As Integer()
    Dim Assignments As Integer()
    Dim IntArray10 As Integer()
    Dim IntArray11 As Integer()
    Dim Matrix02 As Double(,)
    Dim _termSS As Double()
    Dim Labels As String()
    Dim Cube01 As Integer(,,)
    Dim _slotMeans As Double()
    Dim SeriesArray12 As Double()
    Dim IntArray12 As Integer()
    Dim _rowScores As Double()
    Dim _slotMinimums As Double()
    Dim _slotMaximums As Double()
    Dim SeriesArray16 As Double()
    Dim TextArray04 As String()
    Dim TextArray05 As String()
    Dim VariableInfoValue As Global.Charting.ImportSettings.VarInfoType
    Dim IntArray13 As Integer()
    Dim SeriesArray17 As Double()
    Dim SeriesArray18 As Double()
    Dim SeriesArray19 As Double()
    Dim IntArray14 As Integer()
    Dim TextArray06 As String()
    Dim ObjectArray02 As Object()
    Dim Matrix03 As Double(,)
    Dim Matrix04 As Double(,)
    Dim SeriesArray20 As Double()
    Dim SeriesArray21 As Double()
    Dim TextArray07 As String()
    Dim TextArray08 As String()
    Dim ScatterBuilderValue As Global.Charting.PlotData.ScatPlotMakeType
    Dim TextArray09 As String()
    ''' <summary>
    ''' Run reads element 2 of this array as an on/off switch. Any nonzero value counts as True,
    ''' while zero, including the default of a fresh Integer array, skips the contour set-up.
    ''' </summary>
    Dim IntArray15 As Integer()
    Dim TextOption26 As String
    Dim TextOption27 As String
    ''' <summary>
    ''' This field holds the same array object Run receives ByRef. Element changes made through the
    ''' field are therefore seen by the caller, but pointing the field at a new array would not
    ''' change the caller's variable.
    ''' </summary>
    Dim GraphItemArray As Global.Charting.PlotData.VariableInfo()
    ''' <summary>
    ''' This is the panel whose RichTextBox_Notes receives the error message when the early checks
    ''' fail.
    ''' </summary>
    Dim _panelForm As BRAVATRO.PanelFrm
    Dim IntArray16 As Integer()
    Dim TextArray10 As String()
    Dim TextArray11 As String()
    Dim ObjectValue04 As Object
    Dim SeriesArray22 As Double()
    Dim _variableSS As Double()
    Dim _variableDf As Double()
    Dim SeriesArray25 As Double()
    Dim SeriesArray26 As Double()
    Dim IntArray17 As Integer()
    Dim ObjectArray03 As Object()
    Dim SeriesArray27 As Double()
    Dim SeriesArray28 As Double()
    Dim SeriesArray29 As Double()
    Dim ContourSubTypeValue As BRAVATRO.Enums._ContourSubType
    Dim LabelSubstitutesValue As Global.Charting.ChartStructures.LabelSubstitutesType
    Dim IntOption114 As Integer
    Dim IntOption115 As Integer
    Dim IntOption116 As Integer
    Dim IntOption117 As Integer

    ''' <summary>
    ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
    ''' the panel, from which the steps read their inputs, and runs the steps the fragments hold in
    ''' their order (reading and set-up first).
    ''' </summary>
    Public Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
        ' The records are stored before any step runs, because the parameterless steps have no
        ' other way to reach them.
        GraphItemArray = Records
        ' The form is stored for the same reason, and Run's own error path also uses it to write
        ' into the notes box.
        _panelForm = Frm
        ' The panel's settings and the variables are read first. The data pass (rows used, each
        ' variable's range) comes before the fit that sums them, and the contour plot, drawn when
        ' its switch (record 133) is set, takes the fitted terms over those ranges. A failed check,
        ' too few rows or term labels that do not parse end the run with the message in the notes.
        ReadOptions(ProcIdNum)
        ' This step runs only if ReadOptions left no message. If it did, the step is skipped and
        ' the message falls through to the check below.
        If Len(_errorMessage) = 0 Then ComputeRankStatistics()
        ' This step runs only when neither of the two calls before it set a message. A failure in
        ' any one of the three steps therefore skips everything after it, up to the check.
        If Len(_errorMessage) = 0 Then RunContourCalculation()
        ' The check comes after all three guarded calls, so whichever step failed first supplies
        ' the message that is shown. For example, if ReadOptions sets a message, both guarded
        ' calls are skipped and this branch shows ReadOptions' text.
        If Len(_errorMessage) > 0 Then
            ' The message goes to the notes box instead of being raised as an exception. The
            ' caller therefore sees a normal return either way.
            RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, _errorMessage)
            ' Leaving here means none of the later steps run on a failed set-up.
            Exit Sub
        End If
        ' From this point on no message check is made. The remaining steps run unconditionally
        ' once the early checks have passed.
        BackSubstitute()
        ' This call has no arguments, so it binds to a parameterless Run overload rather than
        ' calling this three-parameter method again.
        Run()
        ' This step must come before WriteNotes, as the comment below explains.
        RunAnalysis()
        ' WriteNotes sorts the residuals RunAnalysis computes, so it follows it.
        WriteNotes()
        ' The contour set-up is placed after the notes are written and before the report sections.
        ' It runs only when the switch element is nonzero.
        If IntArray15(2) Then ConfigureContourPlot()
        ' Writing the report sections is the last step and runs whether or not the contour set-up
        ' was called.
        WriteReportSections()
    End Sub
End Class
End Namespace
