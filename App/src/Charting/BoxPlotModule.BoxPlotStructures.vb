' Declares serializable, cloneable value types for box plot input and for drawing settings, both
' per box side and for the plot as a whole, plus a routine that flattens a whole BoxPlotStructure
' into one delimited string. Each Clone copies scalar fields directly, calls Clone on every nested
' structure and on each array element, and builds new arrays in the copy instead of sharing the
' source's arrays. BoxPlotParmsStructure holds a Side array of BoxPlotParmsHalfStructure.
' SerializeToString reads Side(0) and Side(1), so that array needs at least two elements before it
' runs. SerializeToString also writes into Order before reading it, so calling it changes the
' structure.
Option Strict Off
Option Explicit On

Namespace Charting
Partial Module BoxPlotModule
    ''' <summary>
    ''' Bundles the input for one box plot: a version number, an input string, the SPL parameters,
    ''' an array of plotted data and the Y minimum/maximum.
    ''' </summary>
    <System.Serializable()> _
    Public Structure BoxPlotInStructure
        Implements System.ICloneable
        Dim Version As Integer
        Dim InString As String
        Dim SPL As SpInParmsType
        Dim XYData() As PlotArrayType
        Dim YMinMax As MinMaxType

        ''' <summary>
        ''' Temp starts with default field values, so any field not assigned here comes back as its
        ''' default in the copy.
        ''' </summary>
        Friend Function Clone() As Object Implements System.ICloneable.Clone
            Dim Temp As BoxPlotInStructure
            Dim Obj As Object
            Dim I As Integer
            Dim N As Integer

            Temp.Version = Version
            Temp.InString = InString
            ' Clone returns Object, so each nested copy is cast back to its structure type with
            ' CType before it is stored.
            Obj = SPL.Clone()
            Temp.SPL = CType(Obj, SpInParmsType)
            ' When XYData is Nothing the copy's XYData also stays Nothing rather than becoming an
            ' empty array.
            If XYData IsNot Nothing Then
                N = XYData.GetUpperBound(0)
                ' ReDim to the upper bound keeps the same element count: a source with 3 elements
                ' has upper bound 2, and ReDim Temp.XYData(2) makes slots 0 to 2.
                ReDim Temp.XYData(N)
                For I = 0 To N
                    Obj = XYData(I).Clone()
                    Temp.XYData(I) = CType(Obj, PlotArrayType)
                Next I
            End If
            Obj = YMinMax.Clone()
            Temp.YMinMax = CType(Obj, MinMaxType)

            Return (Temp)
        End Function
    End Structure

    ''' <summary>
    ''' Settings for one side of a box: Integer on/off flags for each drawn part, source selectors
    ''' for crossbar and whisker, the line styles, the fill, the crossbar tick and percent, and the
    ''' mild and severe outlier symbol groups.
    ''' </summary>
    <System.Serializable()> _
    Public Structure BoxPlotParmsHalfStructure
        Implements System.ICloneable
        Dim Version As Integer
        Dim ShowBoxExtensions As Integer
        Dim ShowBoxFill As Integer
        Dim ShowBoxBorder As Integer
        Dim ShowConnectWithin As Integer
        Dim ShowConnectBetween As Integer
        Dim ShowCrossbar As Integer
        Dim ShowMildOutliers As Integer
        Dim ShowSevereOutliers As Integer
        Dim ShowWhisker As Integer
        Dim SourceCrossbar As Integer
        Dim SourceWhisker As Integer
        Dim BorderLine As LineType
        Dim BoxFill As FillGroupsStructure
        Dim ConnectBetween As LineType
        Dim ConnectWithin As LineType
        Dim Crossbar As LineType
        Dim CrossbarTick As Integer
        Dim CrossbarPct As Integer
        Dim OutlierMildSymbols As SymbolGroupsStructure
        Dim OutlierSevereSymbols As SymbolGroupsStructure
        Dim Whisker As LineType

        ''' <summary>
        ''' Every field is copied here. A field added to the structure must also be added to this
        ''' method, or clones will carry its default value.
        ''' </summary>
        Friend Function Clone() As Object Implements System.ICloneable.Clone
            Dim Temp As BoxPlotParmsHalfStructure
            Dim Obj As Object

            Temp.Version = Version
            Temp.ShowBoxExtensions = ShowBoxExtensions
            Temp.ShowBoxFill = ShowBoxFill
            Temp.ShowBoxBorder = ShowBoxBorder
            Temp.ShowConnectWithin = ShowConnectWithin
            Temp.ShowConnectBetween = ShowConnectBetween
            Temp.ShowCrossbar = ShowCrossbar
            Temp.ShowMildOutliers = ShowMildOutliers
            Temp.ShowSevereOutliers = ShowSevereOutliers
            Temp.ShowWhisker = ShowWhisker
            Temp.SourceCrossbar = SourceCrossbar
            Temp.SourceWhisker = SourceWhisker
            Obj = BorderLine.Clone()
            Temp.BorderLine = CType(Obj, LineType)
            Obj = BoxFill.Clone()
            Temp.BoxFill = CType(Obj, FillGroupsStructure)
            Obj = ConnectBetween.Clone()
            Temp.ConnectBetween = CType(Obj, LineType)
            Obj = ConnectWithin.Clone()
            Temp.ConnectWithin = CType(Obj, LineType)
            Obj = Crossbar.Clone()
            Temp.Crossbar = CType(Obj, LineType)
            Temp.CrossbarTick = CrossbarTick
            Temp.CrossbarPct = CrossbarPct
            Obj = OutlierMildSymbols.Clone()
            Temp.OutlierMildSymbols = CType(Obj, SymbolGroupsStructure)
            Obj = OutlierSevereSymbols.Clone()
            Temp.OutlierSevereSymbols = CType(Obj, SymbolGroupsStructure)
            Obj = Whisker.Clone()
            Temp.Whisker = CType(Obj, LineType)

            Return (Temp)
        End Function
    End Structure

    <System.Serializable()> _
    Partial Public Structure BoxPlotParmsStructure
        Implements System.ICloneable
        ''' <summary>
        ''' Settings for the plot as a whole: box width and notching, jitter, fence multipliers and
        ''' percents, median and mean connector lines, group counts, axis limits, and the Side array
        ''' of per-side settings.
        ''' </summary>
        Dim Version As Integer
        Dim ShowBoxPlot As Integer
        Dim BoxWidth As Integer
        Dim ConnectBetween50 As LineType
        Dim ConnectWithin50 As LineType
        Dim ConnectBetweenMeans As LineType
        Dim ConnectWithinMeans As LineType
        Dim FenceType As Integer
        Dim Jitter As Integer
        Dim PercentJitterWidth As Integer
        Dim PercentWidth As Integer
        Dim MultInnerFence As Double
        Dim MultOuterFence As Double
        Dim Notched As Integer
        Dim NumSections As Integer
        Dim PcntInnerFence As Double
        Dim PcntOuterFence As Double
        Dim ShowConnectBetween50 As Integer
        Dim ShowConnectWithin50 As Integer
        Dim ShowConnectBetweenMeans As Integer
        Dim ShowConnectWithinMeans As Integer
        Dim ShowDotPlot As Integer
        Dim ShowMedianExtension As Integer
        Dim ShowMedianLine As Integer
        Dim ShowMedianSymbol As Integer
        ''' <summary>
        ''' SerializeToString reads only indexes 0 and 1 of this array, so it must hold at least two
        ''' elements before serialization.
        ''' </summary>
        Dim Side() As BoxPlotParmsHalfStructure
        Dim SourceMedian As Integer
        Dim GroupStart As Integer
        Dim N As Integer
        Dim NumGroups As Integer
        Dim NumGroupsActive As Integer
        Dim YMin As Double
        Dim YMax As Double
        Dim XMin As Double
        Dim XMax As Double
        Dim PercentileType As Integer
        Dim Space As Integer

        Friend Function Clone() As Object Implements System.ICloneable.Clone
            Dim Temp As BoxPlotParmsStructure
            Dim Obj As Object
            Dim I As Integer
            Dim Upper As Integer

            Temp.Version = Version
            Temp.ShowBoxPlot = ShowBoxPlot
            Temp.BoxWidth = BoxWidth
            Obj = ConnectBetween50.Clone()
            Temp.ConnectBetween50 = CType(Obj, LineType)
            Obj = ConnectWithin50.Clone()
            Temp.ConnectWithin50 = CType(Obj, LineType)
            Obj = ConnectBetweenMeans.Clone()
            Temp.ConnectBetweenMeans = CType(Obj, LineType)
            Obj = ConnectWithinMeans.Clone()
            Temp.ConnectWithinMeans = CType(Obj, LineType)
            Temp.FenceType = FenceType
            Temp.Jitter = Jitter
            Temp.PercentJitterWidth = PercentJitterWidth
            Temp.PercentWidth = PercentWidth
            Temp.MultInnerFence = MultInnerFence
            Temp.MultOuterFence = MultOuterFence
            Temp.Notched = Notched
            Temp.NumSections = NumSections
            Temp.PcntInnerFence = PcntInnerFence
            Temp.PcntOuterFence = PcntOuterFence
            Temp.ShowConnectBetween50 = ShowConnectBetween50
            Temp.ShowConnectWithin50 = ShowConnectWithin50
            Temp.ShowConnectBetweenMeans = ShowConnectBetweenMeans
            Temp.ShowConnectWithinMeans = ShowConnectWithinMeans
            Temp.ShowDotPlot = ShowDotPlot
            Temp.ShowMedianExtension = ShowMedianExtension
            Temp.ShowMedianLine = ShowMedianLine
            Temp.ShowMedianSymbol = ShowMedianSymbol
            ' A Nothing Side array is left as Nothing in the copy; otherwise each half-structure
            ' is cloned into a new array of the same length.
            If Side IsNot Nothing Then
                Upper = Side.GetUpperBound(0)
                ReDim Temp.Side(Upper)
                For I = 0 To Upper
                    Obj = Side(I).Clone()
                    Temp.Side(I) = CType(Obj, BoxPlotParmsHalfStructure)
                Next I
            End If
            Temp.SourceMedian = SourceMedian
            Temp.GroupStart = GroupStart
            Temp.N = N
            Temp.NumGroups = NumGroups
            Temp.NumGroupsActive = NumGroupsActive
            Temp.YMin = YMin
            Temp.YMax = YMax
            Temp.XMin = XMin
            Temp.XMax = XMax
            Temp.PercentileType = PercentileType
            Temp.Space = Space
            Return (Temp)
        End Function
    End Structure

    Partial Public Structure BoxPlotStructure
        Implements System.ICloneable

        ''' <summary>
        ''' Builds one string from the whole plot's state, with fields joined by
        ''' ReportSettings.cPasteMark in a fixed order. Whatever reads the string must consume the
        ''' fields in exactly this order. NumLines and NumOrder are written near the start, so a
        ''' reader knows how many Line and Order entries follow later.
        ''' </summary>
        Friend Function SerializeToString() As String
            Dim Temp As String
            Dim TempD As String
            Dim Ctr As Integer

            Ctr = 0
            TempD = ReportSettings.cPasteMark

            ' The first field has no leading delimiter, and nothing is appended after the last
            ' field, so the string has no trailing delimiter.
            Temp = Version.ToString
            Temp = Temp & TempD & NumFactors.ToString
            Temp = Temp & TempD & CInt(Formtype).ToString
            Temp = Temp & TempD & NumItems.ToString
            Temp = Temp & TempD & NumLines.ToString
            Temp = Temp & TempD & NumOrder.ToString
            Temp = Temp & TempD & NumSyms.ToString
            Temp = Temp & TempD & NumSymRefs.ToString
            ' The axes are written in the order 2, 3, 0, 1 rather than by index, and that order is
            ' part of the format.
            Temp = Temp & TempD & Axis(2).Serialize
            Temp = Temp & TempD & Axis(3).Serialize
            Temp = Temp & TempD & Axis(0).Serialize
            Temp = Temp & TempD & Axis(1).Serialize
            ' Settings for the two box sides are written in pairs, Side(0) then Side(1), with the
            ' Box's own Serialize output placed between the border lines and the fills.
            Temp = Temp & TempD & Box.Side(0).BorderLine.Serialize
            Temp = Temp & TempD & Box.Side(1).BorderLine.Serialize
            Temp = Temp & TempD & Box.Serialize
            Temp = Temp & TempD & Box.Side(0).BoxFill.Serialize
            Temp = Temp & TempD & Box.Side(1).BoxFill.Serialize
            Temp = Temp & TempD & GapGroup.ToString
            Temp = Temp & TempD & GapSubgroup.ToString
            Temp = Temp & TempD & GapAddedPlots.ToString
            Temp = Temp & TempD & OverlayAddedPlots.ToString
            ' DataLabel is written through its SerializeToString rather than a Serialize method.
            Temp = Temp & TempD & DataLabel.SerializeToString
            Temp = Temp & TempD & DataLabelPosition.ToString
            Temp = Temp & TempD & Box.Side(0).Crossbar.Serialize
            Temp = Temp & TempD & Box.Side(1).Crossbar.Serialize
            Temp = Temp & TempD & Box.Side(0).CrossbarTick.ToString
            Temp = Temp & TempD & Box.Side(1).CrossbarTick.ToString
            Temp = Temp & TempD & Box.Side(0).CrossbarPct.ToString
            Temp = Temp & TempD & Box.Side(1).CrossbarPct.ToString

            ' Lines are written from index 1 to NumLines, so Line(0) is never written. For
            ' example, NumLines = 3 writes Line(1), Line(2) and Line(3), and NumLines = 0 writes
            ' none.
            For Ctr = 1 To NumLines
                Temp = Temp & TempD & Line(Ctr).Serialize
            Next Ctr

            Temp = Temp & TempD & Box.Side(0).Whisker.Serialize
            Temp = Temp & TempD & Box.Side(1).Whisker.Serialize
            Temp = Temp & TempD & Box.Side(0).ConnectBetween.Serialize
            Temp = Temp & TempD & Box.Side(1).ConnectBetween.Serialize
            Temp = Temp & TempD & Box.Side(0).ConnectWithin.Serialize
            Temp = Temp & TempD & Box.Side(1).ConnectWithin.Serialize
            Temp = Temp & TempD & Box.ConnectBetween50.Serialize
            Temp = Temp & TempD & Box.ConnectWithin50.Serialize
            Temp = Temp & TempD & Box.ConnectBetweenMeans.Serialize
            Temp = Temp & TempD & Box.ConnectWithinMeans.Serialize
            ' Two entries from each of GridLine1 and GridLine2 come first, followed by the three
            ' Grid fields and the labels and legend.
            Temp = Temp & TempD & GridLine1(0).Serialize
            Temp = Temp & TempD & GridLine1(1).Serialize
            Temp = Temp & TempD & GridLine2(0).Serialize
            Temp = Temp & TempD & GridLine2(1).Serialize
            Temp = Temp & TempD & Grid75.Serialize
            Temp = Temp & TempD & Grid50.Serialize
            Temp = Temp & TempD & Grid25.Serialize
            Temp = Temp & TempD & Labs.Serialize
            Temp = Temp & TempD & Legend.Serialize
            ' LegendBP is written with ToDelimitedString, unlike the neighbouring Serialize calls.
            Temp = Temp & TempD & LegendBP.ToDelimitedString
            Temp = Temp & TempD & MedianLine.Serialize
            Temp = Temp & TempD & MedianSymbols.Serialize
            Temp = Temp & TempD & Meta.Serialize
            Dim ctr3 As Integer

            ' Before Order is written, each displayed sub-order value is copied back into Order at
            ' the position named by SubOrderIndexes. For example, SubOrderIndexes(0) = 4 and
            ' SubOrder(0) = 7 set Order(4) = 7. The loop runs from 0 through NumOrderDisplayed
            ' inclusive, so both arrays need NumOrderDisplayed + 1 elements.
            For ctr3 = 0 To NumOrderDisplayed
                Order(SubOrderIndexes(ctr3)) = SubOrder(ctr3)
            Next ctr3
            Dim ctr4 As Integer

            ' Unlike the Line loop, this one starts at 0, so NumOrder + 1 values are written. For
            ' example, NumOrder = 2 writes Order(0), Order(1) and Order(2).
            For ctr4 = 0 To NumOrder
                Temp = Temp & TempD & Order(ctr4).ToString
            Next ctr4

            Temp = Temp & TempD & PD.Serialize
            Temp = Temp & TempD & PTile.Serialize
            ' The outlier symbol groups follow the same Side(0)-then-Side(1) pairing, mild before
            ' severe.
            Temp = Temp & TempD & Box.Side(0).OutlierMildSymbols.Serialize
            Temp = Temp & TempD & Box.Side(1).OutlierMildSymbols.Serialize
            Temp = Temp & TempD & Box.Side(0).OutlierSevereSymbols.Serialize
            Temp = Temp & TempD & Box.Side(1).OutlierSevereSymbols.Serialize
            Temp = Temp & TempD & DotPlot.Serialize
            Temp = Temp & TempD & ExtraSymbols.Serialize
            Temp = Temp & TempD & Xfactor.ToString
            Temp = Temp & TempD & Yfactor.ToString
            Temp = Temp & TempD & Ex.Serialize
            ' Density is written member by member rather than through one Serialize call, so each
            ' Density member becomes a separate delimited field.
            Temp = Temp & TempD & Density.Version.ToString
            Temp = Temp & TempD & Density.Active.ToString
            Temp = Temp & TempD & Density.NumCalcPoints.ToString
            Temp = Temp & TempD & Density.IntWidthMethod.ToString
            Temp = Temp & TempD & Density.IntWidthPctRange.ToString
            Temp = Temp & TempD & Density.SmoothMethod.ToString
            Temp = Temp & TempD & Density.Shape.ToString
            Temp = Temp & TempD & Density.PercentWidth.ToString
            Temp = Temp & TempD & Density.ShowDensity.ToString
            Temp = Temp & TempD & Density.ShowFill.ToString
            Temp = Temp & TempD & Density.ShowBorder.ToString
            Temp = Temp & TempD & Density.Border.Serialize
            Temp = Temp & TempD & Density.Fill.Serialize
            ' The error-bar block starts with ErrBar.CurrentVersion rather than a Version field.
            Temp = Temp & TempD & ErrBar.CurrentVersion.ToString
            Temp = Temp & TempD & ErrBar.Active.ToString
            Temp = Temp & TempD & ErrBar.LineDirection.ToString
            ' Multiplier is appended without ToString, so the & operator converts it to text.
            Temp = Temp & TempD & ErrBar.Multiplier
            Temp = Temp & TempD & ErrBar.ErrorBarType.ToString
            Temp = Temp & TempD & ErrBar.PercentWidth.ToString
            Temp = Temp & TempD & ErrBar.CrossbarPercentWidth.ToString
            Temp = Temp & TempD & ErrBar.ShowBorder.ToString
            Temp = Temp & TempD & ErrBar.ShowCrossBar.ToString
            Temp = Temp & TempD & ErrBar.ShowErrorBar.ToString
            Temp = Temp & TempD & ErrBar.ShowFill.ToString
            Temp = Temp & TempD & ErrBar.ShowLine.ToString
            ' LineSource is converted with CInt, so it is stored as its integer value.
            Temp = Temp & TempD & CInt(ErrBar.LineSource).ToString
            Temp = Temp & TempD & ErrBar.ShowSymbol.ToString
            Temp = Temp & TempD & ErrBar.Border.Serialize
            Temp = Temp & TempD & ErrBar.Fill.Serialize
            Temp = Temp & TempD & ErrBar.Line.Serialize
            Temp = Temp & TempD & ErrBar.Sym.Serialize
            ' HP.Serialize sits inside the run of ErrBar fields, and the reader must expect it at
            ' exactly this place.
            Temp = Temp & TempD & HP.Serialize
            Temp = Temp & TempD & ErrBar.CenterType.ToString
            Temp = Temp & TempD & ErrBar.ShowRawSymbol.ToString
            Temp = Temp & TempD & ErrBar.JitterRawData.ToString
            Temp = Temp & TempD & ErrBar.RawDataPercentJitter.ToString
            Temp = Temp & TempD & ErrBar.RawSym.Serialize
            Temp = Temp & TempD & ErrBar.ErrorBarTypeMedian.ToString
            ' CILevel, PercentileLow and PercentileHigh are the last three fields and are also
            ' converted to text by & without ToString.
            Temp = Temp & TempD & ErrBar.CILevel
            Temp = Temp & TempD & ErrBar.PercentileLow
            Temp = Temp & TempD & ErrBar.PercentileHigh

            Return (Temp)
        End Function
    End Structure
End Module
End Namespace
