' Holds two partial structures of the ChartStructures module. LegendBPType.ToDelimitedString
' flattens a header and a fixed block of settings for each label into one string, using the
' delimiter from ReportSettings. LegendType holds the legend's layout, counts and label arrays,
' and its Clone builds an independent copy. Clone copies plain values directly, rebuilds the
' arrays and passes nested structures through their own Clone methods. The two structures share no
' state in the code here.
Namespace Charting
Partial Module ChartStructures

    Partial Public Structure LegendBPType
        Implements ICloneable

#Region " ToDelimitedString "
        ''' <summary>
        ''' The output has no field names, so the order of the appends is the format. The header has
        ''' five fields. Each label then adds 16 fields, so NumLab = 2 gives 5 + 3 × 16 = 53 fields,
        ''' joined by 52 delimiters.
        ''' </summary>
        Friend Function ToDelimitedString() As String
            ' The delimiter is read once and placed before every field except Version. The string
            ' therefore neither starts nor ends with a delimiter.
            Dim s1 As String = ReportSettings.Delimiter
            Dim s2 As String = Version.ToString
            s2 &= s1 & Active.ToString
            s2 &= s1 & DisplayAs.ToString
            s2 &= s1 & LabColorSource.ToString
            s2 &= s1 & NumLab.ToString

            ' The loop is inclusive, so it writes NumLab + 1 labels. NumLab = 0 still writes
            ' Lab(0), and a negative NumLab writes none. Lab must have an upper bound of at least
            ' NumLab, or indexing it throws.
            For x As Integer = 0 To NumLab
                With Lab(x)
                    ' TxT and Title go through SerializeToString rather than ToString, so each one
                    ' becomes a single appended piece.
                    s2 &= s1 & .TxT.SerializeToString()
                    s2 &= s1 & .Title.SerializeToString()
                    s2 &= s1 & .CustomFont.ToString
                    s2 &= s1 & .CustomLabel.ToString
                    s2 &= s1 & .CustomLayout.ToString
                    s2 &= s1 & .CustomSize.ToString
                    s2 &= s1 & .CustomTitle.ToString
                    s2 &= s1 & .Show.ToString
                    s2 &= s1 & .ShowByGroups.ToString
                    s2 &= s1 & .LabelOrder.ToString
                    ' CombiningText is appended as it is, with no ToString or other conversion.
                    s2 &= s1 & .CombiningText
                    s2 &= s1 & .ShowSymbols.ToString
                    s2 &= s1 & .SymbolSize.ToString
                    s2 &= s1 & .NewColumn.ToString
                    s2 &= s1 & .ShowVertSpace.ToString
                    s2 &= s1 & .VerticalSpace.ToString
                End With
            Next x

            Return s2
        End Function
#End Region

    End Structure

    <Serializable()> Partial Public Structure LegendType
        Implements ICloneable

        ''' <summary>
        ''' Dim inside a Structure declares public fields. Assigning a LegendType copies the scalar
        ''' fields, but the arrays are references that both copies would share. Clone exists to give
        ''' the copy arrays of its own.
        ''' </summary>
        Dim Version As Integer
        Dim Active As Integer
        Dim ActiveOnlyIfMultiGroups As Integer
        Dim EntryDirection As Integer
        Dim EntryOrder() As Integer
        Dim Fill As FillStructure
        Dim Frame As LineGroupsStructure
        Dim FrameAddEnds As LineAddEndsType
        Dim GLab() As LegendGroupType
        Dim GroupOrder() As Integer
        Dim GLabColorSource As Integer
        Dim GLabWidthSource As Integer
        Dim GLabTextSource As Integer
        Dim GLabSymDisplayType As Integer
        Dim GLabUseActualSymSize As Integer
        Dim GLabLineDisplayType As Integer
        Dim GLabLineSymSource As Integer
        Dim VertSpacingType As Integer
        Dim Height As Integer
        Dim Inside As Integer
        Dim Label As TextLineStructure
        Dim Label2 As TextLineStructure
        Dim Left As Integer
        Dim MarginInsideBetweenColumns As Integer
        Dim MarginInsideBetweenSymText As Integer
        Dim Margin() As Integer
        Dim MarginInside() As Integer
        Dim MarginBetweenRowSections As Integer
        Dim MaxTHeight As Single
        Dim MaxBoxHeight As Single
        Dim TWidthTitle As Single
        Dim THeightTitle As Single
        Dim NumGLab As Integer
        Dim NumGroups As Integer
        Dim NumSLab As Integer
        Dim NumTLab As Integer
        Dim NumVLab As Integer
        Dim NumColumns As Integer
        Dim NumEntryOrder As Integer
        Dim Order As Integer
        Dim Position As Integer
        Dim ShiftH As Integer
        Dim ShiftV As Integer
        Dim ShowGroups As Integer
        Dim ShowFrame As Integer
        Dim ShowFill As Integer
        Dim SLab() As LegendGroupType
        Dim SLabColorSource As Integer
        Dim SLabDisplayAsSquares As Integer
        Dim SLabUseActualSymSize As Integer
        Dim SpacingAfter As Integer
        Dim SpacingBefore As Integer
        Dim TLab() As LegendGroupType
        Dim TLabColorSource As Integer
        Dim TLabDisplayAsSquares As Integer
        Dim TLabUseActualSymSize As Integer
        Dim TLabWidthSource As Integer
        Dim Top As Integer
        Dim Transparency As Integer
        Dim VLab() As LegendGroupType
        Dim VLabColorSource As Integer
        Dim VLabWidthSource As Integer
        Dim Width As Integer
        Dim NumSections As Integer
        Dim SectionCount() As Integer
        Dim VertPosition As Integer
        Dim HortPosition As Integer
        Dim NumEntries As Integer
        Dim EntryId As Integer
        Dim Entry() As LegendEntryStructure
        Dim Orientation As Integer
        Dim ShowLegend As Integer
        Dim ShowGroupsInLegend As Boolean

#Region " Clone "
        ''' <summary>
        ''' Clone starts from a default New LegendType and sets every field by hand. A field added
        ''' to the structure but not copied here keeps its default value in the clone. The result is
        ''' returned as Object, so callers cast it back with CType.
        ''' </summary>
        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim var As New LegendType
            var.Version = Version
            var.Active = Active
            var.ActiveOnlyIfMultiGroups = ActiveOnlyIfMultiGroups
            var.EntryDirection = EntryDirection
            ' Clone on an Integer array gives a separate array with the same values. Changing the
            ' copy's EntryOrder then leaves this instance untouched. A Nothing array stays Nothing
            ' in the copy.
            If Not EntryOrder Is Nothing Then var.EntryOrder = CType(EntryOrder.Clone, Integer())
            var.Fill = CType(Fill.Clone, FillStructure)
            var.Frame = CType(Frame.Clone, LineGroupsStructure)
            var.FrameAddEnds = CType(FrameAddEnds.Clone, LineAddEndsType)

            ' Each array block below uses its own pair of counters: one holds the upper bound and
            ' the other is the loop index. The values are not used outside their block.
            Dim u, v, x, y, z, zz, zi, xx, xy, xz As Integer
            If Not GLab Is Nothing Then
                ' GetUpperBound(0) gives the last index. For four groups it returns 3, ReDim
                ' var.GLab(3) makes four slots, and the loop fills indexes 0 to 3. An empty array
                ' returns -1, so the copy is also empty rather than Nothing.
                u = GLab.GetUpperBound(0)
                ReDim var.GLab(u)
                For v = 0 To u
                    ' Each element goes through LegendGroupType's own Clone instead of plain
                    ' assignment. Plain assignment copies only the structure's fields, so any
                    ' arrays or objects inside an element would still be shared.
                    var.GLab(v) = CType(GLab(v).Clone, LegendGroupType)
                Next v
            End If
            If Not GroupOrder Is Nothing Then var.GroupOrder = CType(GroupOrder.Clone, Integer())
            var.GLabColorSource = GLabColorSource
            var.GLabWidthSource = GLabWidthSource
            var.GLabTextSource = GLabTextSource
            var.GLabSymDisplayType = GLabSymDisplayType
            var.GLabUseActualSymSize = GLabUseActualSymSize
            var.GLabLineDisplayType = GLabLineDisplayType
            var.GLabLineSymSource = GLabLineSymSource
            var.VertSpacingType = VertSpacingType
            var.Height = Height
            var.Inside = Inside
            ' Both text lines go through TextLineStructure.Clone, the same way Fill, Frame and
            ' FrameAddEnds do above.
            var.Label = CType(Label.Clone, TextLineStructure)
            var.Label2 = CType(Label2.Clone, TextLineStructure)
            var.Left = Left
            var.MarginInsideBetweenColumns = MarginInsideBetweenColumns
            var.MarginInsideBetweenSymText = MarginInsideBetweenSymText
            If Not Margin Is Nothing Then var.Margin = CType(Margin.Clone, Integer())
            If Not MarginInside Is Nothing Then var.MarginInside = CType(MarginInside.Clone, Integer())
            var.MarginBetweenRowSections = MarginBetweenRowSections
            var.MaxTHeight = MaxTHeight
            var.MaxBoxHeight = MaxBoxHeight
            var.TWidthTitle = TWidthTitle
            var.THeightTitle = THeightTitle
            var.NumGLab = NumGLab
            var.NumGroups = NumGroups
            var.NumSLab = NumSLab
            var.NumTLab = NumTLab
            var.NumVLab = NumVLab
            var.NumColumns = NumColumns
            var.NumEntryOrder = NumEntryOrder
            var.Order = Order
            var.Position = Position
            var.ShiftH = ShiftH
            var.ShiftV = ShiftV
            var.ShowGroups = ShowGroups
            var.ShowFrame = ShowFrame
            var.ShowFill = ShowFill
            ' SLab, TLab and VLab below follow the same pattern as GLab. The size comes from each
            ' array's upper bound, not from NumSLab, NumTLab or NumVLab, so the copy always
            ' matches the source array's length.
            If Not SLab Is Nothing Then
                x = SLab.GetUpperBound(0)
                ReDim var.SLab(x)
                For y = 0 To x
                    var.SLab(y) = CType(SLab(y).Clone, LegendGroupType)
                Next y
            End If
            var.SLabColorSource = SLabColorSource
            var.SLabDisplayAsSquares = SLabDisplayAsSquares
            var.SLabUseActualSymSize = SLabUseActualSymSize
            var.SpacingAfter = SpacingAfter
            var.SpacingBefore = SpacingBefore
            If Not TLab Is Nothing Then
                z = TLab.GetUpperBound(0)
                ReDim var.TLab(z)
                For zz = 0 To z
                    var.TLab(zz) = CType(TLab(zz).Clone, LegendGroupType)
                Next zz
            End If
            var.TLabColorSource = TLabColorSource
            var.TLabDisplayAsSquares = TLabDisplayAsSquares
            var.TLabUseActualSymSize = TLabUseActualSymSize
            var.TLabWidthSource = TLabWidthSource
            var.Top = Top
            var.Transparency = Transparency
            If Not VLab Is Nothing Then
                xx = VLab.GetUpperBound(0)
                ReDim var.VLab(xx)
                For xy = 0 To xx
                    var.VLab(xy) = CType(VLab(xy).Clone, LegendGroupType)
                Next xy
            End If
            var.VLabColorSource = VLabColorSource
            var.VLabWidthSource = VLabWidthSource
            var.Width = Width
            var.NumSections = NumSections
            ' SectionCount is copied like the other Integer arrays. NumSections is set separately
            ' and is not checked against the array's length.
            If Not SectionCount Is Nothing Then var.SectionCount = CType(SectionCount.Clone, Integer())
            var.VertPosition = VertPosition
            var.HortPosition = HortPosition
            var.NumEntries = NumEntries
            var.EntryId = EntryId
            ' Entry elements are cloned one by one through LegendEntryStructure.Clone. An empty
            ' array gives an empty copy, as with the label arrays.
            If Not Entry Is Nothing Then
                xz = Entry.GetUpperBound(0)
                ReDim var.Entry(xz)
                For zi = 0 To xz
                    var.Entry(zi) = CType(Entry(zi).Clone, LegendEntryStructure)
                Next zi
            End If
            var.Orientation = Orientation
            var.ShowLegend = ShowLegend
            var.ShowGroupsInLegend = ShowGroupsInLegend
            ' The structure is boxed when returned as Object. Because the copy's arrays are new,
            ' changing var through a cast result never alters the arrays of the instance that was
            ' cloned.
            Return var
        End Function
#End Region
    End Structure
End Module
End Namespace
