' Makes an independent copy of a rose-plot settings structure for ICloneable. Clone starts from a
' new, default RosePlotType and fills it field by field. Scalars and flags are assigned directly.
' Nested settings objects are copied through their own Clone and cast back to their type. Each
' array of settings objects is rebuilt at the source's size and filled with clones of each
' element, so changes to the copy's elements do not reach the source.
Namespace Charting
Partial Module ChartStructures
    Partial Structure RosePlotType
        Implements ICloneable '24Sep2012
        '                             VERSION NUMBER

        '                                 DRAW PARAMETERS
        '                                 METAFILE HANDLING

        '                                 GENERAL

        '                                 NEW STUFF ADDED FOR ROSE PLOT


        '14Jan14
        Friend Function Clone() As Object Implements ICloneable.Clone

            ' Temp1 is a new structure with every field at its default, so any array the source
            ' leaves as Nothing is also Nothing in the copy without further code.
            Dim Temp1 As New RosePlotType
            Dim I As Integer
            Dim L As Integer
            Dim M As Integer
            Dim N As Integer
            Dim O As Integer
            Dim P As Integer
            Dim Q As Integer

            Temp1.Version = Me.Version

            ' Every array follows this pattern. For an empty source array, GetUpperBound(0)
            ' returns -1, so ReDim gives an empty array and the loop body never runs.
            If Me.Axis IsNot Nothing Then
                O = Me.Axis.GetUpperBound(0)
                ReDim Temp1.Axis(O)
                For I = 0 To O
                    ' The copy gets a clone of each element rather than the element itself. Clone
                    ' returns Object, so the result is cast back to AxisParmsType.
                    Temp1.Axis(I) = CType(Me.Axis(I).Clone, AxisParmsType)
                Next I
            End If

            ' Unlike the arrays, the single nested members such as DataLimits, Labs, Legend and
            ' Meta are cloned with no Nothing check.
            Temp1.DataLimits = CType(Me.DataLimits.Clone, DataLimitsType) '24Sep2012

            If Me.GridLine1 IsNot Nothing Then
                M = Me.GridLine1.GetUpperBound(0)
                ReDim Temp1.GridLine1(M)
                For I = 0 To M
                    Temp1.GridLine1(I) = CType(Me.GridLine1(I).Clone, Line1Type)
                Next I
            End If

            If Me.GridLine2 IsNot Nothing Then
                N = Me.GridLine2.GetUpperBound(0)
                ReDim Temp1.GridLine2(N)
                For I = 0 To N
                    Temp1.GridLine2(I) = CType(Me.GridLine2(I).Clone, Line1Type)
                Next I
            End If

            If Me.Line IsNot Nothing Then
                P = Me.Line.GetUpperBound(0)
                ReDim Temp1.Line(P)
                For I = 0 To P
                    Temp1.Line(I) = CType(Me.Line(I).Clone, ActiveLineStructure)
                Next I
            End If

            Temp1.Labs = CType(Me.Labs.Clone, TitlesStructure)
            Temp1.Legend = CType(Me.Legend.Clone, LegendType)
            ' Meta is cloned, but the Metafile and MFName assignments that follow copy the values
            ' as they are. If Metafile is a reference type, the source and the copy share the same
            ' object.
            Temp1.Meta = CType(Me.Meta.Clone, MetaType)
            '                                   METAFILE HANDLING
            Temp1.Metafile = Me.Metafile
            Temp1.MFName = Me.MFName

            '                                 GENERAL
            Temp1.NumItems = Me.NumItems
            ' The counts are copied as stored rather than recomputed from array lengths. The copy
            ' therefore keeps whatever relation NumLines, NumItems and the rest had to the arrays
            ' in the source.
            Temp1.NumLines = Me.NumLines
            Temp1.NumOrder = Me.NumOrder
            Temp1.NumSyms = Me.NumSyms
            Temp1.NumSymRefs = Me.NumSymRefs
            ' Order is an Integer array, so Array.Clone makes a new array holding the same integer
            ' values. That copy is already independent, and no per-element loop is needed.
            If Me.Order IsNot Nothing Then
                Temp1.Order = CType(Me.Order.Clone, Integer())
            End If

            Temp1.PlotData = CType(Me.PlotData.Clone, PlotDataType)
            Temp1.NumExtraLines = Me.NumExtraLines
            ' ExtraLines and ExtraLineAddEnds are sized from their own upper bounds, not from
            ' NumExtraLines.
            If Me.ExtraLines IsNot Nothing Then
                Q = Me.ExtraLines.GetUpperBound(0)
                ReDim Temp1.ExtraLines(Q)
                For I = 0 To Q
                    Temp1.ExtraLines(I) = CType(Me.ExtraLines(I).Clone, ExtraLineStructure)
                Next I
            End If

            If Me.ExtraLineAddEnds IsNot Nothing Then
                L = Me.ExtraLineAddEnds.GetUpperBound(0)
                ReDim Temp1.ExtraLineAddEnds(L)
                For I = 0 To L
                    Temp1.ExtraLineAddEnds(I) = CType(Me.ExtraLineAddEnds(I).Clone, LineAddEndsType)
                Next I
            End If

            ' Symbols and ExtraSymbols are cloned separately, so the copy's two symbol groups do
            ' not share state with each other or with the source.
            Temp1.Symbols = CType(Me.Symbols.Clone, SymbolGroupsStructure)
            Temp1.ExtraSymbols = CType(Me.ExtraSymbols.Clone, SymbolGroupsStructure)

            '                                   NEW STUFF ADDED FOR ROSE PLOT
            Temp1.Xfactor = Me.Xfactor
            ' From here the rose-specific settings follow the same split. Numeric, enum-like and
            ' Show flags are assigned, and line, fill, font, tickmark and number-format settings
            ' are cloned.
            Temp1.Yfactor = Me.Yfactor
            Temp1.DataType = Me.DataType
            Temp1.MagnitudeType = Me.MagnitudeType
            Temp1.Direction = Me.Direction
            Temp1.ReferenceAngle = Me.ReferenceAngle
            Temp1.InteriorObjects = Me.InteriorObjects
            Temp1.InteriorObjectsRadius = Me.InteriorObjectsRadius
            Temp1.InteriorObjectsBins = Me.InteriorObjectsBins
            Temp1.InteriorObjectsMax = Me.InteriorObjectsMax
            Temp1.ShowInteriorObjectsFills = Me.ShowInteriorObjectsFills
            ' The fill and border styles are cloned even though ShowInteriorObjectsFills and
            ' ShowInteriorObjectsBorders may be off, so they carry over if the flag is switched on
            ' later in the copy.
            Temp1.InteriorObjectsFills = CType(Me.InteriorObjectsFills.Clone, FillGroupsStructure)
            Temp1.ShowInteriorObjectsBorders = Me.ShowInteriorObjectsBorders
            Temp1.InteriorObjectsBorders = CType(Me.InteriorObjectsBorders.Clone, LineType)
            Temp1.RawDataBins = Me.RawDataBins
            Temp1.RawDataRadius = Me.RawDataRadius
            Temp1.RawDataWidth = Me.RawDataWidth
            Temp1.ShowMeanSymbols = Me.ShowMeanSymbols
            Temp1.MeanSymbols = CType(Me.MeanSymbols.Clone, SymbolGroupsStructure)
            Temp1.MeanSymbolRadius = Me.MeanSymbolRadius
            Temp1.ShowReferenceCircle = Me.ShowReferenceCircle
            Temp1.ReferenceCircle = CType(Me.ReferenceCircle.Clone, LineGroupsStructure)
            Temp1.ReferenceCircleAddEnds = CType(Me.ReferenceCircleAddEnds.Clone, LineAddEndsType)
            Temp1.ReferenceCircleRadius = Me.ReferenceCircleRadius
            Temp1.ShowMeanLines = Me.ShowMeanLines
            Temp1.MeanLines = CType(Me.MeanLines.Clone, LineType)
            Temp1.MeanLineRadius = Me.MeanLineRadius
            Temp1.GroupDisplay = Me.GroupDisplay
            Temp1.RosePetalWidth = Me.RosePetalWidth '23May02
            Temp1.HistogramBasePercent = Me.HistogramBasePercent '23May02
            '                                   CONTINUED 20Mar03
            Temp1.NumMagnitudeCircles = Me.NumMagnitudeCircles
            ' Each LineAddEndsType is cloned next to the line group it belongs to. This keeps the
            ' copy's circles, magnitude line and radial axes paired with their own end settings.
            Temp1.NumRadialAxes = Me.NumRadialAxes
            Temp1.MagnitudeCircles = CType(Me.MagnitudeCircles.Clone, LineGroupsStructure)
            Temp1.MagnitudeCirclesAddEnds = CType(Me.MagnitudeCirclesAddEnds.Clone, LineAddEndsType)
            Temp1.MagnitudeLine = CType(Me.MagnitudeLine.Clone, LineGroupsStructure)
            Temp1.MagnitudeLineAddEnds = CType(Me.MagnitudeLineAddEnds.Clone, LineAddEndsType)
            Temp1.RadialAxesLine = CType(Me.RadialAxesLine.Clone, LineGroupsStructure)
            Temp1.RadialAxesLineAddEnds = CType(Me.RadialAxesLineAddEnds.Clone, LineAddEndsType)
            Temp1.AlternateBinFill1 = CType(Me.AlternateBinFill1.Clone, FillStructure)
            Temp1.AlternateBinFill2 = CType(Me.AlternateBinFill2.Clone, FillStructure)
            Temp1.MagnitudeLabelFont = CType(Me.MagnitudeLabelFont.Clone, TextLineStructure)
            Temp1.ShowMagnitudeCircles = Me.ShowMagnitudeCircles
            Temp1.ShowMagnitudeLabels = Me.ShowMagnitudeLabels
            Temp1.ShowMagnitudeLine = Me.ShowMagnitudeLine
            Temp1.ShowAlternateBinFill = Me.ShowAlternateBinFill
            Temp1.MagnitudeLabelAngle = Me.MagnitudeLabelAngle
            Temp1.MagnitudeLabelFormat = CType(Me.MagnitudeLabelFormat.Clone, NumberFormatStructure)
            Temp1.MagnitudeLabelShiftHorizontal = Me.MagnitudeLabelShiftHorizontal
            Temp1.MagnitudeLabelShiftVertical = Me.MagnitudeLabelShiftVertical
            Temp1.ReferenceCircleNumMajorTicks = Me.ReferenceCircleNumMajorTicks
            Temp1.ReferenceCircleNumMinorTicks = Me.ReferenceCircleNumMinorTicks
            Temp1.ReferenceCircleLabelFormat = CType(Me.ReferenceCircleLabelFormat.Clone, NumberFormatStructure)
            Temp1.ReferenceCircleLabelRadiusAdd = Me.ReferenceCircleLabelRadiusAdd
            Temp1.ShowReferenceCircleLabels = Me.ShowReferenceCircleLabels
            Temp1.ShowReferenceCircleMajorTickmarks = Me.ShowReferenceCircleMajorTickmarks
            Temp1.ShowReferenceCircleMinorTickmarks = Me.ShowReferenceCircleMinorTickmarks
            Temp1.ReferenceCircleLabelFont = CType(Me.ReferenceCircleLabelFont.Clone, TextLineStructure)
            Temp1.ReferenceCircleMajorTickmarkFormat = CType(Me.ReferenceCircleMajorTickmarkFormat.Clone, TickmarkStructure)
            Temp1.ReferenceCircleMinorTickmarkFormat = CType(Me.ReferenceCircleMinorTickmarkFormat.Clone, TickmarkStructure)

            ' LegendSymbolColorFrom, BinOffset and BinOffsetData are assigned directly, like the
            ' other scalar settings.
            Temp1.LegendSymbolColorFrom = Me.LegendSymbolColorFrom 'added 07 Dec 01
            Temp1.BinOffset = Me.BinOffset
            Temp1.BinOffsetData = Me.BinOffsetData

            ' Returning the structure as Object boxes it. Callers cast the result back to
            ' RosePlotType with CType, the same way this method casts its members' Clone results.
            Return Temp1

        End Function
    End Structure

End Module
End Namespace
