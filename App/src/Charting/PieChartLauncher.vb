Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports TXTextControl
Imports Nevron.Chart.WinForm
Imports Nevron.Presentation


Namespace Charting

    Partial Friend NotInheritable Class PieChartLauncher
        Dim variableIndex, sectionCount As Integer
        Dim obsIndex As Integer
        Dim rowIndex As Integer
        Dim paramIndex As Integer
        Dim columnIndex As Integer
        Dim zeroCount, missingCount As Integer
        Dim sheetCount As Integer
        Dim reportWriter As PlotData.HeType
        Dim varInfo As ImportSettings.VarInfoType
        Dim sectionList() As PlotData.SectionListType
        Dim messages() As String
        Dim factors() As StatisticalTypes.FactorType
        Dim rulers() As PlotData.RulerType
        Dim labelsExtra() As String
        Dim validRowsCount, totalRowsCount As Integer
        Dim mainLabel As String
        Dim labelSubstitutes As ChartStructures.LabelSubstitutesType
        Dim minValue, maxValue As ValueModule.ValueType
        Dim chartObject As Object
        Dim predictedSums() As Double
        Dim pieIndex, sliceCount As Integer
        Dim reportObject As Object
        Dim pieStrings() As String


        Public Sub RunPieChart(ByRef numGroups As Integer, ByRef values() As Double, ByRef groupNames() As String, ByRef labels As ChartStructures.LabelSubstitutesType, ByRef numSheets As Integer, ByRef metaFileNames() As String, ByRef interactiveIndex As Integer, ByRef stringIndex As Integer, ByRef variables() As PlotData.VariableInfo, ByRef reportForm As Object)
            Dim pieParms As ChartStructures.SpInParmsType
            Dim pieArray() As ChartStructures.PieArrayType
            Dim groupIndex As Integer
            Dim richtextbox11 As System.Windows.Forms.RichTextBox
            ' reportForm is late-bound and must expose RichTextBox1.
            richtextbox11 = reportForm.RichTextBox1
            RichTextHelper.AppendNote(richtextbox11, "METAFILE")
            With reportForm
                .RichTextBox1 = richtextbox11
                Dim defaultLabels As ChartStructures.LabelSubstitutesType
                ' With no groups, nothing is written or output and numSheets is left unchanged.
                If numGroups > 0 Then
                    ' A clone keeps the caller's labels untouched. If Clone returns Nothing, the
                    ' default structure is used.
                    Dim labelsCopy As Object = labels.Clone()
                    If labelsCopy Is Nothing Then
                        pieParms.Labels = defaultLabels
                    Else
                        pieParms.Labels = CType(labelsCopy, ChartStructures.LabelSubstitutesType)
                    End If
                    pieParms.NumGroups = numGroups
                    pieParms.NumRows = numGroups
                    ' The arrays are 1-based and slot 0 is unused, so values and groupNames need
                    ' at least numGroups + 1 elements.
                    ReDim pieParms.GroupName(pieParms.NumGroups)
                    ReDim pieArray(numGroups)
                    For groupIndex = 1 To numGroups
                        With pieArray(groupIndex)
                            .Group = groupIndex
                            .Y = values(groupIndex)
                            pieParms.GroupName(groupIndex) = groupNames(groupIndex)
                        End With
                    Next
                    ' The count is raised before ReDim Preserve, so the new name goes in a fresh
                    ' last slot and earlier names are kept.
                    numSheets += 1
                    ReDim Preserve metaFileNames(numSheets)
                    metaFileNames(numSheets) = FileHelpers.MakeMetaFileName("\Chart", ".bmp")
                    pieParms.MetaFileName = metaFileNames(numSheets)
                    pieParms.EditInteractive = CInt(variables(interactiveIndex).Values(0))
                    pieParms.Formtype = BRAVATRO.Enums._FormType.PieChartFrm
                    ' The dialog is shown only when Values(0) is nonzero and batch mode is off.
                    If pieParms.EditInteractive <> 0 And ReportSettings.BatchMode = False Then
                        'open a dialogbox and change the pie chart labels, before displaying the chart
                        With AppContext.ChartFormFactory.GetPieChartForm()
                            ' The dialog gets clones, so only InString comes back from it.
                            ' pieParms and pieArray reach the report as built here.
                            .PieInput.SPL = pieParms.Clone
                            .PieInput.SPL.GraphicsInitType = 2   'put in spreadsheet
                            .PieInput.InString = CType(variables(stringIndex).Values(0), String)
                            .PieInput.XYData = DirectCast(pieArray.Clone(), ChartStructures.PieArrayType())
                            AppContext.ChartFormFactory.GetPieChartForm().ShowDialog
                            If AppContext.ChartFormFactory.GetPieChartForm().Cancelled = False Then
                                'only output graph is the thin dialogbox has not been canceled
                                variables(stringIndex).Values(0) = .PieInput.InString
                            End If
                            AppContext.ChartFormFactory.GetPieChartForm().Dispose()
                        End With
                    End If
                    ' This runs whether the dialog was skipped, accepted or cancelled, using the
                    ' string variable as it stands now.
                    PutInSpreadsheetChartReport(pieParms, pieArray, variables(stringIndex).Values(0))
                End If
            End With
        End Sub


        ''' <summary>
        ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
        ''' the panel, from which the steps read their inputs, and runs the steps the fragments hold.
        ''' The step that builds the slices is not in the files: it leaves the slices in sliceCount,
        ''' predictedSums and pieStrings, the chart's labels in labelSubstitutes, the records holding the
        ''' edit flag and the chart's settings in rowIndex and columnIndex, and the report window in
        ''' reportObject; the chart is drawn from them.
        ''' </summary>
        Public Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
            RunPieChart(sliceCount, predictedSums, pieStrings, labelSubstitutes, sheetCount, labelsExtra, rowIndex, columnIndex, Records, reportObject)
        End Sub
    End Class

End Namespace
