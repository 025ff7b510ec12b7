' Turns a chart legend's settings into one divider-separated string, and deep-copies a pie-label
' legend structure. ToKeyString writes scalar settings first, then four label collections (group,
' text, value and symbol labels). Each collection writes its count and shared settings, then one
' fixed run of fields per entry. Serialize, ToSerializedString and assignOutputString return that
' same string. LegendPieLabelType.Clone copies plain fields directly and gives every array and
' nested setting its own copy through Clone calls.
Namespace Charting
Partial Module ChartStructures

    Partial Public Structure LegendType
        Implements ICloneable

        ''' <summary>
        ''' Builds the string by appending each value with Tolerances.SettingDivider in front of it.
        ''' Only Version, the first value, has no divider before it. With Version 3, Active True and
        ''' ActiveOnlyIfMultiGroups False, the string begins "3", divider, "True", divider, "False".
        ''' Position is all that marks a field, so adding, removing or reordering any line changes
        ''' how every later value is read back.
        ''' </summary>
        Friend Function ToKeyString() As String
            Dim sdiv As String = Tolerances.SettingDivider
            Dim s As String = Version.ToString
            s &= sdiv & Active.ToString
            s &= sdiv & ActiveOnlyIfMultiGroups.ToString
            s &= sdiv & EntryDirection.ToString
            s &= sdiv & NumEntryOrder.ToString
            ' The loop runs 0 To NumEntryOrder inclusive, so the count is an upper bound.
            ' NumEntryOrder = 2 writes EntryOrder(0), (1) and (2), and -1 writes none. EntryOrder
            ' must hold at least NumEntryOrder + 1 elements or the indexing throws. The count is
            ' written just before the loop so a reader knows how many values follow.
            For i As Integer = 0 To NumEntryOrder
                s &= sdiv & EntryOrder(i).ToString
            Next
            ' Nested settings supply their own text here, through Serialize for fill and frame and
            ' through SerializeToString for labels. That text is embedded as one field.
            s &= sdiv & Fill.Serialize
            s &= sdiv & Frame.Serialize
            s &= sdiv & FrameAddEnds.Serialize
            s &= sdiv & Height.ToString
            s &= sdiv & Inside.ToString
            s &= sdiv & Label.SerializeToString
            s &= sdiv & Label2.SerializeToString
            s &= sdiv & MarginInsideBetweenColumns.ToString
            s &= sdiv & MarginInsideBetweenSymText.ToString
            ' MarginInside is written as index 3, then 0, 1 and 2. A reader has to take the four
            ' values in this same order to put each back in its slot.
            s &= sdiv & MarginInside(3).ToString
            s &= sdiv & MarginInside(0).ToString
            s &= sdiv & MarginInside(1).ToString
            s &= sdiv & MarginInside(2).ToString
            ' Margin uses the same 3, 0, 1, 2 order as MarginInside.
            s &= sdiv & Margin(3).ToString
            s &= sdiv & Margin(0).ToString
            s &= sdiv & Margin(1).ToString
            s &= sdiv & Margin(2).ToString
            s &= sdiv & MarginBetweenRowSections.ToString
            s &= sdiv & NumGroups.ToString
            s &= sdiv & NumColumns.ToString
            s &= sdiv & Order.ToString
            s &= sdiv & Position.ToString
            s &= sdiv & ShiftH.ToString
            s &= sdiv & ShiftV.ToString
            s &= sdiv & ShowFrame.ToString
            s &= sdiv & ShowFill.ToString
            s &= sdiv & ShowGroups.ToString
            s &= sdiv & SpacingAfter.ToString
            s &= sdiv & SpacingBefore.ToString
            s &= sdiv & Transparency.ToString
            s &= sdiv & Width.ToString

            ' In the group-label block, GLabColorSource comes before the count NumGLab. In the
            ' text, value and symbol blocks, the count comes first. Each reader must follow its
            ' block's own order.
            s &= sdiv & GLabColorSource.ToString
            s &= sdiv & NumGLab.ToString
            s &= sdiv & GLabTextSource.ToString
            s &= sdiv & GLabSymDisplayType.ToString
            s &= sdiv & GLabUseActualSymSize.ToString
            s &= sdiv & VertSpacingType.ToString
            ' Runs NumGLab + 1 times. GLab and GroupOrder must each have at least that many
            ' elements.
            For i As Integer = 0 To NumGLab
                With GLab(i)
                    s &= sdiv & .TxT.SerializeToString
                    s &= sdiv & .Title.SerializeToString
                    s &= sdiv & .CustomFont.ToString
                    s &= sdiv & .CustomLabel.ToString
                    s &= sdiv & .CustomLayout.ToString
                    s &= sdiv & .CustomTitle.ToString
                    s &= sdiv & .CustomSize.ToString
                    s &= sdiv & .Show.ToString
                    s &= sdiv & .SymbolSize.ToString
                    s &= sdiv & .NewColumn.ToString
                    s &= sdiv & .ShowVertSpace.ToString
                    s &= sdiv & .VerticalSpace.ToString
                End With
                ' GroupOrder(i) is written inside the group-label loop, right after that label's
                ' fields, not as a separate list.
                s &= sdiv & GroupOrder(i).ToString
            Next
            ' Text-label block: count, four shared settings, then 18 values for each of TLab(0)
            ' through TLab(NumTLab).
            s &= sdiv & NumTLab.ToString
            s &= sdiv & TLabColorSource.ToString
            s &= sdiv & TLabDisplayAsSquares.ToString
            s &= sdiv & TLabUseActualSymSize.ToString
            s &= sdiv & TLabWidthSource.ToString
            For i As Integer = 0 To NumTLab
                With TLab(i)
                    s &= sdiv & .TxT.SerializeToString
                    s &= sdiv & .Title.SerializeToString
                    s &= sdiv & .CustomFont.ToString
                    s &= sdiv & .CustomLayout.ToString
                    s &= sdiv & .CustomTitle.ToString
                    s &= sdiv & .CustomLength.ToString
                    s &= sdiv & .CustomWidth.ToString
                    s &= sdiv & .Length.ToString
                    s &= sdiv & .Show.ToString
                    s &= sdiv & .ShowByGroups.ToString
                    s &= sdiv & .LabelOrder.ToString
                    ' CombiningText is appended as it is, with no ToString. Any divider inside it
                    ' would add fields for a reader that splits on the divider.
                    s &= sdiv & .CombiningText
                    s &= sdiv & .ShowSymbols.ToString
                    s &= sdiv & .Width.ToString
                    s &= sdiv & .SymbolSize.ToString
                    s &= sdiv & .NewColumn.ToString
                    s &= sdiv & .ShowVertSpace.ToString
                    s &= sdiv & .VerticalSpace.ToString
                End With
            Next
            ' Value-label block: count, two shared settings, then 14 values for each of VLab(0)
            ' through VLab(NumVLab).
            s &= sdiv & NumVLab.ToString
            s &= sdiv & VLabColorSource.ToString
            s &= sdiv & VLabWidthSource.ToString
            For i As Integer = 0 To NumVLab
                With VLab(i)
                    s &= sdiv & .TxT.SerializeToString
                    s &= sdiv & .Title.SerializeToString
                    s &= sdiv & .CustomFont.ToString
                    s &= sdiv & .CustomLayout.ToString
                    s &= sdiv & .CustomTitle.ToString
                    s &= sdiv & .CustomLength.ToString
                    s &= sdiv & .CustomWidth.ToString
                    s &= sdiv & .Length.ToString
                    s &= sdiv & .Show.ToString
                    s &= sdiv & .Width.ToString
                    ' RefLineLabel is appended as raw text, like CombiningText in the text-label
                    ' loop.
                    s &= sdiv & .RefLineLabel
                    s &= sdiv & .NewColumn.ToString
                    s &= sdiv & .ShowVertSpace.ToString
                    s &= sdiv & .VerticalSpace.ToString
                End With
            Next
            ' Symbol-label block: count, three shared settings, then 11 values for each of SLab(0)
            ' through SLab(NumSLab). It is the last block in the string.
            s &= sdiv & NumSLab.ToString
            s &= sdiv & SLabColorSource.ToString
            s &= sdiv & SLabDisplayAsSquares.ToString
            s &= sdiv & SLabUseActualSymSize.ToString
            For i As Integer = 0 To NumSLab
                With SLab(i)
                    s &= sdiv & .TxT.SerializeToString
                    s &= sdiv & .Title.SerializeToString
                    s &= sdiv & .CustomFont.ToString
                    s &= sdiv & .CustomLayout.ToString
                    s &= sdiv & .CustomTitle.ToString
                    s &= sdiv & .CustomSize.ToString
                    s &= sdiv & .Show.ToString
                    s &= sdiv & .SymbolSize.ToString
                    s &= sdiv & .NewColumn.ToString
                    s &= sdiv & .ShowVertSpace.ToString
                    s &= sdiv & .VerticalSpace.ToString
                End With
            Next
            ' The string ends with the last symbol label's VerticalSpace, with no trailing
            ' divider.
            Return s
        End Function

        ''' <summary>
        ''' Serialize, ToSerializedString and assignOutputString are the names the callers use for
        ''' ToKeyString, which writes the fields in the order Initialize reads them.
        ''' </summary>
        Friend Function Serialize() As String
            Return ToKeyString()
        End Function

        Friend Function ToSerializedString() As String
            Return ToKeyString()
        End Function

        Friend Function assignOutputString() As String
            Return ToKeyString()
        End Function

    End Structure

    <Serializable()>
    Partial Public Structure LegendPieLabelType
        Implements ICloneable

        ''' <summary>
        ''' Left and Top are Integers, while the size fields after MaxTHeight are Singles. Clone
        ''' copies all of them directly.
        ''' </summary>
        Public Left As Integer
        Public MaxTHeight As Single          'max symbol height of a text line
        Public MaxBoxHeight As Single
        Public TWidthTitle As Single
        Public THeightTitle As Single
        Public Top As Integer

        ''' <summary>
        ''' Clone copies NumSections and SectionCount separately, so SectionCount can be Nothing in
        ''' the copy when it is Nothing in the source.
        ''' </summary>
        Public NumSections As Integer
        Public SectionCount() As Integer
        Public VertPosition As Integer
        Public HortPosition As Integer
        Public NumEntries As Integer
        Public EntryId As Integer
        Public Entry() As LegendEntryStructure   '07/09/03
        Public Orientation As Integer            '07/10/03
        Public ShowLegend As Integer

        ''' <summary>
        ''' Starts from a new default structure and copies each field by name. A field not named
        ''' here keeps its default in the copy. The copy is returned as Object.
        ''' </summary>
        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim tLegend As New LegendPieLabelType 'inst. a local structure

            tLegend.Version = Version
            tLegend.Active = Active
            tLegend.ActiveOnlyIfMultiGroups = ActiveOnlyIfMultiGroups
            tLegend.EntryDirection = EntryDirection
            ' An array that is Nothing in the source stays Nothing in the copy. Array.Clone makes
            ' a new array of the same length, so later edits to the copy's elements leave the
            ' source unchanged.
            If EntryOrder IsNot Nothing Then
                tLegend.EntryOrder = EntryOrder.Clone
            End If
            tLegend.Fill = Fill.Clone
            tLegend.Frame = Frame.Clone
            tLegend.FrameAddEnds = FrameAddEnds.Clone
            ' iUb and i are reused for each label and entry array below.
            Dim iUb, i As Integer
            If GLab IsNot Nothing Then
                ' GetUpperBound(0) is the last index. A zero-length array gives -1, so ReDim makes
                ' an empty array and the loop body never runs.
                iUb = GLab.GetUpperBound(0)
                ReDim tLegend.GLab(iUb)
                For i = 0 To iUb
                    ' Each element gets its own Clone call instead of a shared reference. The
                    ' Object result is converted back to the element's structure type on
                    ' assignment.
                    tLegend.GLab(i) = GLab(i).Clone
                Next i
            End If

            If GroupOrder IsNot Nothing Then
                tLegend.GroupOrder = GroupOrder.Clone
            End If
            tLegend.GLabColorSource = GLabColorSource
            tLegend.GLabAngleAll = GLabAngleAll
            tLegend.GLabTextSource = GLabTextSource
            tLegend.GLabSymDisplayType = GLabSymDisplayType
            tLegend.GLabUseActualSymSize = GLabUseActualSymSize
            tLegend.VertSpacingType = VertSpacingType
            tLegend.Height = Height
            tLegend.Inside = Inside
            tLegend.Label = Label.Clone
            tLegend.Label2 = Label2.Clone  '07/02/03
            ' Left and Top, declared in this part, are copied together with the layout values from
            ' the legend settings.
            tLegend.Left = Left
            tLegend.MarginInsideBetweenColumns = MarginInsideBetweenColumns
            tLegend.MarginInsideBetweenSymText = MarginInsideBetweenSymText
            If Margin IsNot Nothing Then
                tLegend.Margin = Margin.Clone
            End If
            If MarginInside IsNot Nothing Then
                tLegend.MarginInside = MarginInside.Clone
            End If
            tLegend.MarginBetweenRowSections = MarginBetweenRowSections
            tLegend.MaxTHeight = MaxTHeight
            tLegend.MaxBoxHeight = MaxBoxHeight
            tLegend.TWidthTitle = TWidthTitle '05.08.10
            tLegend.THeightTitle = THeightTitle
            tLegend.NumGLab = NumGLab
            tLegend.NumGroups = NumGroups
            tLegend.NumSLab = NumSLab
            tLegend.NumTLab = NumTLab
            tLegend.NumVLab = NumVLab
            tLegend.NumColumns = NumColumns
            tLegend.NumEntryOrder = NumEntryOrder
            tLegend.Order = Order
            tLegend.Position = Position
            tLegend.ShiftH = ShiftH
            tLegend.ShiftV = ShiftV
            tLegend.ShowGroups = ShowGroups
            tLegend.ShowFrame = ShowFrame
            tLegend.ShowFill = ShowFill
            If SLab IsNot Nothing Then
                iUb = SLab.GetUpperBound(0)
                ReDim tLegend.SLab(iUb)
                For i = 0 To iUb
                    tLegend.SLab(i) = SLab(i).Clone
                Next i
            End If
            tLegend.SLabColorSource = SLabColorSource
            tLegend.SLabDisplayAsSquares = SLabDisplayAsSquares
            tLegend.SLabUseActualSymSize = SLabUseActualSymSize
            tLegend.SpacingAfter = SpacingAfter
            tLegend.SpacingBefore = SpacingBefore
            If TLab IsNot Nothing Then
                iUb = TLab.GetUpperBound(0)
                ReDim tLegend.TLab(iUb)
                For i = 0 To iUb
                    tLegend.TLab(i) = TLab(i).Clone
                Next i
            End If

            tLegend.TLabColorSource = TLabColorSource
            tLegend.TLabWidthSource = TLabWidthSource
            tLegend.Top = Top
            tLegend.Transparency = Transparency
            If VLab IsNot Nothing Then
                iUb = VLab.GetUpperBound(0)
                ReDim tLegend.VLab(iUb)
                For i = 0 To iUb
                    tLegend.VLab(i) = VLab(i).Clone
                Next i
            End If

            tLegend.VLabColorSource = VLabColorSource
            tLegend.VLabWidthSource = VLabWidthSource
            tLegend.Width = Width
            ' LabelFormat.Clone is called with no Nothing check, unlike the arrays above.
            tLegend.LabelFormat = LabelFormat.Clone
            tLegend.NumSections = NumSections
            If SectionCount IsNot Nothing Then
                tLegend.SectionCount = SectionCount.Clone
            End If
            tLegend.VertPosition = VertPosition
            tLegend.HortPosition = HortPosition
            tLegend.NumEntries = NumEntries
            tLegend.EntryId = EntryId
            ' Entry is copied like the label arrays: same upper bound, with each
            ' LegendEntryStructure cloned one by one.
            If Entry IsNot Nothing Then
                iUb = Entry.GetUpperBound(0)
                ReDim tLegend.Entry(iUb)
                For i = 0 To iUb
                    tLegend.Entry(i) = Entry(i).Clone  '07/09/03
                Next i
            End If
            tLegend.Orientation = Orientation
            tLegend.ShowLegend = ShowLegend

            ' Assigning to the function name returns the structure boxed as Object. Callers cast
            ' it back to LegendPieLabelType to use the copy.
            Clone = tLegend
        End Function

    End Structure

End Module
End Namespace
