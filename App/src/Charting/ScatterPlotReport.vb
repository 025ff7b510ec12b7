' Handles one 3D scatter plot for a report panel. It adds the plot's message to the panel notes
' and appends a new metafile name to the caller's graph list. It can let the user edit the plot
' text in a modal form, then passes the inputs to ScatterPlotModels.SpInPlot3D. NumGraphs and
' GrFiles are owned by the caller and grow by one entry for each plot with rows, so repeated calls
' build a running list. Run has an empty body.
Namespace Charting

    ''' <summary>
    ''' Holds per-instance working fields plus two public entry points. Of these fields,
    ''' ShowScatterPlot3D reads none; it works only on its parameters and on shared settings and
    ''' factories.
    ''' </summary>
    Friend NotInheritable Class ScatterPlotReport

#Region "Private Fields"

        Private workObject1 As Object
        Private termProduct As Object
        Private workObject2 As Object
        Private objectList1() As Object
        Private objectList2() As Object
        Private objectList3() As Object
        Private workObject3 As Object
        Private workObject4 As Object
        Private workObject5 As Object
        Private workObject6 As Object
        Private workObject7 As Object
        Private workObject8 As Object
        Private workObject9 As Object
        Private screenGraphics As System.Drawing.Graphics
        Private plotMetafile As System.Drawing.Imaging.Metafile
        Private metafileGraphics As System.Drawing.Graphics
        Private workText1 As String
        Private workText2 As String
        Private workText3 As String
        Private workText4 As String
        Private workText5 As String
        Private textList1() As String
        Private messages() As String
        Private paramIndex As Integer
        Private colLoop As Integer
        Private counter1 As Integer
        Private counter2 As Integer
        Private counter3 As Integer
        Private counter4 As Integer
        Private counter5 As Integer
        Private counter6 As Integer
        Private obsValues As Integer
        Private obsRaw As Integer
        Private rowProductsB As Integer
        Private counter7 As Integer
        Private counter8 As Integer
        Private sectionCount As Integer
        Private counter9 As Integer
        Private validRowsCount As Integer
        Private counter10 As Integer
        Private counter11 As Integer
        Private counter12 As Integer
        Private counter13 As Integer
        Private counter14 As Integer
        Private counter15 As Integer
        Private counter16 As Integer
        Private counter17 As Integer
        Private counter18 As Integer
        Private counter19 As Integer
        Private counter20 As Integer
        Private counter21 As Integer
        Private counter22 As Integer
        Private counter23 As Integer
        Private tableIndex As Integer
        Private counter24 As Integer
        Private value1 As Double
        Private value2 As Double
        Private value3 As Double
        Private value4 As Double
        Private value5 As Double
        Private value6 As Double
        Private value7 As Double
        Private value8 As Double
        Private value9 As Double
        Private reportWriter As PlotData.HeType
        Private varInfo As ImportSettings.VarInfoType
        Private factors1() As StatisticalTypes.FactorType
        Private plotArray As ChartStructures.PlotArrayType
        Private mdPlotSettings As ChartStructures.MDPlotFtype
        Private spSubs As ChartStructures.SPSubsType
        Private sectionList() As PlotData.SectionListType
        Private valueItem1 As ValueModule.ValueType
        Private valueItem2 As ValueModule.ValueType
        Private valueItem3 As ValueModule.ValueType
        Private valueItem4 As ValueModule.ValueType
        Private valueItem5 As ValueModule.ValueType
        Private valueItem6 As ValueModule.ValueType
        Private valueItem7 As ValueModule.ValueType
        Private valueItem8 As ValueModule.ValueType
        Private currentGroup As PlotData.GroupRecord
        Private groups() As PlotData.GroupRecord
        Private symbols() As ChartStructures.SymType
        Private scatterPlot As ChartStructures.ScatterPlotType
        Private plotFont As ChartStructures.FontType
        Private tableSettings As PlotData.AnalysisRow
        Private counter25 As Integer
        Private counter26 As Integer
        Private counter27 As Integer
        Private counter28 As Integer
        Private counter29 As Integer
        Private counter30 As Integer
        Private counter31 As Integer
        Private counter32 As Integer
        Private value10 As Double
        Private value11 As Double
        Private counter33 As Integer
        Private counter34 As Integer
        Private labelSubstitutes As ChartStructures.LabelSubstitutesType
        Private workText6 As String
        Private counter35 As Integer
        Private textList2() As String
        Private counter36 As Integer
        Private value12 As Double
        Private value13 As Double
        Private workObject10 As Object
        Private factors2() As StatisticalTypes.FactorType
        Private objectTable1(,) As Object
        Private objectTable2(,) As Object
        Private breakParms As PlotData.BreakParmType
        Private errorMessage As String

#End Region 'Private Fields

        Public Sub ShowScatterPlot3D(ByRef SPIn As ChartStructures.SpInParmsType, ByRef XYData() As ChartStructures.PlotArrayType, ByRef NumGraphs As Integer, ByRef GrFiles() As String,
                          ByRef InString As String, ByRef frm As BRAVATRO.PanelFrm)

            Dim plotForm As BRAVATRO.ScatterPlot3DFrm

            ' The note is appended before the row check, so a plot with no rows still leaves its
            ' message in the notes even though no graph is counted or drawn.
            RichTextHelper.AppendNote(frm.RichTextBox_Notes, SPIn.OutMsg)
            ' With zero or fewer rows, NumGraphs, GrFiles, MetaFileName and InString are left
            ' untouched and SpInPlot3D is not called.
            If SPIn.NumRows > 0 Then
                NumGraphs += 1
                ' The count is raised before the resize, so the new name lands at index NumGraphs.
                ' Starting from 0, NumGraphs becomes 1, GrFiles is given bounds 0 to 1, and the
                ' name goes to element 1. Element 0 is not filled here, and earlier names are kept
                ' by Preserve.
                ReDim Preserve GrFiles(NumGraphs)
                ' The name is built by MakeMetaFileName from two string-table entries. The same
                ' string is stored in both GrFiles and SPIn.MetaFileName, so the caller's list and
                ' the plot settings refer to one file.
                GrFiles(NumGraphs) = FileHelpers.MakeMetaFileName(StringTable2.GetText(1198881), StringTable2.GetText(531476))
                SPIn.MetaFileName = GrFiles(NumGraphs)
                ' The edit form opens only when interactive editing is requested and
                ' ReportSettings.Control is False. Otherwise the plot is produced straight from
                ' the caller's inputs.
                If SPIn.EditInteractive <> 0 And
                    Not ReportSettings.Control Then
                    plotForm = AppContext.ChartFormFactory.GetScatterPlot3DFrm()
                    ' The form receives Clone results rather than the caller's SPIn and XYData. Of
                    ' the form's state, only InString is read back afterwards.
                    plotForm.Frm.SPL = CType(SPIn.Clone, ChartStructures.SpInParmsType)
                    ' GraphicsInitType is set on the form's clone only; the SPIn later passed to
                    ' SpInPlot3D keeps its own value.
                    plotForm.Frm.SPL.GraphicsInitType = 2
                    plotForm.Frm.InString = InString
                    plotForm.Frm.XYData = CType(XYData.Clone, ChartStructures.PlotArrayType())
                    ' ShowDialog blocks until the form closes, so the Cancelled check and the copy
                    ' of InString below run only after the user has finished.
                    AppContext.ChartFormFactory.GetScatterPlot3DFrm().ShowDialog()
                    ' The edited text is copied back only when the form was not cancelled;
                    ' otherwise the caller keeps its InString unchanged.
                    If Not AppContext.ChartFormFactory.GetScatterPlot3DFrm().Cancelled Then
                        InString = plotForm.Frm.InString
                    End If

                    ' The form is disposed after its InString has been read. Reading it after this
                    ' call would come too late.
                    AppContext.ChartFormFactory.GetScatterPlot3DFrm().Dispose()
                End If

                ' Runs whether or not the form was shown, always with the caller's SPIn and XYData
                ' and with InString as it stands after any accepted edit.
                ScatterPlotModels.SpInPlot3D(SPIn, XYData, InString)
            End If
        End Sub


        ''' <summary>
        ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
        ''' the panel, from which the steps read their inputs, and runs the steps the fragments hold.
        ''' The steps that build this procedure's input for the parts below are not in the files, so
        ''' after taking its inputs it starts nothing, like an id with no case.
        ''' </summary>
        Public Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
        End Sub
    End Class
End Namespace
