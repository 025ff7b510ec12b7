' Derives a plot's display settings from its PlotType value. These cover group layout, legend, the
' number of plotted lines, data kind, symbol, reference-line, fill and confidence-interval flags,
' axis bounds and number formats, and rescaling and X index display. ApplyPlotTypeSettings is one
' pass of independent Select Case blocks, each keyed on PlotType and each writing its own fields.
' PlotType must therefore hold its final value before the call, and the call must be repeated
' after PlotType changes. Within the method, the only field read back after being set is
' NumPlotLinesDisplayed, which feeds MaxDataIndex.
Imports BRAVATRO.Enums

Namespace Charting
Partial Module KMPlotHelpers
Partial Structure KMPlotType
    Implements ICloneable

    '''<summary>
    ''' Complete initialization of structure from its plot type.
    '''</summary>
    Friend Sub ApplyPlotTypeSettings()

        ' Group layout: the single-group and dual-group kinds draw one line without a legend, and
        ' every other kind is treated as a legend plot.
        Select Case PlotType

            Case PlotKind.SingleGroupPlain, PlotKind.SingleGroupCentered, PlotKind.SingleGroupBounded, _
            PlotKind.SingleGroupFilled, PlotKind.SingleGroupCentredBounded, PlotKind.SingleGroupReference, _
            PlotKind.SingleGroupReferenceZero, PlotKind.SingleGroupQuarterLine

                'uses single group
                Has1Group = True
                HasLegend = False
                NumPlotLinesDisplayed = 1
                MaxDataIndex = 1
                DataSymIndex = 1

            ' Dual-group kinds still set Has1Group to True and show one plot line, but they point
            ' MaxDataIndex and DataSymIndex at index 2 instead of 1.
            Case PlotKind.DualGroupPlain, PlotKind.DualGroupFilled
                Has1Group = True
                HasLegend = False
                NumPlotLinesDisplayed = 1
                MaxDataIndex = 2
                DataSymIndex = 2

            ' Every Legend and Percent kind lands here, with a legend and DataSymIndex 1.
            Case Else
                Has1Group = False
                HasLegend = True
                DataSymIndex = 1

                ' Example: LegendNumberLine reaches this point with Has1Group False, is found in
                ' the list below, and ends with NumPlotLinesDisplayed = 1 and MaxDataIndex = 1.
                Select Case PlotType

                    Case PlotKind.LegendPercentLine, PlotKind.LegendNumberLine, _
                    PlotKind.LegendNumberRef, _
                    PlotKind.LegendPercentBand, _
                    PlotKind.LegendPercentRef, _
                    PlotKind.LegendCensorPercent, _
                    PlotKind.LegendNumberCensor, _
                    PlotKind.LegendNumberFit, _
                    PlotKind.LegendNumberFitCI, _
                    PlotKind.LegendNumberFitRef, _
                    PlotKind.LegendPercentFitCI, _
                    PlotKind.LegendNumberFitBand, _
                    PlotKind.LegendPercentDataSym, _
                    PlotKind.PercentSymbols, _
                    PlotKind.PercentLines
                        NumPlotLinesDisplayed = 1
                    ' Any other kind reaching here shows two lines, e.g. LegendTwoLine gives
                    ' NumPlotLinesDisplayed = 2 and so MaxDataIndex = 2.
                    Case Else
                        NumPlotLinesDisplayed = 2
                End Select
                ' This has to follow the inner Select, since it copies the line count just chosen
                ' there.
                MaxDataIndex = NumPlotLinesDisplayed
        End Select

        ' Data kind: this block has no Case Else, so a PlotType value not listed leaves DataType
        ' as it was. LegendNumberFit is grouped with the percent kinds, so it gets PercentPlain.
        Select Case PlotType
            Case PlotKind.LegendPercentLine, PlotKind.LegendPercentRef, _
            PlotKind.LegendCensorPercent, PlotKind.LegendTwoLine, _
            PlotKind.LegendPercentFitBand, _
            PlotKind.LegendNumberFit, _
            PlotKind.LegendPercentFitCI, _
            PlotKind.LegendFitPercent
                DataType = DataKind.PercentPlain

            Case PlotKind.LegendPercentBand
                DataType = DataKind.PercentBand

            Case PlotKind.LegendNumberLine, PlotKind.LegendNumberCensor, _
            PlotKind.LegendFitCI, _
            PlotKind.LegendNumberFitCI, _
            PlotKind.LegendNumberFitBand

                DataType = DataKind.NumberPlain
            Case PlotKind.LegendNumberRef, PlotKind.LegendRefCI, _
            PlotKind.LegendNumberFitRef

                DataType = DataKind.NumberRef
            ' PercentSymbols shares the data kind of PercentRefLine, while PercentLines gets its
            ' own.
            Case PlotKind.PercentRefLine, _
            PlotKind.PercentSymbols

                DataType = DataKind.DataPercentRefLine
            Case PlotKind.PercentLines
                DataType = DataKind.DataPercentLines
            Case PlotKind.SingleGroupPlain
                DataType = DataKind.DataSingleGroup
            Case PlotKind.SingleGroupCentered, PlotKind.SingleGroupCentredBounded, _
            PlotKind.SingleGroupReferenceZero
                DataType = DataKind.DataCentered
            Case PlotKind.SingleGroupBounded, PlotKind.SingleGroupQuarterLine
                DataType = DataKind.DataBounded
            Case PlotKind.DualGroupPlain
                DataType = DataKind.DataDualGroup
            Case PlotKind.SingleGroupFilled
                DataType = DataKind.DataFilled
            Case PlotKind.SingleGroupReference
                DataType = DataKind.DataReference
            Case PlotKind.DualGroupFilled
                DataType = DataKind.DataDualFilled
            Case PlotKind.LegendPercentDataSym
                DataType = DataKind.DataPercentSymbols
        End Select

        ' Censor symbols are on only for these legend kinds; every other kind gets False,
        ' including LegendCensorPercent, LegendNumberCensor and LegendTwoLine.
        Select Case PlotType
            Case PlotKind.LegendPercentLine, PlotKind.LegendNumberLine, _
            PlotKind.LegendPercentBand, _
            PlotKind.LegendPercentRef, _
            PlotKind.LegendPercentFitBand, _
            PlotKind.LegendFitCI, _
            PlotKind.LegendPercentFitCI, _
            PlotKind.LegendNumberFitBand, _
            PlotKind.LegendFitPercent, _
            PlotKind.LegendPercentDataSym

                HasCensorSyms = True
            Case Else
                HasCensorSyms = False
        End Select

        ' Data symbols are on for most kinds. The kinds left to Case Else are SingleGroupPlain and
        ' legend kinds such as LegendNumberRef, LegendCensorPercent, LegendNumberCensor and
        ' LegendTwoLine.
        Select Case PlotType
            Case PlotKind.LegendPercentLine, PlotKind.LegendNumberLine, _
            PlotKind.LegendPercentBand, _
            PlotKind.LegendPercentRef, _
            PlotKind.LegendPercentFitBand, _
            PlotKind.LegendFitCI, _
            PlotKind.LegendPercentFitCI, _
            PlotKind.LegendNumberFitBand, _
            PlotKind.LegendFitPercent, _
            PlotKind.PercentRefLine, _
            PlotKind.SingleGroupCentered, _
            PlotKind.DualGroupPlain, _
            PlotKind.SingleGroupBounded, _
            PlotKind.SingleGroupFilled, _
            PlotKind.SingleGroupCentredBounded, _
            PlotKind.DualGroupFilled, _
            PlotKind.SingleGroupReference, _
            PlotKind.SingleGroupReferenceZero, _
            PlotKind.LegendPercentDataSym, _
            PlotKind.PercentSymbols, _
            PlotKind.PercentLines, _
            PlotKind.SingleGroupQuarterLine

                HasDataSyms = True
            Case Else
                HasDataSyms = False
        End Select

        ' Reference lines belong to legend kinds only. LegendNumberRef, LegendRefCI and
        ' LegendNumberFitRef are not listed and get False.
        Select Case PlotType
            Case PlotKind.LegendPercentLine, PlotKind.LegendNumberLine, _
            PlotKind.LegendPercentBand, _
            PlotKind.LegendPercentRef, _
            PlotKind.LegendCensorPercent, _
            PlotKind.LegendNumberCensor, _
            PlotKind.LegendTwoLine, _
            PlotKind.LegendPercentFitBand, _
            PlotKind.LegendFitCI, _
            PlotKind.LegendNumberFit, _
            PlotKind.LegendNumberFitCI, _
            PlotKind.LegendPercentFitCI, _
            PlotKind.LegendNumberFitBand, _
            PlotKind.LegendFitPercent, _
            PlotKind.LegendPercentDataSym

                HasRefLines = True
            Case Else
                HasRefLines = False
        End Select

        ' Axis bounds and formats: in every branch, a bound not given a fixed number is set to
        ' -1.7E+308. Percent legend kinds fix Y to 0..1 with a percentage Y format and fix only
        ' XMin at 0.
        Select Case PlotType
            Case PlotKind.LegendPercentLine, _
            PlotKind.LegendPercentBand, _
            PlotKind.LegendPercentRef, _
            PlotKind.LegendCensorPercent, _
            PlotKind.LegendTwoLine, _
            PlotKind.LegendPercentFitBand, _
            PlotKind.LegendNumberFit, _
            PlotKind.LegendPercentFitCI, _
            PlotKind.LegendFitPercent, _
            PlotKind.LegendPercentDataSym

                DataBounds.YMin = 0
                DataBounds.YMax = 1
                DataBounds.XMin = 0
                DataBounds.XMax = -1.7E+308
                YNumFormat = _NumFormatCategory.Percentage
                XNumFormat = _NumFormatCategory.Number
            ' Number legend kinds, and SingleGroupFilled as the one single-group kind here, fix
            ' both minimums at 0 and format both axes as numbers.
            Case PlotKind.LegendNumberLine, PlotKind.LegendNumberRef, _
            PlotKind.LegendNumberCensor, _
            PlotKind.LegendFitCI, _
            PlotKind.LegendRefCI, _
            PlotKind.LegendNumberFitCI, _
            PlotKind.LegendNumberFitRef, _
            PlotKind.LegendNumberFitBand, _
            PlotKind.SingleGroupFilled
                DataBounds.YMin = 0
                DataBounds.YMax = -1.7E+308
                DataBounds.XMin = 0
                DataBounds.XMax = -1.7E+308
                YNumFormat = _NumFormatCategory.Number
                XNumFormat = _NumFormatCategory.Number
            ' The three Percent kinds fix both axes to 0..1 and format both axes as percentages.
            Case PlotKind.PercentRefLine, PlotKind.PercentSymbols, _
            PlotKind.PercentLines

                DataBounds.YMin = 0
                DataBounds.YMax = 1
                DataBounds.XMin = 0
                DataBounds.XMax = 1
                YNumFormat = _NumFormatCategory.Percentage
                XNumFormat = _NumFormatCategory.Percentage
            ' Both centred kinds fix Y to -1..1 and leave both X bounds at -1.7E+308.
            Case PlotKind.SingleGroupCentered

                DataBounds.YMin = -1
                DataBounds.YMax = 1
                DataBounds.XMin = -1.7E+308
                DataBounds.XMax = -1.7E+308
                YNumFormat = _NumFormatCategory.Number
                XNumFormat = _NumFormatCategory.Number
            Case PlotKind.SingleGroupCentredBounded

                DataBounds.YMin = -1
                DataBounds.YMax = 1
                DataBounds.XMin = -1.7E+308
                DataBounds.XMax = -1.7E+308
                YNumFormat = _NumFormatCategory.Number
                XNumFormat = _NumFormatCategory.Number
            ' The remaining kinds get no fixed bound at all and number formats on both axes. They
            ' are SingleGroupPlain, SingleGroupBounded, SingleGroupReference,
            ' SingleGroupReferenceZero, SingleGroupQuarterLine and both dual-group kinds.
            Case Else

                DataBounds.YMin = -1.7E+308
                DataBounds.YMax = -1.7E+308
                DataBounds.XMin = -1.7E+308
                DataBounds.XMax = -1.7E+308
                YNumFormat = _NumFormatCategory.Number
                XNumFormat = _NumFormatCategory.Number
        End Select

        ' Fit confidence intervals are shown only for these four kinds.
        Select Case PlotType
            Case PlotKind.LegendPercentFitBand, PlotKind.LegendFitCI, PlotKind.LegendRefCI, PlotKind.LegendFitPercent
                HasFitCI = True
            Case Else
                HasFitCI = False
        End Select

        ' Single reference line: PercentRefLine and PercentSymbols draw one at 0 with an empty
        ' title. The single-group kinds below take their title from StringTable2, e.g.
        ' SingleGroupReference draws one at 1 and SingleGroupQuarterLine one at 25.
        Select Case PlotType
            Case PlotKind.PercentRefLine, PlotKind.PercentSymbols
                HasRefLineSingle = True
                RefLineSingleValue = 0
                RefLineSingleTitle = ""
            Case PlotKind.SingleGroupCentered, PlotKind.SingleGroupCentredBounded
                HasRefLineSingle = True
                RefLineSingleValue = 0
                RefLineSingleTitle = StringTable2.GetText(343370)
            Case PlotKind.SingleGroupReference
                HasRefLineSingle = True
                RefLineSingleValue = 1
                RefLineSingleTitle = StringTable2.GetText(535209)
            Case PlotKind.SingleGroupReferenceZero
                HasRefLineSingle = True
                RefLineSingleValue = 0
                RefLineSingleTitle = StringTable2.GetText(535228)
            Case PlotKind.SingleGroupQuarterLine
                HasRefLineSingle = True
                RefLineSingleValue = 25
                RefLineSingleTitle = StringTable2.GetText(88702)

            ' Kinds without a single reference line clear the title but leave RefLineSingleValue
            ' as it was.
            Case PlotKind.SingleGroupPlain, PlotKind.DualGroupPlain, _
            PlotKind.SingleGroupFilled, _
            PlotKind.DualGroupFilled, _
            PlotKind.LegendPercentDataSym, _
            PlotKind.PercentLines
                HasRefLineSingle = False
                RefLineSingleTitle = ""
            Case Else
                HasRefLineSingle = False
                RefLineSingleTitle = ""
        End Select

        ' Main line fill is off only for the two centred and the two reference single-group kinds.
        Select Case PlotType
            Case PlotKind.SingleGroupCentered, _
            PlotKind.SingleGroupCentredBounded, PlotKind.SingleGroupReference, PlotKind.SingleGroupReferenceZero
                HasMainLineFill = False
            Case Else
                HasMainLineFill = True
        End Select

        ' The main confidence interval is off for every single-group kind, DualGroupFilled and the
        ' three Percent kinds; DualGroupPlain and all legend kinds keep it.
        Select Case PlotType
            Case PlotKind.PercentRefLine, PlotKind.SingleGroupPlain, _
            PlotKind.SingleGroupCentered, PlotKind.SingleGroupBounded, _
            PlotKind.SingleGroupFilled, PlotKind.SingleGroupCentredBounded, _
            PlotKind.DualGroupFilled, _
            PlotKind.SingleGroupReference, PlotKind.SingleGroupReferenceZero, _
            PlotKind.PercentSymbols, PlotKind.PercentLines, _
            PlotKind.SingleGroupQuarterLine

                HasMainCI = False
            Case Else
                HasMainCI = True
        End Select

        ' Small data symbols are used only for DualGroupPlain, DualGroupFilled and
        ' SingleGroupReference; every other kind gets False.
        Select Case PlotType
            Case PlotKind.DualGroupPlain, PlotKind.DualGroupFilled, PlotKind.SingleGroupReference
                SmallDataSyms = True
            Case PlotKind.SingleGroupBounded, PlotKind.SingleGroupCentredBounded
                SmallDataSyms = False
            Case Else
                SmallDataSyms = False
        End Select

        ' Only the three Percent kinds, whose axes are both fixed to 0..1 above, turn
        ' RescaleExData off.
        Select Case PlotType
            Case PlotKind.PercentRefLine, _
                PlotKind.PercentSymbols, _
                PlotKind.PercentLines
                RescaleExData = False

            Case Else
                RescaleExData = True
        End Select

        ' X index display is turned on only for these four single-group kinds, each of which has
        ' both X bounds left at -1.7E+308 above.
        Select Case PlotType
            Case PlotKind.SingleGroupCentered, _
                PlotKind.SingleGroupBounded, _
                PlotKind.SingleGroupCentredBounded, _
                PlotKind.SingleGroupQuarterLine
                XDisplayIndexes = True

            Case Else
                XDisplayIndexes = False
        End Select
    End Sub

End Structure
End Module
End Namespace
