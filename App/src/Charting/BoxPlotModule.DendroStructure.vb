' Holds two serializable structures: one for dendrogram clustering data, one for the state of a
' dendrogram chart. Each implements ICloneable with a Clone that builds an independent copy.
' Scalars are assigned directly, and arrays of numbers or strings are duplicated with Array.Clone.
' Arrays of structures are rebuilt element by element through each element's own Clone. Array
' fields that are Nothing stay Nothing in the copy, and the metafile object is the only
' reference-type field passed across by plain assignment.
Imports System.Drawing.Imaging

Namespace Charting
    Partial Module BoxPlotModule
#Region "Dendro Data Structure"
        ''' <summary>
        ''' Serializable lets the whole structure, including its arrays and nested structures, go
        ''' through .NET runtime serialization as one value.
        ''' </summary>
        <Serializable()> _
        Public Structure DendroDataStructure
            Implements System.ICloneable
            Public NumRows, DistanceDirection, LinkType As Integer
            Public CutOff As Double
            Public FF(,) As Integer
            Public Dist() As Double
            Public nClust(), ClustId(), Clusters() As Integer
            Public RowNo(), RowInd() As Integer
            Public RowLabIn(), RowLabOut() As String
            Public D() As DendrogramTypes.DendroRowStructure

            ''' <summary>
            ''' Friend access on an interface implementation means code outside the assembly can
            ''' reach this only by casting the structure to ICloneable. It returns the copy boxed as
            ''' Object, so callers need CType back to DendroDataStructure.
            ''' </summary>
            Friend Function Clone() As Object Implements System.ICloneable.Clone
                ' A freshly declared structure starts with every array field Nothing and every
                ' number zero, so any source array skipped by the null checks below simply stays
                ' Nothing in the copy.
                Dim copy As DendroDataStructure
                copy.NumRows = NumRows
                copy.DistanceDirection = DistanceDirection
                copy.LinkType = LinkType
                copy.CutOff = CutOff
                If Not (FF Is Nothing) Then
                    ' Array.Clone keeps the two-dimensional shape and bounds, and because the
                    ' elements are Integer values the copy shares nothing with the source.
                    copy.FF = CType(FF.Clone, Integer(,))
                End If
                If Not (Dist Is Nothing) Then
                    copy.Dist = CType(Dist.Clone, Double())
                End If
                If Not (nClust Is Nothing) Then
                    copy.nClust = CType(nClust.Clone, Integer())
                End If
                If Not (ClustId Is Nothing) Then
                    copy.ClustId = CType(ClustId.Clone, Integer())
                End If
                If Not (Clusters Is Nothing) Then
                    copy.Clusters = CType(Clusters.Clone, Integer())
                End If
                If Not (RowNo Is Nothing) Then
                    copy.RowNo = CType(RowNo.Clone, Integer())
                End If
                If Not (RowInd Is Nothing) Then
                    copy.RowInd = CType(RowInd.Clone, Integer())
                End If
                ' String arrays are cloned shallowly, which is enough because .NET strings are
                ' immutable, so sharing the string instances cannot leak edits between copies.
                If Not (RowLabIn Is Nothing) Then
                    copy.RowLabIn = CType(RowLabIn.Clone, String())
                End If
                If Not (RowLabOut Is Nothing) Then
                    copy.RowLabOut = CType(RowLabOut.Clone, String())
                End If
                Dim i As Integer
                If Not (D Is Nothing) Then
                    Dim iMax As Integer
                    ' The copy is sized from the source's upper bound, so a five-element D (upper
                    ' bound 4) gives ReDim copy.D(4), which is again five slots.
                    iMax = D.GetUpperBound(0)
                    ReDim copy.D(iMax)
                    For i = 0 To iMax
                        ' Each row goes through its own Clone instead of being covered by one
                        ' Array.Clone of D. The CType unboxes the Object result back into the row
                        ' structure.
                        copy.D(i) = CType(D(i).Clone(), DendrogramTypes.DendroRowStructure)
                    Next i
                End If
                Return copy
            End Function
        End Structure

        <Serializable()> _
        Public Structure DendroStructure
            Implements System.ICloneable
            Public Version As Integer
            Public Axis() As ChartStructures.AxisParmsType
            Public Dendro As DendroParmsStructure
            Public DendroLimits As ChartStructures.DataLimitsDendroType
            Public ExtraLines() As ChartStructures.ExtraLineStructure
            Public ExtraLineAddEnds() As ChartStructures.LineAddEndsType
            Public ExtraSymbols As ChartStructures.SymbolGroupsStructure
            Public GridLine1(), GridLine2() As ChartStructures.Line1Type
            Public Line() As ChartStructures.ActiveLineStructure
            Public Labs As ChartStructures.TitlesStructure
            Public Legend As ChartStructures.LegendType
            Public LegendBP As ChartStructures.LegendBPType
            Public Meta As ChartStructures.MetaType
            Public MF As Metafile
            Public MFName As String
            Public NumExtraLines As Integer
            Public NumItems As Integer
            Public NumLines As Integer
            Public NumOrder As Integer
            Public NumSyms As Integer
            Public NumSymRefs As Integer
            'Order(i) = j: If active line i is plotted in step j
            '            (used to set NumOrder, NumSyms, NumSymRefs)
            Public Order() As Integer
            Public PlotData As ChartStructures.PlotDataType
            Public NumObjects As Integer
            Public ObjOrder() As Integer

            ''' <summary>
            ''' Same contract as the other Clone: reachable from outside the assembly only through
            ''' ICloneable, returning a boxed copy that callers must cast back to DendroStructure.
            ''' </summary>
            Friend Function Clone() As Object Implements System.ICloneable.Clone
                Dim copy As DendroStructure
                copy.Version = Version
                ' One loop counter serves all the per-array loops below. Each block declares its
                ' own iMax, so the bounds of one array never carry over to the next.
                Dim i As Integer
                If Not (Axis Is Nothing) Then
                    Dim iMax As Integer
                    iMax = Axis.GetUpperBound(0)
                    ReDim copy.Axis(iMax)
                    For i = 0 To iMax
                        copy.Axis(i) = CType(Axis(i).Clone(), ChartStructures.AxisParmsType)
                    Next i
                End If
                ' Single nested structures are copied through their own Clone and unboxed with
                ' CType, the same path used for array elements, rather than by plain assignment.
                copy.Dendro = CType(Dendro.Clone, DendroParmsStructure)
                copy.DendroLimits = CType(DendroLimits.Clone, ChartStructures.DataLimitsDendroType)
                If Not (ExtraLines Is Nothing) Then
                    Dim iMax As Integer
                    iMax = ExtraLines.GetUpperBound(0)
                    ReDim copy.ExtraLines(iMax)
                    For i = 0 To iMax
                        copy.ExtraLines(i) = CType(ExtraLines(i).Clone(), ChartStructures.ExtraLineStructure)
                    Next i
                End If
                If Not (ExtraLineAddEnds Is Nothing) Then
                    Dim iMax As Integer
                    iMax = ExtraLineAddEnds.GetUpperBound(0)
                    ReDim copy.ExtraLineAddEnds(iMax)
                    For i = 0 To iMax
                        copy.ExtraLineAddEnds(i) = CType(ExtraLineAddEnds(i).Clone(), ChartStructures.LineAddEndsType)
                    Next i
                End If
                copy.ExtraSymbols = CType(ExtraSymbols.Clone, ChartStructures.SymbolGroupsStructure)
                If Not (GridLine1 Is Nothing) Then
                    Dim iMax As Integer
                    iMax = GridLine1.GetUpperBound(0)
                    ReDim copy.GridLine1(iMax)
                    For i = 0 To iMax
                        copy.GridLine1(i) = CType(GridLine1(i).Clone(), ChartStructures.Line1Type)
                    Next i
                End If
                If Not (GridLine2 Is Nothing) Then
                    Dim iMax As Integer
                    iMax = GridLine2.GetUpperBound(0)
                    ReDim copy.GridLine2(iMax)
                    For i = 0 To iMax
                        copy.GridLine2(i) = CType(GridLine2(i).Clone(), ChartStructures.Line1Type)
                    Next i
                End If
                If Not (Line Is Nothing) Then
                    Dim iMax As Integer
                    iMax = Line.GetUpperBound(0)
                    ReDim copy.Line(iMax)
                    For i = 0 To iMax
                        copy.Line(i) = CType(Line(i).Clone(), ChartStructures.ActiveLineStructure)
                    Next i
                End If
                copy.Labs = CType(Labs.Clone, ChartStructures.TitlesStructure)
                copy.Legend = CType(Legend.Clone, ChartStructures.LegendType)
                copy.LegendBP = CType(LegendBP.Clone, ChartStructures.LegendBPType)
                copy.Meta = CType(Meta.Clone, ChartStructures.MetaType)
                ' Metafile is a class, so this copies only the reference: original and copy point
                ' at the same metafile, and disposing or replacing its contents through one
                ' affects the other.
                copy.MF = MF
                copy.MFName = MFName
                copy.NumExtraLines = NumExtraLines
                copy.NumItems = NumItems
                copy.NumLines = NumLines
                copy.NumOrder = NumOrder
                copy.NumSyms = NumSyms
                copy.NumSymRefs = NumSymRefs
                ' Order maps active line indexes to plotting steps as Integer values, so
                ' Array.Clone gives the copy a fully separate array. Editing the copy's order
                ' cannot change the original's.
                If Not (Order Is Nothing) Then
                    copy.Order = CType(Order.Clone, Integer())
                End If
                copy.PlotData = CType(PlotData.Clone, ChartStructures.PlotDataType)
                copy.NumObjects = NumObjects
                If Not (ObjOrder Is Nothing) Then
                    copy.ObjOrder = CType(ObjOrder.Clone, Integer())
                End If
                ' Returning the structure as Object boxes it. Every field was already filled in
                ' above, so the boxed value is the finished copy.
                Return copy
            End Function
        End Structure
#End Region

    End Module
End Namespace
