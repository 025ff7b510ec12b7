' Draws a scatter plot's legend by walking the legend's entry-order list and handing each entry
' code to a drawing routine: group symbols, fit and reference line styles, extra lines, or extra
' symbols. For group symbols it builds a cloned symbol set, which may take raw-data symbols or
' error-bar fills, and temporarily overrides plot.Legend.GLabSymDisplayType before drawing. The
' plot and its Legend are passed ByRef and shared by every routine called here. So the display
' type is saved first and put back after each symbol entry.
Namespace Charting
    Partial Module LegendLayout

        Public Sub RenderLegendEntries(ByVal index As Integer, ByRef plot As ChartStructures.ScatterPlotType, _
     ByRef graphics As System.Drawing.Graphics)
            plot.Legend.EntryId = 0
            ' The loop bound is inclusive, so NumEntryOrder is the last index rather than a count.
            ' With NumEntryOrder = 2, EntryOrder(0), (1) and (2) are drawn. Codes other than 0 to
            ' 3 draw nothing.
            For i = 0 To plot.Legend.NumEntryOrder
                Select Case plot.Legend.EntryOrder(i)
                    Case 0
                        Dim savedDisplayType As Integer
                        ' The cases below overwrite the legend's display type, which lives in the
                        ' ByRef plot. It is restored after drawing so the override lasts only for
                        ' this entry.
                        savedDisplayType = plot.Legend.GLabSymDisplayType
                        Dim useRawSymbols As Boolean
                        useRawSymbols = False
                        Dim legendSymbols As ChartStructures.SymbolGroupsStructure
                        legendSymbols = CType(plot.Symbols.Clone(), ChartStructures.SymbolGroupsStructure)
                        'indicates that we need to draw raw data symbols as line markers instead of the group symbol in a line graph
                        Select Case plot.Legend.GLabSymDisplayType
                            ' For types 0 and 1, anything changes only when group symbols are
                            ' hidden. Raw-data symbols win, then Y error bars, then X error bars.
                            ' An error bar forces display type 1 and takes its fill from that
                            ' bar's line.
                            Case 0, 1
                                If plot.Symbols.ShowSymbols = 0 Then
                                    If plot.RawDataSymbols.ShowSymbols = 1 Then
                                        useRawSymbols = True
                                    ElseIf plot.YErrBar.ShowErrorBars = 1 Then
                                        plot.Legend.GLabSymDisplayType = 1
                                        'set the group fill color to the Y Error Bar color
                                        Select Case plot.YErrBar.Line.Line.FormatSource
                                            ' A Group format source leaves the cloned symbol fills
                                            ' as they were.
                                            Case BRAVATRO.Enums._ObjectFormatSource.Group
                                            ' SingleBase copies group 0's fill and transparency
                                            ' into every group from 0 through NumGroups inclusive.
                                            Case BRAVATRO.Enums._ObjectFormatSource.SingleBase
                                                For j = 0 To legendSymbols.NumGroups
                                                    legendSymbols.Group(j).Fill = CType(plot.YErrBar.Line.Line.Group(0).Fill.Clone(), ChartStructures.FillStructure)
                                                    legendSymbols.Group(j).FillTransparency = plot.YErrBar.Line.Line.Group(0).Transparency
                                                Next
                                            ' Multiple copies fill and transparency index by
                                            ' index, so the error-bar line needs groups 0 through
                                            ' legendSymbols.NumGroups.
                                            Case BRAVATRO.Enums._ObjectFormatSource.Multiple
                                                For j = 0 To legendSymbols.NumGroups
                                                    legendSymbols.Group(j).Fill = CType(plot.YErrBar.Line.Line.Group(j).Fill.Clone(), ChartStructures.FillStructure)
                                                    legendSymbols.Group(j).FillTransparency = plot.YErrBar.Line.Line.Group(j).Transparency
                                                Next
                                        End Select
                                    ElseIf plot.XErrBar.ShowErrorBars = 1 Then
                                        ' X error bars are used only when Y error bars are off;
                                        ' the same three format-source rules apply.
                                        plot.Legend.GLabSymDisplayType = 1
                                        'set the group fill color to the X Error Bar color
                                        Select Case plot.XErrBar.Line.Line.FormatSource
                                            Case BRAVATRO.Enums._ObjectFormatSource.Group
                                            Case BRAVATRO.Enums._ObjectFormatSource.SingleBase
                                                For j = 0 To legendSymbols.NumGroups
                                                    legendSymbols.Group(j).Fill = CType(plot.XErrBar.Line.Line.Group(0).Fill.Clone(), ChartStructures.FillStructure)
                                                    legendSymbols.Group(j).FillTransparency = plot.XErrBar.Line.Line.Group(0).Transparency
                                                Next
                                            Case BRAVATRO.Enums._ObjectFormatSource.Multiple
                                                For j = 0 To legendSymbols.NumGroups
                                                    legendSymbols.Group(j).Fill = CType(plot.XErrBar.Line.Line.Group(j).Fill.Clone(), ChartStructures.FillStructure)
                                                    legendSymbols.Group(j).FillTransparency = plot.XErrBar.Line.Line.Group(j).Transparency
                                                Next
                                        End Select
                                    End If
                                End If
                            ' Types 5 and 6 both switch to raw-data symbols and differ only in the
                            ' display type set: 0 for 5, 1 for 6. Types 3 and 4 keep the group
                            ' symbols. Any other type, such as 2, leaves symbols and display type
                            ' unchanged.
                            Case 5 'symbol from rawdata
                                useRawSymbols = True
                                plot.Legend.GLabSymDisplayType = 0
                            Case 6 'color from rawdata
                                useRawSymbols = True
                                plot.Legend.GLabSymDisplayType = 1
                            Case 3 'Symbol Only
                                plot.Legend.GLabSymDisplayType = 0
                            Case 4 'Color Only
                                plot.Legend.GLabSymDisplayType = 1
                        End Select
                        If useRawSymbols = True Then
                            ' The raw-data set supplies the symbols, but the loop copies each
                            ' group's Text from plot.Symbols so legend labels still come from the
                            ' group symbols. The fixed range 0 to 100 requires at least 101 groups
                            ' in both arrays.
                            legendSymbols = CType(plot.RawDataSymbols.Clone(), ChartStructures.SymbolGroupsStructure)
                            Dim k As Integer
                            For k = 0 To 100
                                legendSymbols.Group(k).Text = plot.Symbols.Group(k).Text
                            Next
                        End If
                        If useRawSymbols = True Then
                            DrawGroupSymbolEntries(index, plot.PlotData.NumGroups, legendSymbols, plot.Legend, graphics)
                        Else
                            DrawGroupSymbolEntries(index, plot.PlotData.NumGroups, legendSymbols, plot.Legend, graphics)
                        End If
                        ' Restoring here undoes the forced 0 or 1 from the cases above.
                        plot.Legend.GLabSymDisplayType = savedDisplayType
                    Case 1 'Line
                        ' LA(17) has slots 0 through 17. Slot 0 is never filled, and slots left
                        ' unassigned stay Nothing.
                        Dim LA(17) As ChartStructures.LineType
                        ' Flag 0 fills slots 1 to 17. Flag 1 fills only slots 1 to 8, in a
                        ' different order, so a slot does not name a fixed line kind: LA(4) is
                        ' CLMean under flag 0 but Loess under flag 1. Any other flag leaves every
                        ' slot Nothing.
                        Select Case plot.CurveFitFlag
                            Case 0
                                LA(1) = CType(plot.RegLine.Clone(), ChartStructures.LineType)
                                LA(2) = CType(plot.ResidLine.Clone(), ChartStructures.LineType)
                                LA(3) = CType(plot.ConfidenceIndividual.Clone(), ChartStructures.LineType)
                                LA(4) = CType(plot.CLMean.Clone(), ChartStructures.LineType)
                                LA(5) = CType(plot.Poly.Clone(), ChartStructures.LineType)
                                LA(6) = CType(plot.Loess.Clone(), ChartStructures.LineType)
                                LA(7) = CType(plot.MedSmooth.Clone(), ChartStructures.LineType)
                                LA(8) = CType(plot.Spline.Clone(), ChartStructures.LineType)
                                LA(9) = CType(plot.ConnLine.Clone(), ChartStructures.LineType)
                                LA(10) = CType(plot.MeanLineVert.Clone(), ChartStructures.LineType)
                                LA(11) = CType(plot.MeanLineHort.Clone(), ChartStructures.LineType)
                                LA(12) = CType(plot.LinRegXY.Clone(), ChartStructures.LineType)
                                LA(13) = CType(plot.OrthReg.Clone(), ChartStructures.LineType)
                                LA(14) = CType(plot.ConBand.Clone(), ChartStructures.LineType)
                                LA(15) = CType(plot.ProbEllipse.Clone(), ChartStructures.LineType)
                                LA(16) = CType(plot.RobRegM.Clone(), ChartStructures.LineType)
                                LA(17) = CType(plot.RobRegQ.Clone(), ChartStructures.LineType)
                            Case 1
                                LA(1) = CType(plot.RegLine.Clone(), ChartStructures.LineType)
                                LA(2) = CType(plot.ResidLine.Clone(), ChartStructures.LineType)
                                LA(3) = CType(plot.ConfidenceIndividual.Clone(), ChartStructures.LineType)
                                LA(4) = CType(plot.Loess.Clone(), ChartStructures.LineType)
                                LA(5) = CType(plot.Spline.Clone(), ChartStructures.LineType)
                                LA(6) = CType(plot.ConnLine.Clone(), ChartStructures.LineType)
                                LA(7) = CType(plot.MeanLineVert.Clone(), ChartStructures.LineType)
                                LA(8) = CType(plot.MeanLineHort.Clone(), ChartStructures.LineType)
                        End Select
                        ' The line array goes in together with plot.Symbols and the plot's group
                        ' count.
                        DrawSymbolLabels(index, plot.PlotData.NumGroups, LA, plot.Symbols, plot.Legend, graphics)
                    Case 2 'Ext Lines
                        ' Extra-line entries use the plot's NumLines count with the ExtraLines and
                        ' Line settings.
                        DrawVerticalLabels(index, plot.NumLines, plot.Legend, plot.ExtraLines, plot.Line, graphics)
                    Case 3 'extra symbols
                        ' Extra-symbol entries take no group count, only the legend and the
                        ' ExtraSymbols set.
                        DrawExtraSymbolEntries(index, plot.Legend, plot.ExtraSymbols, graphics)
                End Select
            Next
        End Sub

    End Module
End Namespace
