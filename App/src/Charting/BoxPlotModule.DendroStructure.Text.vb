' Converts a dendrogram chart's settings to and from one delimited text record, and makes deep
' copies of a box plot's settings. LoadFromText splits the text on ReportSettings.ChDel, resets
' the axes, grid lines, legend, titles, plot data and meta parts, and then reads the fields
' strictly in order with a running index. Serialize writes the same fields in the same order, so a
' field added to one must be added at the same position in the other. The counts NumLines and
' NumOrder, read early, decide how many Line and Order fields follow. Clone builds a new
' BoxPlotStructure and clones each member and each array element, so the copy shares no arrays
' with the source.
Imports BRAVATRO.Enums

Namespace Charting
Partial Module BoxPlotModule

    Partial Structure DendroStructure
        Implements ICloneable
        '''<summary>Load the current arrays from a string.</summary>
        Friend Sub LoadFromText(ByVal SD2 As String)
            ' b receives the split fields, Ptr is the field count returned by the parser, and J is
            ' a running index that is advanced before each read.
            Dim b() As String
            Dim Ptr, I, J As Integer
            Dim V(0) As String

            ' b starts as a one-element array holding a table string before ParseFields fills it
            ' from SD2.
            V(0) = StringTable2.GetText(2624)
            b = V
            Ptr = LineParser.ParseFields(SD2, ReportSettings.ChDel, b)
            ' Ten or fewer fields means the text cannot even hold the header counts, so the
            ' structure falls back to defaults and nothing else is read.
            If Ptr <= 10 Then
                ' Error occured
                Call SetDefaults()
                Exit Sub
            End If
            ' J is incremented before every read, so the first field consumed is b(1) and b(0) is
            ' never read here.
            J = 0

            ' These parts are reset before parsing, so any part not overwritten below keeps its
            ' freshly initialized state rather than values from an earlier load.
            Call ChartHelpers.InitializeAxes(3, Axis)
            ReDim GridLine1(1)
            ReDim GridLine2(1)
            Call Legend.Initialize()
            Call Labs.Initialize()
            Call PlotData.Initialize()
            Call Meta.Initialize()

            J = J + 1 : Version = CInt(ColorConversion.ToDouble2(b(J)))
            J = J + 1 : NumItems = CInt(ColorConversion.ToDouble2(b(J)))
            J = J + 1 : NumLines = CInt(ColorConversion.ToDouble2(b(J)))
            J = J + 1 : NumOrder = CInt(ColorConversion.ToDouble2(b(J)))
            ' The record holds 40 + NumLines + NumOrder fields after b(0), and the last one read
            ' is at that index. For example, NumLines = 5 and NumOrder = 3 puts the last read at
            ' b(48), so an upper bound below 48 resets to defaults instead of running past the
            ' array.
            If b.GetUpperBound(0) < 40L + NumLines + NumOrder Then
                ' Text is missing fields
                Call SetDefaults()
                Exit Sub
            End If
            ' NumSyms and NumSymRefs are read after the bound check because they do not change how
            ' many fields follow.
            J = J + 1 : NumSyms = CInt(ColorConversion.ToDouble2(b(J)))
            J = J + 1 : NumSymRefs = CInt(ColorConversion.ToDouble2(b(J)))
            ' The axes are stored in the order 2, 3, 0, 1, and Serialize writes them in the same
            ' order.
            J = J + 1 : Axis(2).ParseFromString(b(J))
            J = J + 1 : Axis(3).ParseFromString(b(J))
            J = J + 1 : Axis(0).ParseFromString(b(J))
            J = J + 1 : Axis(1).ParseFromString(b(J))
            ' DistanceDirection sits in the header block, apart from the other Dendro fields, and
            ' Serialize places it at the same position.
            J = J + 1 : Dendro.DistanceDirection = CInt(ColorConversion.ToDouble2(b(J)))
            ' Line is sized to NumLines and filled from index 1, so Line(0) stays at its default
            ' value.
            ReDim Line(NumLines)
            For I = 1 To NumLines
                J = J + 1 : Line(I).ParseFromString(b(J))
            Next I
            J = J + 1 : GridLine1(0).Parse(b(J))
            J = J + 1 : GridLine1(1).Parse(b(J))
            J = J + 1 : GridLine2(0).Parse(b(J))
            J = J + 1 : GridLine2(1).Parse(b(J))
            ' One field carries all four titles, and ParseFourTitles splits it internally.
            J = J + 1 : Labs.ParseFourTitles(b(J))
            I = 3 : J = J + 1 : Legend.Initialize(I, b(J), 17)
            J = J + 1 : LegendBP.Parse(b(J))
            J = J + 1 : Meta.Parse(b(J))
            ' Order runs from 0 to NumOrder inclusive, so there are NumOrder + 1 order fields.
            ' That is why the bound check adds NumOrder to 40 rather than to 39.
            ReDim Order(NumOrder)
            For I = 0 To NumOrder
                J = J + 1 : Order(I) = CInt(ColorConversion.ToDouble2(b(J)))
            Next I
            J = J + 1 : PlotData.ParseText(b(J))
            J = J + 1 : ExtraSymbols.Deserialize(b(J))

            ' The limits block begins with its own Version field, separate from the structure's
            ' Version read at the start.
            J = J + 1 : DendroLimits.Version = CInt(ColorConversion.ToDouble2(b(J)))
            J = J + 1 : DendroLimits.Cutoff = CDbl(ColorConversion.ToDouble2(b(J)))
            J = J + 1 : DendroLimits.LinkType = CInt(ColorConversion.ToDouble2(b(J)))
            J = J + 1 : DendroLimits.NumRows = CInt(ColorConversion.ToDouble2(b(J)))

            J = J + 1 : Dendro.Version = CInt(ColorConversion.ToDouble2(b(J)))
            J = J + 1 : Dendro.Active = CInt(ColorConversion.ToDouble2(b(J)))
            J = J + 1 : Dendro.LineDirection = CInt(ColorConversion.ToDouble2(b(J)))
            J = J + 1 : Dendro.ShowClusterFill = CInt(ColorConversion.ToDouble2(b(J)))
            J = J + 1 : Dendro.ShowClusterLine = CInt(ColorConversion.ToDouble2(b(J)))
            J = J + 1 : Dendro.ShowNonClusterFill = CInt(ColorConversion.ToDouble2(b(J)))
            J = J + 1 : Dendro.ShowNonClusterLine = CInt(ColorConversion.ToDouble2(b(J)))
            ' The stored integer is cast straight to the _ParentCustom enum, and Serialize writes
            ' it back through CInt.
            J = J + 1 : Dendro.LineSource = CType(CInt(ColorConversion.ToDouble2(b(J))), _ParentCustom)
            J = J + 1 : Dendro.ClusterFill.ParseText(b(J))
            J = J + 1 : Dendro.ClusterLine.Parse(b(J))
            J = J + 1 : Dendro.NonClusterLine.Parse(b(J))
            J = J + 1 : Dendro.NonClusterLineAddEnds.Deserialize(b(J))
            J = J + 1 : Dendro.NonClusterFill.Parse(b(J))

            ' This is the last field, at index 40 + NumLines + NumOrder, which is the index the
            ' bound check guarantees exists.
            J = J + 1 : Dendro.NonClusterTransparency = CInt(ColorConversion.ToDouble2(b(J)))
        End Sub

        '''<summary>Convert current arrays into a string.</summary>
        Friend Function Serialize() As String
            Dim Ptr, I As Integer
            Dim d, ST As String

            Ptr = 0

            ' Fields are joined with ChDel (PlotData's own text uses ChDel2), the same delimiter LoadFromText splits on. Version goes
            ' first, and the field order is fixed by LoadFromText.
            d = ReportSettings.ChDel
            ' Version goes first, and the field count follows the same 40 + NumLines + NumOrder
            ' layout that LoadFromText checks, counted from the first field.
            ST = Version.ToString
            ST = ST & d & NumItems.ToString
            ST = ST & d & NumLines.ToString
            ST = ST & d & NumOrder.ToString
            ST = ST & d & NumSyms.ToString
            ST = ST & d & NumSymRefs.ToString
            ST = ST & d & Axis(2).Serialize
            ST = ST & d & Axis(3).Serialize
            ST = ST & d & Axis(0).Serialize
            ST = ST & d & Axis(1).Serialize
            ST = ST & d & Dendro.DistanceDirection.ToString
            ' Line must be allocated through index NumLines and Order through index NumOrder
            ' before this runs, or these loops index past the arrays.
            For I = 1 To NumLines
                ST = ST & d & Line(I).Serialize
            Next I
            ST = ST & d & GridLine1(0).Serialize
            ST = ST & d & GridLine1(1).Serialize
            ST = ST & d & GridLine2(0).Serialize
            ST = ST & d & GridLine2(1).Serialize
            ST = ST & d & Labs.Serialize
            ' Legend.Serialize must produce the single field that Legend.Initialize consumes on
            ' load, so the field positions stay aligned.
            ST = ST & d & Legend.Serialize
            ST = ST & d & LegendBP.ToDelimitedString
            ST = ST & d & Meta.Serialize
            For I = 0 To NumOrder
                ST = ST & d & Order(I).ToString
            Next I
            ' PlotData's text is one field here; it holds its own inner delimiter, so it does not
            ' break the split on ChDel.
            ST = ST & d & PlotData.Serialize
            ST = ST & d & ExtraSymbols.Serialize

            ' The values are written in the order LoadFromText reads them: the limits version,
            ' then cutoff, link type and row count.
            ST = ST & d & DendroLimits.Version.ToString
            ST = ST & d & DendroLimits.Cutoff.ToString
            ST = ST & d & DendroLimits.LinkType.ToString
            ST = ST & d & DendroLimits.NumRows.ToString

            ST = ST & d & Dendro.Version.ToString
            ST = ST & d & Dendro.Active.ToString
            ST = ST & d & Dendro.LineDirection.ToString
            ST = ST & d & Dendro.ShowClusterFill.ToString
            ST = ST & d & Dendro.ShowClusterLine.ToString
            ST = ST & d & Dendro.ShowNonClusterFill.ToString
            ST = ST & d & Dendro.ShowNonClusterLine.ToString
            ' The enum is written as its integer value so that LoadFromText can read it back with
            ' CInt.
            ST = ST & d & CInt(Dendro.LineSource).ToString
            ST = ST & d & Dendro.ClusterFill.Serialize
            ST = ST & d & Dendro.ClusterLine.Serialize
            ST = ST & d & Dendro.NonClusterLine.Serialize
            ST = ST & d & Dendro.NonClusterLineAddEnds.Serialize
            ST = ST & d & Dendro.NonClusterFill.Serialize

            ST = ST & d & Dendro.NonClusterTransparency.ToString
            Return ST
        End Function
    End Structure

    <Serializable()> _
    Partial Structure BoxPlotStructure
        Implements ICloneable
        ''' <summary>
        ''' Version records the layout version of this plot's stored settings.
        ''' </summary>
        Dim Version As Integer             'Version number of this type of plot stired
        Dim Axis() As AxisParmsType
        Dim BD As BoxDataType
        Dim Box As BoxPlotParmsStructure
        Dim Density As DensityParmsStructure
        Dim DotPlot As SymbolGroupsStructure
        Dim ErrBar As ErrorBarStructure
        Dim Ex As DataLimitsType
        Dim ExtraLines() As ExtraLineStructure
        Dim ExtraLineAddEnds() As LineAddEndsType
        Dim ExtraSymbols As SymbolGroupsStructure
        Dim Formtype As _FormType
        Dim GapGroup As Integer
        Dim GapSubgroup As Integer
        Dim GapAddedPlots As Integer
        Dim GridLine1() As Line1Type
        Dim GridLine2() As Line1Type
        Dim Grid75 As GridParmsType
        Dim Grid50 As GridParmsType
        Dim Grid25 As GridParmsType
        Dim HP As HistoParmsType
        Dim Line() As ActiveLineStructure
        Dim Labs As TitlesStructure
        Dim Legend As LegendType
        Dim LegendBP As LegendBPType
        Dim MedianLine As LineType
        Dim MedianSymbols As SymbolGroupsStructure
        Dim Meta As MetaType
        ''' <summary>
        ''' The metafile is shared, not duplicated, when the structure is cloned.
        ''' </summary>
        Dim MF As System.Drawing.Imaging.Metafile
        Dim MFName As String        'Name of original metafile
        Dim NumExtraLines As Integer
        Dim NumFactors As Integer  'Number of X factors
        Dim NumItems As Integer    'Number of data values
        Dim NumLines As Integer    'Number of X labels on output
        Dim NumOrder As Integer    'Number of ordering indicies
        Dim NumOrderDisplayed As Integer 'Number of Ordering indicies displayed
        Dim NumSyms As Integer     'Number of SymbolStructures
        Dim NumSymRefs As Integer 'Number of lines referencing S
        Dim OverlayAddedPlots As Integer
        ''' <summary>
        ''' Order holds the sorting indices, with NumOrder giving its count.
        ''' </summary>
        Dim Order() As Integer     'Order for sorting
        Dim PD As PlotDataType
        Dim PTile As PTileStructure 'Contains relative and cumulative %'s
        Dim DataLabel As TextLineStructure    'Text and Justification of data label input
        Dim DataLabelPosition As Integer  '0=No labels, 1=All, 2=nonduplicated coordinates
        'These are for a general plot object plotting system
        Dim SubOrder() As Integer     'Suborder indexes and trace indexes
        Dim SubOrderIndexes() As Integer
        Dim NumObjects As Integer     'Number of data VBects x subOrderndexes
        Dim ObjOrder() As Integer     'Final indexes of subordered data
        Dim Xfactor, Yfactor As Double 'XY product of length of trace indexes

        Dim PlotType As BarChartRenderer.PlotKind
        '''<summary>Output plot title.</summary>
        Dim PlotTitle As String
        Dim ProcDataInputType As _ProcDataInputType    'This tells how this plot was specified

        '''<summary>Creates a deep copy of this structure.</summary>
        Friend Function Clone() As Object Implements ICloneable.Clone
            ' NewMe starts with default members, so any array that is Nothing in the source is
            ' left Nothing in the copy.
            Dim NewMe As New BoxPlotStructure

            NewMe.Version = Version
            Dim C, A, I, k, J, L, M, N, P, Q As Integer
            ' Each array is resized to the source's upper bound and each element is cloned one by
            ' one, so changing an element in the copy does not change the source.
            If Not Axis Is Nothing Then
                C = Axis.GetUpperBound(0)
                ReDim NewMe.Axis(C)
                For A = 0 To C
                    NewMe.Axis(A) = CType(Axis(A).Clone, AxisParmsType)
                Next A
            End If
            ' Each structured member is copied through its own Clone, and CType restores its type
            ' from the Object that Clone returns.
            NewMe.BD = CType(BD.Clone, BoxDataType)
            NewMe.Box = CType(Box.Clone, BoxPlotParmsStructure)
            NewMe.Density = CType(Density.Clone, DensityParmsStructure)
            NewMe.DotPlot = CType(DotPlot.Clone, SymbolGroupsStructure)
            NewMe.ErrBar = CType(ErrBar.Clone, ErrorBarStructure)
            NewMe.Ex = CType(Ex.Clone, DataLimitsType)
            If Not ExtraLines Is Nothing Then
                I = ExtraLines.GetUpperBound(0)
                ReDim NewMe.ExtraLines(I)
                For k = 0 To I
                    NewMe.ExtraLines(k) = CType(ExtraLines(k).Clone, ExtraLineStructure)
                Next k
            End If
            If Not ExtraLineAddEnds Is Nothing Then
                L = ExtraLineAddEnds.GetUpperBound(0)
                ReDim NewMe.ExtraLineAddEnds(L)
                For M = 0 To L
                    NewMe.ExtraLineAddEnds(M) = CType(ExtraLineAddEnds(M).Clone, LineAddEndsType)
                Next M
            End If
            NewMe.ExtraSymbols = CType(ExtraSymbols.Clone, SymbolGroupsStructure)
            NewMe.Formtype = Formtype
            NewMe.GapGroup = GapGroup
            NewMe.GapSubgroup = GapSubgroup
            NewMe.GapAddedPlots = GapAddedPlots
            If Not GridLine1 Is Nothing Then
                N = GridLine1.GetUpperBound(0)
                ReDim NewMe.GridLine1(N)
                For J = 0 To N
                    NewMe.GridLine1(J) = CType(GridLine1(J).Clone, Line1Type)
                Next J
            End If
            If Not GridLine2 Is Nothing Then
                P = GridLine2.GetUpperBound(0)
                ReDim NewMe.GridLine2(P)
                For J = 0 To P
                    NewMe.GridLine2(J) = CType(GridLine2(J).Clone, Line1Type)
                Next J
            End If
            NewMe.Grid75 = CType(Grid75.Clone, GridParmsType)
            NewMe.Grid50 = CType(Grid50.Clone, GridParmsType)
            NewMe.Grid25 = CType(Grid25.Clone, GridParmsType)
            NewMe.HP = CType(HP.Clone, HistoParmsType)
            If Not Line Is Nothing Then
                Q = Line.GetUpperBound(0)
                ReDim NewMe.Line(Q)
                For J = 0 To Q
                    NewMe.Line(J) = CType(Line(J).Clone, ActiveLineStructure)
                Next J
            End If
            NewMe.Labs = CType(Labs.Clone, TitlesStructure)
            NewMe.Legend = CType(Legend.Clone, LegendType)
            NewMe.LegendBP = CType(LegendBP.Clone, LegendBPType)
            NewMe.MedianLine = CType(MedianLine.Clone, LineType)
            NewMe.MedianSymbols = CType(MedianSymbols.Clone, SymbolGroupsStructure)
            NewMe.Meta = CType(Meta.Clone, MetaType)
            ' MF is a Metafile reference, so both structures point to the same metafile object
            ' after the assignment. Disposing it through one structure affects the other.
            NewMe.MF = MF
            NewMe.MFName = MFName
            NewMe.NumExtraLines = NumExtraLines
            NewMe.NumFactors = NumFactors
            NewMe.NumItems = NumItems
            NewMe.NumLines = NumLines
            NewMe.NumOrder = NumOrder
            NewMe.NumOrderDisplayed = NumOrderDisplayed
            NewMe.NumSyms = NumSyms
            NewMe.NumSymRefs = NumSymRefs
            NewMe.OverlayAddedPlots = OverlayAddedPlots
            ' Array.Clone copies the Integer values into a new array, so the copy gets its own
            ' independent order indices.
            If Not Order Is Nothing Then
                NewMe.Order = CType(Order.Clone, Integer())
            End If
            NewMe.PD = CType(PD.Clone, PlotDataType)
            NewMe.PTile = CType(PTile.Clone, PTileStructure)
            NewMe.DataLabel = CType(DataLabel.Clone, TextLineStructure)
            NewMe.DataLabelPosition = DataLabelPosition
            ' SubOrder, SubOrderIndexes and ObjOrder are copied the same way as Order, and each
            ' stays Nothing when the source array is Nothing.
            If Not SubOrder Is Nothing Then
                NewMe.SubOrder = CType(SubOrder.Clone, Integer())
            End If
            If Not SubOrderIndexes Is Nothing Then
                NewMe.SubOrderIndexes = CType(SubOrderIndexes.Clone, Integer())
            End If
            NewMe.NumObjects = NumObjects
            If Not ObjOrder Is Nothing Then
                NewMe.ObjOrder = CType(ObjOrder.Clone, Integer())
            End If
            ' The remaining members are numbers, enums or strings, so plain assignment gives the
            ' copy values that are independent of the source.
            NewMe.Xfactor = Xfactor
            NewMe.Yfactor = Yfactor
            NewMe.PlotType = PlotType
            NewMe.PlotTitle = PlotTitle
            NewMe.ProcDataInputType = ProcDataInputType

            Return NewMe
        End Function

    End Structure
End Module
End Namespace
