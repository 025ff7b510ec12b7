' Deep-copies a QC plot layout structure and fills in its defaults. Clone builds a new QCPlotType
' and re-dimensions each non-null array to the source's upper bound. It then clones the elements
' one by one, so the copy gets its own arrays. SetDefaults picks active line indexes and the data
' kind from PlotType, then resets the number formats and data bounds. SetSubOrder calls
' SetDefaults before copying Order into SubOrder, so PlotType should be set before either runs.
Namespace Charting
Partial Module AxisLayoutModule
    Partial Friend Structure QCPlotType
        Implements ICloneable

        ''' <summary>
        ''' Temp starts with default field values and only non-null arrays are re-dimensioned, so
        ''' fields that are Nothing in the source stay Nothing in the copy. An empty source array
        ''' (upper bound -1) gives an empty copy and its loop does not run.
        ''' </summary>
        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim Temp As New QCPlotType
            Dim I As Integer
            Temp.Version = Version
            If (Not Axis Is Nothing) Then
                ReDim Temp.Axis(Axis.GetUpperBound(0))
                For I = 0 To Axis.GetUpperBound(0)
                    Temp.Axis(I) = CType(Axis(I).Clone, ChartStructures.AxisParmsType)
                Next I
            End If
            ' Ex and the other single members below take their value from their own Clone method
            ' rather than by plain assignment.
            Temp.Ex = CType(Ex.Clone, ChartStructures.DataLimitsType)
            If (Not GridLine1 Is Nothing) Then
                ReDim Temp.GridLine1(GridLine1.GetUpperBound(0))
                For I = 0 To GridLine1.GetUpperBound(0)
                    Temp.GridLine1(I) = CType(GridLine1(I).Clone, ChartStructures.Line1Type)
                Next I
            End If
            If (Not GridLine2 Is Nothing) Then
                ReDim Temp.GridLine2(GridLine2.GetUpperBound(0))
                For I = 0 To GridLine2.GetUpperBound(0)
                    Temp.GridLine2(I) = CType(GridLine2(I).Clone, ChartStructures.Line1Type)
                Next I
            End If
            If (Not GridLineStage Is Nothing) Then
                ReDim Temp.GridLineStage(GridLineStage.GetUpperBound(0))
                For I = 0 To GridLineStage.GetUpperBound(0)
                    Temp.GridLineStage(I) = CType(GridLineStage(I).Clone, ChartStructures.Line1Type)
                Next I
            End If
            If (Not Line Is Nothing) Then
                ReDim Temp.Line(Line.GetUpperBound(0))
                For I = 0 To Line.GetUpperBound(0)
                    Temp.Line(I) = CType(Line(I).Clone, ChartStructures.ActiveLineStructure)
                Next I
            End If
            Temp.Labs = CType(Me.Labs.Clone, ChartStructures.TitlesStructure)
            Temp.Legend = CType(Legend.Clone, ChartStructures.LegendType)
            Temp.Meta = CType(Meta.Clone, ChartStructures.MetaType)
            ' Scalar counts, names and flags are copied by plain assignment.
            Temp.MF = MF
            Temp.MFName = MFName
            Temp.NumItems = NumItems
            Temp.NumLines = NumLines
            Temp.NumOrder = NumOrder
            Temp.NumSyms = NumSyms
            Temp.NumSymRefs = NumSymRefs
            If (Not Order Is Nothing) Then
                ' Plain Array.Clone is enough here: the elements are Integers, so a shallow copy
                ' already holds its own values.
                Temp.Order = CType(Order.Clone, Integer())
            End If
            If (Not SubOrderIndexes Is Nothing) Then
                Temp.SubOrderIndexes = CType(SubOrderIndexes.Clone, Integer())
            End If
            If (Not SubOrder Is Nothing) Then
                Temp.SubOrder = CType(SubOrder.Clone, Integer())
            End If
            Temp.PD = CType(PD.Clone, QCPlotDataType)
            Temp.NumExtraLines = NumExtraLines
            If (Not ExtraLines Is Nothing) Then
                ' The copy is sized from ExtraLines itself, not from NumExtraLines; the count was
                ' copied separately just above.
                ReDim Temp.ExtraLines(ExtraLines.GetUpperBound(0))
                For I = 0 To ExtraLines.GetUpperBound(0)
                    Temp.ExtraLines(I) = CType(ExtraLines(I).Clone, ChartStructures.ExtraLineStructure)
                Next I
            End If
            If (Not ExtraLineAddEnds Is Nothing) Then
                ReDim Temp.ExtraLineAddEnds(ExtraLineAddEnds.GetUpperBound(0))
                For I = 0 To ExtraLineAddEnds.GetUpperBound(0)
                    Temp.ExtraLineAddEnds(I) = CType(ExtraLineAddEnds(I).Clone, ChartStructures.LineAddEndsType)
                Next I
            End If
            Temp.ExtraSymbols = CType(ExtraSymbols.Clone, ChartStructures.SymbolGroupsStructure)
            Temp.NumPlotLines = NumPlotLines
            If (Not PlotLines Is Nothing) Then
                ReDim Temp.PlotLines(PlotLines.GetUpperBound(0))
                For I = 0 To PlotLines.GetUpperBound(0)
                    Temp.PlotLines(I) = CType(PlotLines(I).Clone, ChartStructures.LinePlotLineType)
                Next I
            End If
            Temp.InControlSymbol = CType(InControlSymbol.Clone, ChartStructures.SymbolStructure)
            Temp.OutofControlSymbol = CType(OutofControlSymbol.Clone, ChartStructures.SymbolStructure)
            Temp.RawDataSymbol = CType(RawDataSymbol.Clone, ChartStructures.SymbolStructure)
            Temp.ShowMeanSymbols = ShowMeanSymbols
            Temp.ShowRawDataSymbols = ShowRawDataSymbols
            Temp.DataLabel = CType(DataLabel.Clone, ChartStructures.TextLineStructure)
            Temp.DataLabelPosition = DataLabelPosition
            Temp.DataPointLabel = CType(DataPointLabel.Clone, ChartStructures.TextLineStructure)
            Temp.DataPointLabelPosition = DataPointLabelPosition
            Temp.ShowLabelOutsideLimits = ShowLabelOutsideLimits
            Temp.ShowLabelRuns = ShowLabelRuns
            Temp.LineValLabs = CType(LineValLabs.Clone, ChartStructures.RefValsStructure)
            Temp.PlotType = PlotType
            Temp.DataType = DataType
            Temp.MaxDataIndex = MaxDataIndex
            Temp.NumOrderDisplayed = NumOrderDisplayed
            Temp.SmallDataSyms = SmallDataSyms
            Temp.DataBounds = CType(DataBounds.Clone, ChartStructures.DataLimitsType)
            Temp.YNumFormat = YNumFormat
            Temp.XNumFormat = XNumFormat
            If (Not ActiveLines Is Nothing) Then
                Temp.ActiveLines = CType(ActiveLines.Clone, Integer())
            End If
            Temp.XDisplayIndexes = XDisplayIndexes
            Return (Temp)
        End Function
        ''' <summary>
        ''' Every call overwrites MaxDataIndex, NumPlotLines, ActiveLines, both number formats,
        ''' XDisplayIndexes and DataBounds, so earlier values on these fields are lost. DataType
        ''' changes only for the plot kinds named in the second Select.
        ''' </summary>
        Friend Sub SetDefaults()
            Me.MaxDataIndex = 9
            Me.NumPlotLines = MaxDataIndex
            ' lines for acitive data lines
            Select Case Me.PlotType
                Case QCPlotKind.XbarLayout, QCPlotKind.XbarSigmaLayout
                    Dim Temp() As Integer = {0, 1, 2, 4, 5, 9, 3, 6, 7, 8}
                    ActiveLines = Temp
                Case QCPlotKind.EwmaLayout, QCPlotKind.MovingAverageLayout
                    Dim Temp() As Integer = {0, 1, 2, 4, 9}
                    ActiveLines = Temp
                Case QCPlotKind.IndividualsWithLabels
                    Dim Temp() As Integer = {1, 4}
                    ActiveLines = Temp
                Case QCPlotKind.IndividualsVert
                    Dim Temp() As Integer = {1, 2, 3, 4, 5, 6, 7, 8}
                    ActiveLines = Temp
                Case QCPlotKind.CusumLayout
                    Dim Temp() As Integer = {1, 2, 4}
                    ActiveLines = Temp
                Case QCPlotKind.PChartLayout, QCPlotKind.NpChartLayout, QCPlotKind.CChartLayout, QCPlotKind.UChartLayout
                    Dim Temp() As Integer = {1, 2, 4, 5, 9, 3, 6, 7, 8}
                    ActiveLines = Temp
                Case QCPlotKind.IndividualsVertMulti
                    Dim Temp() As Integer = {1, 2, 4, 5, 9, 3, 8}
                    ActiveLines = Temp
                Case Else
                    Dim Temp() As Integer = {0, 1, 2, 4}
                    ActiveLines = Temp
            End Select
            ' This Select has no Case Else, so for other plot kinds DataType keeps whatever value
            ' it already had. The DataBounds Select below reads that value.
            Select Case Me.PlotType
                Case QCPlotKind.XbarLayout, QCPlotKind.EwmaLayout, QCPlotKind.MovingAverageLayout
                    DataType = DataKind.RawData
                Case QCPlotKind.IndividualsWithLabels
                    DataType = DataKind.IndividualsWithLabels
                Case QCPlotKind.IndividualsVert, QCPlotKind.CusumLayout, QCPlotKind.PChartLayout, QCPlotKind.NpChartLayout, QCPlotKind.CChartLayout, QCPlotKind.UChartLayout
                    DataType = DataKind.IndividualsVert
                Case QCPlotKind.IndividualsVertMulti
                    DataType = DataKind.IndividualsVertMulti
            End Select
            YNumFormat = BRAVATRO.Enums._NumFormatCategory.Number
            XNumFormat = BRAVATRO.Enums._NumFormatCategory.Number
            XDisplayIndexes = True
            ' Whichever branch runs, all four bounds start at -1.7E+308, close to the lowest
            ' Double value.
            Select Case Me.DataType
                Case DataKind.IndividualsVert
                    With DataBounds
                        .YMin = -1.7E+308
                        .YMax = -1.7E+308
                        .XMin = -1.7E+308
                        .XMax = -1.7E+308
                    End With
                Case Else
                    With DataBounds
                        .YMin = -1.7E+308
                        .YMax = -1.7E+308
                        .XMin = -1.7E+308
                        .XMax = -1.7E+308
                    End With
            End Select
        End Sub
        ''' <summary>
        ''' Order must hold at least NumOrder + 1 entries, because NumOrder is used as the upper
        ''' bound, not a count. SetDefaults runs on every call, so it resets ActiveLines and the
        ''' other defaults each time.
        ''' </summary>
        Friend Sub SetSubOrder()
            Dim x As Integer = -1
            ReDim SubOrder(NumOrder)
            ReDim SubOrderIndexes(NumOrder)
            SetDefaults()
            ' Every branch of the Select sets Change to True, so each Order entry is copied in
            ' sequence. For example, Order = {3, 7, 11} with NumOrder = 2 gives SubOrder {3, 7,
            ' 11} and SubOrderIndexes {0, 1, 2}.
            For z As Integer = 0 To NumOrder
                Dim Change As Boolean = False
                Select Case Me.Order(z)
                    Case 11
                        Change = True
                    Case 10
                        Change = True
                    Case 13
                        Change = True
                    Case 12
                        Change = True
                    Case 14
                        Change = True
                    Case 15
                        Change = True
                    Case 19
                        Change = True
                    Case Else
                        Change = True
                End Select
                If Change Then
                    x += 1
                    ' SubOrderIndexes records where each kept entry sat in Order, so SubOrder(x)
                    ' always equals Order(SubOrderIndexes(x)).
                    SubOrderIndexes(x) = z
                    SubOrder(x) = Order(z)
                End If
            Next z
            ' Trims both arrays to the x + 1 filled entries. When NumOrder is -1, the arrays start
            ' empty, the loop never runs and both stay empty.
            ReDim Preserve SubOrderIndexes(x)
            ReDim Preserve SubOrder(x)
            ' NumOrderDisplayed stores the last filled index, matching how NumOrder is used, not a
            ' count. It is -1 when nothing was copied.
            NumOrderDisplayed = x
        End Sub
    End Structure

End Module
End Namespace
