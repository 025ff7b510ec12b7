' Defines chart settings structures that write themselves to delimited strings, set their own
' defaults and make copies through ICloneable. The pie label legend settings serialize into one
' RecordSeparator-joined string. The order of that string is its format, and each list's count is
' written before the list it sizes. InitializeDefaults sizes those lists so that Serialize can
' walk them. The line end and line settings each pair Serialize with a Deserialize that reads
' fields in the same order. Deserialize skips values the type flags mark as absent and falls back
' to defaults when too few fields arrive. The line plot data structures clone their arrays element
' by element.
Imports BRAVATRO.Enums

Namespace Charting
Partial Module ChartStructures
    Partial Structure LegendPieLabelType
        Implements System.ICloneable

        Public Version As Integer 'version number in case of program changes affecting this structure
        Public Active As Integer 'is this item active
        Public ActiveOnlyIfMultiGroups As Integer 'is this item active only if groups are displayed
        Public EntryDirection As Integer
        ''' <summary>
        ''' Indexed from 0 to NumEntryOrder. InitializeDefaults fills it with 0, 1, 2, 3 in order.
        ''' </summary>
        Public EntryOrder() As Integer
        Public Fill As FillStructure
        Public Frame As LineGroupsStructure
        Public FrameAddEnds As LineAddEndsType
        ''' <summary>
        ''' Indexed from 0 to NumGLab. Serialize writes GroupOrder(i) inside the record of GLab(i),
        ''' so both arrays must reach index NumGLab.
        ''' </summary>
        Public GLab() As LegendPieLabelGroupType
        ''' <summary>
        ''' InitializeDefaults leaves index 0 at 0 and sets indices 1 to NumGrps to their own index.
        ''' </summary>
        Public GroupOrder() As Integer
        Public GLabColorSource As Integer
        Public GLabAngleAll As Integer
        Public GLabTextSource As Integer
        Public GLabSymDisplayType As Integer
        Public GLabUseActualSymSize As Integer
        Public VertSpacingType As Integer
        Public Height As Integer
        Public Inside As Integer 'whether to draw the legend inside the graph
        Public Label As TextLineStructure
        Public Label2 As TextLineStructure
        Public MarginInsideBetweenColumns As Integer
        Public MarginInsideBetweenSymText As Integer
        ''' <summary>
        ''' Must already be allocated up to index 3 before InitializeDefaults or Serialize runs,
        ''' because neither one ReDims it. Serialize writes the values in the order 3, 0, 1, 2.
        ''' </summary>
        Public Margin() As Integer 'space to the top, bottom, left and right of the legend
        ''' <summary>
        ''' Same allocation rule and the same 3, 0, 1, 2 write order as Margin.
        ''' </summary>
        Public MarginInside() As Integer 'space to the top, bottom, left and right of the legend if inside the graph
        Public MarginBetweenRowSections As Integer
        ''' <summary>
        ''' NumGLab, NumSLab, NumTLab, NumVLab and NumEntryOrder are upper bounds, not lengths. A
        ''' value of n means entries 0 through n, so every loop over them runs n+1 times.
        ''' </summary>
        Public NumGLab As Integer
        Public NumGroups As Integer
        Public NumSLab As Integer
        Public NumTLab As Integer
        Public NumVLab As Integer
        Public NumColumns As Integer
        Public NumEntryOrder As Integer
        Public Order As Integer 'item's order in determining on which row of legends it will appear
        Public Position As Integer 'item's position in a group of items in the same row
        Public ShiftH As Integer 'horizontal shift from the specified angle
        Public ShiftV As Integer 'vertical shift from the specified angle
        Public ShowGroups As Integer 'whether to display group id's in the legend
        Public ShowFrame As Integer 'whether to display the frame
        Public ShowFill As Integer 'whether to display the background fill
        Public SLab() As LegendPieLabelGroupType
        Public SLabColorSource As Integer
        Public SLabDisplayAsSquares As Integer
        Public SLabUseActualSymSize As Integer
        Public SpacingAfter As Integer
        Public SpacingBefore As Integer
        Public TLab() As LegendPieLabelGroupType
        Public TLabColorSource As Integer
        Public TLabWidthSource As Integer
        Public Transparency As Integer 'transparency percentage
        Public VLab() As LegendPieLabelGroupType
        Public VLabColorSource As Integer
        Public VLabWidthSource As Integer
        Public Width As Integer
        Public LabelFormat As NumberFormatStructure
        ''' <summary>
        ''' Builds one string by appending each value after Delim in a fixed order. A reader must
        ''' take the values in exactly this order. Each list is preceded by its count and loops from
        ''' 0 to that count inclusive. Fill, Frame, FrameAddEnds, both labels and LabelFormat are
        ''' written through their own serializers and each is placed as one segment. FrameAddEnds
        ''' joins its four values with ListSeparator.
        ''' </summary>
        Friend Function Serialize() As String
            Dim ReturnValue As String
            Dim EntryIndex As Integer
            Dim GLabIndex As Integer
            Dim SLabIndex As Integer
            Dim TLabIndex As Integer
            Dim VLabIndex As Integer
            Dim Delim As String = RecordSeparator
            ReturnValue = Version.ToString
            ReturnValue = ReturnValue & Delim & Active.ToString
            ReturnValue = ReturnValue & Delim & ActiveOnlyIfMultiGroups.ToString
            ReturnValue = ReturnValue & Delim & EntryDirection.ToString
            ' The count goes out first so that a reader knows how many EntryOrder values follow.
            ' Count 3 means four values follow.
            ReturnValue = ReturnValue & Delim & NumEntryOrder.ToString
            For EntryIndex = 0 To NumEntryOrder
                ReturnValue = ReturnValue & Delim & EntryOrder(EntryIndex).ToString
            Next EntryIndex
            ReturnValue = ReturnValue & Delim & Fill.Serialize()
            ReturnValue = ReturnValue & Delim & Frame.Serialize()
            ReturnValue = ReturnValue & Delim & FrameAddEnds.Serialize
            ReturnValue = ReturnValue & Delim & Height.ToString
            ReturnValue = ReturnValue & Delim & Inside.ToString
            ReturnValue = ReturnValue & Delim & Label.SerializeToString()
            ReturnValue = ReturnValue & Delim & Label2.SerializeToString()
            ReturnValue = ReturnValue & Delim & MarginInsideBetweenColumns.ToString
            ReturnValue = ReturnValue & Delim & MarginInsideBetweenSymText.ToString
            ' Inside margins and outer margins are each written in index order 3, 0, 1, 2, not 0
            ' to 3.
            ReturnValue = ReturnValue & Delim & MarginInside(3).ToString
            ReturnValue = ReturnValue & Delim & MarginInside(0).ToString
            ReturnValue = ReturnValue & Delim & MarginInside(1).ToString
            ReturnValue = ReturnValue & Delim & MarginInside(2).ToString
            ReturnValue = ReturnValue & Delim & Margin(3).ToString
            ReturnValue = ReturnValue & Delim & Margin(0).ToString
            ReturnValue = ReturnValue & Delim & Margin(1).ToString
            ReturnValue = ReturnValue & Delim & Margin(2).ToString
            ReturnValue = ReturnValue & Delim & MarginBetweenRowSections.ToString
            ReturnValue = ReturnValue & Delim & NumGroups.ToString
            ReturnValue = ReturnValue & Delim & NumColumns.ToString
            ReturnValue = ReturnValue & Delim & Order.ToString
            ReturnValue = ReturnValue & Delim & Position.ToString
            ReturnValue = ReturnValue & Delim & ShiftH.ToString
            ReturnValue = ReturnValue & Delim & ShiftV.ToString
            ReturnValue = ReturnValue & Delim & ShowFrame.ToString
            ReturnValue = ReturnValue & Delim & ShowFill.ToString
            ReturnValue = ReturnValue & Delim & ShowGroups.ToString
            ReturnValue = ReturnValue & Delim & SpacingAfter.ToString
            ReturnValue = ReturnValue & Delim & SpacingBefore.ToString
            ReturnValue = ReturnValue & Delim & Transparency.ToString
            ReturnValue = ReturnValue & Delim & Width.ToString

            ' Unlike the T, V and S sections, this section places its count NumGLab third, after
            ' the color source and the angle, and writes four more settings before the entries.
            ReturnValue = ReturnValue & Delim & GLabColorSource.ToString
            ReturnValue = ReturnValue & Delim & GLabAngleAll.ToString
            ReturnValue = ReturnValue & Delim & NumGLab.ToString
            ReturnValue = ReturnValue & Delim & GLabTextSource.ToString
            ReturnValue = ReturnValue & Delim & GLabSymDisplayType.ToString
            ReturnValue = ReturnValue & Delim & GLabUseActualSymSize.ToString
            ReturnValue = ReturnValue & Delim & VertSpacingType.ToString
            ' Each G entry writes 13 values: twelve of its own and then its GroupOrder value. With
            ' NumGLab 3 this loop writes four records.
            For GLabIndex = 0 To NumGLab
                With GLab(GLabIndex)
                    ReturnValue = ReturnValue & Delim & .TxT.SerializeToString
                    ReturnValue = ReturnValue & Delim & .Title.SerializeToString
                    ReturnValue = ReturnValue & Delim & .CustomFont.ToString
                    ReturnValue = ReturnValue & Delim & .CustomLabel.ToString
                    ReturnValue = ReturnValue & Delim & .CustomLayout.ToString
                    ReturnValue = ReturnValue & Delim & .CustomTitle.ToString
                    ReturnValue = ReturnValue & Delim & .CustomSize.ToString
                    ReturnValue = ReturnValue & Delim & .Show.ToString
                    ReturnValue = ReturnValue & Delim & .SymbolSize.ToString
                    ReturnValue = ReturnValue & Delim & .NewColumn.ToString
                    ReturnValue = ReturnValue & Delim & .ShowVertSpace.ToString
                    ReturnValue = ReturnValue & Delim & .VerticalSpace.ToString
                    ReturnValue = ReturnValue & Delim & GroupOrder(GLabIndex).ToString
                End With
            Next GLabIndex

            ' The T, V and S sections each start with their count. The per-entry value counts
            ' differ: 17 for T, 14 for V and 11 for S. A reader has to follow each layout
            ' separately.
            ReturnValue = ReturnValue & Delim & NumTLab.ToString
            ReturnValue = ReturnValue & Delim & TLabColorSource.ToString
            ReturnValue = ReturnValue & Delim & TLabWidthSource.ToString
            For TLabIndex = 0 To NumTLab
                With TLab(TLabIndex)
                    ReturnValue = ReturnValue & Delim & .TxT.SerializeToString
                    ReturnValue = ReturnValue & Delim & .Title.SerializeToString
                    ReturnValue = ReturnValue & Delim & .CustomFont.ToString
                    ReturnValue = ReturnValue & Delim & .CustomLayout.ToString
                    ReturnValue = ReturnValue & Delim & .CustomTitle.ToString
                    ReturnValue = ReturnValue & Delim & .CustomLength.ToString
                    ReturnValue = ReturnValue & Delim & .CustomWidth.ToString
                    ReturnValue = ReturnValue & Delim & .Length.ToString
                    ReturnValue = ReturnValue & Delim & .Show.ToString
                    ReturnValue = ReturnValue & Delim & .ShowByGroups.ToString
                    ReturnValue = ReturnValue & Delim & .LabelOrder.ToString
                    ' CombiningText is appended directly, without ToString, unlike the
                    ' neighbouring fields.
                    ReturnValue = ReturnValue & Delim & .CombiningText
                    ReturnValue = ReturnValue & Delim & .ShowSymbols.ToString
                    ReturnValue = ReturnValue & Delim & .Width.ToString
                    ReturnValue = ReturnValue & Delim & .NewColumn.ToString
                    ReturnValue = ReturnValue & Delim & .ShowVertSpace.ToString
                    ReturnValue = ReturnValue & Delim & .VerticalSpace.ToString
                End With
            Next TLabIndex

            ReturnValue = ReturnValue & Delim & NumVLab.ToString
            ReturnValue = ReturnValue & Delim & VLabColorSource.ToString
            ReturnValue = ReturnValue & Delim & VLabWidthSource.ToString
            For VLabIndex = 0 To NumVLab
                With VLab(VLabIndex)
                    ReturnValue = ReturnValue & Delim & .TxT.SerializeToString
                    ReturnValue = ReturnValue & Delim & .Title.SerializeToString
                    ReturnValue = ReturnValue & Delim & .CustomFont.ToString
                    ReturnValue = ReturnValue & Delim & .CustomLayout.ToString
                    ReturnValue = ReturnValue & Delim & .CustomTitle.ToString
                    ReturnValue = ReturnValue & Delim & .CustomLength.ToString
                    ReturnValue = ReturnValue & Delim & .CustomWidth.ToString
                    ReturnValue = ReturnValue & Delim & .Length.ToString
                    ReturnValue = ReturnValue & Delim & .Show.ToString
                    ReturnValue = ReturnValue & Delim & .Width.ToString
                    ' RefLineLabel is appended directly, as CombiningText is in the T section.
                    ReturnValue = ReturnValue & Delim & .RefLineLabel
                    ReturnValue = ReturnValue & Delim & .NewColumn.ToString
                    ReturnValue = ReturnValue & Delim & .ShowVertSpace.ToString
                    ReturnValue = ReturnValue & Delim & .VerticalSpace.ToString
                End With
            Next VLabIndex

            ' The S section has three settings after its count, where T and V have two.
            ReturnValue = ReturnValue & Delim & NumSLab.ToString
            ReturnValue = ReturnValue & Delim & SLabColorSource.ToString
            ReturnValue = ReturnValue & Delim & SLabDisplayAsSquares.ToString
            ReturnValue = ReturnValue & Delim & SLabUseActualSymSize.ToString
            For SLabIndex = 0 To NumSLab
                With SLab(SLabIndex)
                    ReturnValue = ReturnValue & Delim & .TxT.SerializeToString
                    ReturnValue = ReturnValue & Delim & .Title.SerializeToString
                    ReturnValue = ReturnValue & Delim & .CustomFont.ToString
                    ReturnValue = ReturnValue & Delim & .CustomLayout.ToString
                    ReturnValue = ReturnValue & Delim & .CustomTitle.ToString
                    ReturnValue = ReturnValue & Delim & .CustomSize.ToString
                    ReturnValue = ReturnValue & Delim & .Show.ToString
                    ReturnValue = ReturnValue & Delim & .SymbolSize.ToString
                    ReturnValue = ReturnValue & Delim & .NewColumn.ToString
                    ReturnValue = ReturnValue & Delim & .ShowVertSpace.ToString
                    ReturnValue = ReturnValue & Delim & .VerticalSpace.ToString
                End With
            Next SLabIndex

            ' LabelFormat is written last, after all four label lists.
            ReturnValue = ReturnValue & Delim & LabelFormat.Serialize
            Return ReturnValue
        End Function
        ''' <summary>
        ''' Resets every setting and ReDims every list array except Margin and MarginInside, which
        ''' must already reach index 3. EntryOrder gets four entries, GroupOrder and GLab get
        ''' NumGrps+1, TLab gets 12, VLab 2 and SLab 2. For example, NumGrps 3 gives GroupOrder
        ''' {0,1,2,3} and GLab entries 0 to 3, so Serialize finds a GroupOrder value for every GLab
        ''' record. CLT chooses ShowGroups and the label number format.
        ''' </summary>
        Friend Sub InitializeDefaults(ByRef NumGrps As Integer, ByRef NumSects As Integer, ByVal CLT As _CustomLabelType)
            Dim GLabIndex As Integer
            Dim GroupIndex As Integer
            Dim SLabIndex As Integer
            Dim TLabIndex As Integer
            Dim VLabIndex As Integer

            Active = _True
            ActiveOnlyIfMultiGroups = _True
            NumColumns = 0 'all on one row
            EntryDirection = 0
            ' With NumEntryOrder 3, EntryOrder ends up as {0,1,2,3}.
            NumEntryOrder = 3
            ReDim EntryOrder(NumEntryOrder)
            For GroupIndex = 0 To NumEntryOrder
                EntryOrder(GroupIndex) = GroupIndex
            Next
            ' ShowFill is set to _False further down, so this fill is stored but flagged off.
            Call Fill.Initialize(Color.Fuchsia)
            With Frame
                Call .InitGroups(_ObjectNumType.One, _LineDirection.Diagonal, 1, System.Drawing.Color.Blue)
            End With
            ' Passing 0 makes the frame end additions inactive at version 0, with nothing added at
            ' either end.
            Call FrameAddEnds.SetDefaults(0)
            With Label
                Call .SetText(_True, GetString(531665))
                Call .ResetLayout(_LabelPosition.Left)
            End With
            With Label2
                Call .SetText(_False, GetString(24828))
                Call .ResetLayout(_LabelPosition.Left)
            End With
            ShiftH = _LightOffsetType.None
            ShiftV = _LightOffsetType.None
            Width = 200
            Height = 200
            Inside = _False
            ShowFill = _False
            ShowFrame = _False
            MarginInsideBetweenColumns = 10
            MarginInsideBetweenSymText = 7
            ' Writing index 3 requires MarginInside to be allocated already. This routine never
            ' ReDims it.
            MarginInside(3) = 10
            MarginInside(0) = 10
            MarginInside(1) = 10
            MarginInside(2) = 10
            ' Margin has the same requirement as MarginInside: it must already hold index 3.
            Margin(3) = 20
            Margin(0) = 20
            Margin(1) = 20
            Margin(2) = 20
            SpacingAfter = 0
            SpacingBefore = 5 'extra spacing between legends
            Order = _LegPosOrderable.NotSpecified
            Position = _LegPosOrderable.Right_5
            Inside = _False
            Transparency = 0
            GLabColorSource = _DefColors.None
            GLabAngleAll = 0
            GLabTextSource = _LegendPanelsSymText.Text
            ' Label and Value types both show groups and use the matching number format. Any other
            ' CLT hides groups and uses the Letter format.
            Select Case CLT
                Case _CustomLabelType.Label
                    ShowGroups = _True
                    LabelFormat.ResetDefaults(_NumberFormat.Label)
                Case _CustomLabelType.Value
                    ShowGroups = _True
                    LabelFormat.ResetDefaults(_NumberFormat.Value)
                Case Else
                    ShowGroups = _False
                    LabelFormat.ResetDefaults(_NumberFormat.Letter)
            End Select

            ' The loop starts at 1, so GroupOrder(0) stays 0 while GLab(0) still gets a record.
            ' That zero is what Serialize writes with the first G entry.
            ReDim GroupOrder(NumGrps)
            For GroupIndex = 1 To NumGrps
                GroupOrder(GroupIndex) = GroupIndex
            Next GroupIndex
            ' Matching NumGLab to the GroupOrder bound keeps the index pairing that Serialize
            ' depends on.
            NumGLab = NumGrps
            ReDim GLab(NumGLab)
            For GLabIndex = 0 To NumGLab
                ' The first argument selects the list: 1 for G here, then 2, 3 and 4 for the T, V
                ' and S lists below.
                Call ChartHelpers.ApplyPieLabelLegendStyle(1, GLabIndex, GLab(GLabIndex), CLT)
            Next GLabIndex
            GLabUseActualSymSize = 1
            VertSpacingType = 1 'space before only
            GLabSymDisplayType = 0

            TLabColorSource = _DefColors.None
            TLabWidthSource = 0
            ' An upper bound of 11 gives twelve T entries, 0 to 11.
            NumTLab = 11
            ReDim TLab(NumTLab)
            For TLabIndex = 0 To NumTLab
                Call ChartHelpers.ApplyPieLabelLegendStyle(2, TLabIndex, TLab(TLabIndex), CLT)
            Next TLabIndex

            VLabColorSource = _DefColors.None
            VLabWidthSource = 0
            ' An upper bound of 1 gives two V entries. The S list below is sized the same way.
            NumVLab = 1
            ReDim VLab(NumVLab)
            For VLabIndex = 0 To NumVLab
                Call ChartHelpers.ApplyPieLabelLegendStyle(3, VLabIndex, VLab(VLabIndex), CLT)
            Next VLabIndex

            SLabColorSource = _DefColors.None
            SLabUseActualSymSize = 1
            SLabDisplayAsSquares = 0
            NumSLab = 1
            ReDim SLab(NumSLab)
            For SLabIndex = 0 To NumSLab
                Call ChartHelpers.ApplyPieLabelLegendStyle(4, SLabIndex, SLab(SLabIndex), CLT)
            Next SLabIndex
        End Sub

    End Structure
    <System.Serializable()> Partial Public Structure LineAddEndsType
        Implements System.ICloneable

        Public Version As Integer 'version number in case of program changes affecting this structure
        Public Active As Integer 'is this item active
        Public AddToStart As Integer
        Public AddToEnd As Integer
        ''' <summary>
        ''' Reads fields from index 1 onward, so a string Serialize produced fills indices 1 to 4.
        ''' When three or fewer fields come back, all four settings reset to version 0, inactive,
        ''' with neither end added. That is the same result as Initialize(_False).
        ''' </summary>
        Friend Sub Deserialize(Source As String)
            Dim Fields As String()
            Dim NumFields As Integer
            Dim FieldIndex As Integer
            Fields = {GetString(2624)}
            NumFields = LineParser.ParseFields(Source, ListSeparator, Fields)
            If NumFields <= 3 Then
                Version = 0
                Active = _False
                AddToStart = _False
                AddToEnd = _False
            Else
                FieldIndex = 0
                FieldIndex += 1
                Version = ColorConversion.ToDouble2(Fields(FieldIndex))
                FieldIndex += 1
                Active = ColorConversion.ToDouble2(Fields(FieldIndex))
                FieldIndex += 1
                AddToStart = ColorConversion.ToDouble2(Fields(FieldIndex))
                FieldIndex += 1
                AddToEnd = ColorConversion.ToDouble2(Fields(FieldIndex))
            End If
        End Sub

        ''' <summary>
        ''' Writes Version, Active, AddToStart and AddToEnd in the order Deserialize reads them.
        ''' Object2Char and assignOutputString give the same string.
        ''' </summary>
        Friend Function Serialize() As String
            Dim Sep As String = ListSeparator
            Return Version.ToString & Sep & Active.ToString & Sep & AddToStart.ToString & Sep & AddToEnd.ToString
        End Function

        Friend Function Object2Char() As String
            Return Serialize()
        End Function

        Friend Function assignOutputString() As String
            Return Serialize()
        End Function

        ''' <summary>
        ''' Version 0 with nothing added at either end; a is the Active flag. Init, Reset, Defaults,
        ''' SetDefaults, DefineAddEnds, Make, BasedOn, SetValues, DefaultScatterRange and the two Erase
        ''' names are the same setting.
        ''' </summary>
        Friend Sub Initialize(ByVal a As Integer)
            Version = 0
            Active = a
            AddToStart = _False
            AddToEnd = _False
        End Sub

        Friend Sub Init(ByVal a As Integer)
            Initialize(a)
        End Sub

        Friend Sub Reset(ByVal a As Integer)
            Initialize(a)
        End Sub

        Friend Sub Defaults(ByVal a As Integer)
            Initialize(a)
        End Sub

        Friend Sub SetDefaults(ByVal a As Integer)
            Initialize(a)
        End Sub

        Friend Sub DefineAddEnds(ByVal a As Integer)
            Initialize(a)
        End Sub

        Friend Sub Make(ByVal a As Integer)
            Initialize(a)
        End Sub

        Friend Sub BasedOn(ByVal a As Integer)
            Initialize(a)
        End Sub

        Friend Sub SetValues(ByVal a As Integer)
            Initialize(a)
        End Sub

        Friend Sub DefaultScatterRange(ByVal a As Integer)
            Initialize(a)
        End Sub

        Friend Sub Erase_LineAddEndsType(ByVal a As Integer)
            Initialize(a)
        End Sub

        Friend Sub Erase_FrameAddEndsType(ByVal a As Integer)
            Initialize(a)
        End Sub

        ''' <summary>
        ''' Returns a boxed copy that callers cast back to LineAddEndsType. Structure fields go through their own
        ''' Clone and arrays are copied, so the copy shares nothing with the original.
        ''' </summary>
        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim Copy As New LineAddEndsType
            With Copy
                .Version = Version
                .Active = Active
                .AddToStart = AddToStart
                .AddToEnd = AddToEnd
            End With
            Return Copy
        End Function
    End Structure
    <System.Serializable()> Partial Structure LineStructure
        Implements System.ICloneable

        Public Version As Integer 'version number in case of program changes affecting this structure
        ''' <summary>
        ''' Written as a number by Serialize through CInt and read back as a number by Deserialize.
        ''' </summary>
        Public FillType As _FillType
        Public Fill As FillStructure
        ''' <summary>
        ''' When 0, Serialize writes BeginArrow, EndArrow and PatternChoice, and possibly the
        ''' pattern slots. Otherwise none of these appear in the string and Deserialize leaves them
        ''' as they were.
        ''' </summary>
        Public StyleType As Integer
        Public Style As LineStyleStructure
        Public Transparency As Integer
        ''' <summary>
        ''' When 0, Transparency is written and read as its own field. Otherwise it is left out of
        ''' the string.
        ''' </summary>
        Public TransparencyType As Integer
        ''' <summary>
        ''' When 0, Style.Width is written and read as its own field. Otherwise it is left out, and
        ''' Deserialize still forces a zero width to 1.
        ''' </summary>
        Public WidthType As Integer
        ''' <summary>
        ''' Always written, as the sixth field, after the four type flags.
        ''' </summary>
        Public Text As String

        ''' <summary>
        ''' Fill and Style are copied through their own Clone. The scalar fields and the Text
        ''' reference are assigned directly. The result is boxed as Object, so callers cast it back
        ''' to LineStructure.
        ''' </summary>
        Function Clone() As Object Implements System.ICloneable.Clone
            Dim Result As LineStructure
            Result.Version = Version
            Result.FillType = FillType
            Result.Fill = Fill.Clone
            Result.StyleType = StyleType
            Result.Style = Style.Clone
            Result.Transparency = Transparency
            Result.TransparencyType = TransparencyType
            Result.WidthType = WidthType
            Result.Text = Text
            Return Result
        End Function
        ''' <summary>
        ''' Sets Version, Transparency, Text, Fill and the arrow, pattern and width values. It
        ''' leaves FillType, StyleType, TransparencyType and WidthType alone, and on a zeroed
        ''' structure all four stay 0, so Serialize then writes every optional value. Only Space1
        ''' and Dash1 are set, to 2. The other pattern slots keep what they held.
        ''' </summary>
        Friend Sub ConfigureArrows(ByVal BeginArrow As Integer, ByVal EndArrow As Integer, ByVal PatternChoice As Integer, ByVal Width As Integer, ByVal LineFill As FillStructure)
            Version = 0
            Transparency = 0
            Text = ""
            Me.Fill = LineFill.Clone
            Me.Style.BeginArrow = BeginArrow
            Me.Style.EndArrow = EndArrow
            Me.Style.Pattern.PatternChoice = PatternChoice
            Me.Style.Pattern.Space1 = 2
            Me.Style.Pattern.Dash1 = 2
            ' Width goes through MathHelper.Larger before it is stored, so Style.Width can
            ' differ from the argument passed in.
            Me.Style.Width = MathHelper.Larger(Width, 1)
        End Sub
        ''' <summary>
        ''' Sets the same fields to the same values as the fill-taking ConfigureArrows overload.
        ''' </summary>
        Friend Sub ConfigureArrowsWithFill(ByVal BeginArrow As Integer, ByVal EndArrow As Integer, ByVal PatternChoice As Integer, ByVal Width As Integer, ByVal LineFill As FillStructure)
            Version = 0
            Transparency = 0
            Text = ""
            Me.Fill = LineFill.Clone
            Me.Style.BeginArrow = BeginArrow
            Me.Style.EndArrow = EndArrow
            Me.Style.Pattern.PatternChoice = PatternChoice
            Me.Style.Pattern.Space1 = 2
            Me.Style.Pattern.Dash1 = 2
            Me.Style.Width = MathHelper.Larger(Width, 1)
        End Sub
        ''' <summary>
        ''' ConfigureArrows with the line drawn in one solid color instead of a given fill.
        ''' </summary>
        Friend Sub ConfigureArrows(ByVal BeginArrow As Integer, ByVal EndArrow As Integer, ByVal PatternChoice As Integer, ByVal Width As Integer, ByVal LineColor As System.Drawing.Color)
            ' LineFill is a local value, initialized from the color and then handed to the
            ' overload, which stores LineFill.Clone.
            Dim LineFill As FillStructure
            LineFill.Initialize(LineColor)
            ConfigureArrows(BeginArrow, EndArrow, PatternChoice, Width, LineFill)
        End Sub

        ''' <summary>
        ''' The five-value setting the line groups use for their first line: the two arrow types,
        ''' the pattern, the width and a solid color, as ConfigureArrows sets them.
        ''' InitializeFromSource sets the same fields through ConfigureArrowsWithFill.
        ''' </summary>
        Friend Sub Initialize(ByVal eType As Integer, ByVal eDArray As Integer, ByVal eLinearPattern As Integer, ByVal Thickness As Integer, ByVal color As System.Drawing.Color)
            ' eType becomes BeginArrow, eDArray becomes EndArrow, eLinearPattern becomes
            ' PatternChoice and Thickness becomes the width.
            ConfigureArrows(eType, eDArray, eLinearPattern, Thickness, color)
        End Sub

        Friend Sub InitializeFromSource(ByVal eType As Integer, ByVal eDArray As Integer, ByVal eLinearPattern As Integer, ByVal Thickness As Integer, ByVal color As System.Drawing.Color)
            Dim LineFill As FillStructure
            LineFill.Initialize(color)
            ConfigureArrowsWithFill(eType, eDArray, eLinearPattern, Thickness, LineFill)
        End Sub

        ''' <summary>
        ''' Mirrors Serialize: six fixed fields come first, then optional groups whose presence is
        ''' decided by values already read. For example, with all three type flags 0 and
        ''' PatternChoice 0, field 7 is Transparency, 8 is the width, 9 to 11 are the arrows and
        ''' pattern, and 12 is the fill. A nonzero PatternChoice inserts sixteen pattern fields at
        ''' 12 to 27, which pushes the fill to 28. With all three flags nonzero, the fill is field
        ''' 7.
        ''' </summary>
        Friend Sub Deserialize(Source As String)
            Dim Fields As String()
            Dim FieldIndex As Integer
            Dim NumFields As Integer

            Fields = {GetString(2624)}
            NumFields = LineParser.ParseFields(Source, FieldSeparator2, Fields)
            ' With four or fewer fields, the whole line falls back to a one-wide light gray line
            ' with no arrows and pattern 0. The four type flags are not reset.
            If NumFields <= 4 Then
                ConfigureArrows(0, 0, 0, 1, System.Drawing.Color.LightGray)
            Else
                FieldIndex = 0
                FieldIndex += 1
                Me.Version = ColorConversion.ToDouble2(Fields(FieldIndex))
                FieldIndex += 1
                Me.FillType = ColorConversion.ToDouble2(Fields(FieldIndex))
                FieldIndex += 1
                Me.StyleType = ColorConversion.ToDouble2(Fields(FieldIndex))
                FieldIndex += 1
                Me.TransparencyType = ColorConversion.ToDouble2(Fields(FieldIndex))
                FieldIndex += 1
                Me.WidthType = ColorConversion.ToDouble2(Fields(FieldIndex))
                FieldIndex += 1
                Me.Text = Fields(FieldIndex)
                ' Each flag is tested after it has been read, so the optional fields must appear
                ' in this exact order: transparency, width, style.
                If Me.TransparencyType = 0 Then
                    FieldIndex += 1
                    Me.Transparency = ColorConversion.ToDouble2(Fields(FieldIndex))
                End If
                If Me.WidthType = 0 Then
                    FieldIndex += 1
                    Me.Style.Width = ColorConversion.ToDouble2(Fields(FieldIndex))
                End If
                ' A missing width field or a stored zero both end as width 1.
                If Me.Style.Width = 0 Then
                    Me.Style.Width = 1
                End If
                If Me.StyleType = 0 Then
                    FieldIndex += 1
                    Me.Style.BeginArrow = ColorConversion.ToDouble2(Fields(FieldIndex))
                    FieldIndex += 1
                    Me.Style.EndArrow = ColorConversion.ToDouble2(Fields(FieldIndex))
                    FieldIndex += 1
                    Me.Style.Pattern.PatternChoice = ColorConversion.ToDouble2(Fields(FieldIndex))
                    ' The sixteen slots appear only for a nonzero pattern. Pattern 0 leaves them
                    ' at their earlier values.
                    If Me.Style.Pattern.PatternChoice <> 0 Then
                        FieldIndex += 1
                        Me.Style.Pattern.Space1 = ColorConversion.ToDouble2(Fields(FieldIndex))
                        FieldIndex += 1
                        Me.Style.Pattern.Space2 = ColorConversion.ToDouble2(Fields(FieldIndex))
                        FieldIndex += 1
                        Me.Style.Pattern.Space3 = ColorConversion.ToDouble2(Fields(FieldIndex))
                        FieldIndex += 1
                        Me.Style.Pattern.Space4 = ColorConversion.ToDouble2(Fields(FieldIndex))
                        FieldIndex += 1
                        Me.Style.Pattern.Space5 = ColorConversion.ToDouble2(Fields(FieldIndex))
                        FieldIndex += 1
                        Me.Style.Pattern.Space6 = ColorConversion.ToDouble2(Fields(FieldIndex))
                        FieldIndex += 1
                        Me.Style.Pattern.Space7 = ColorConversion.ToDouble2(Fields(FieldIndex))
                        FieldIndex += 1
                        Me.Style.Pattern.Space8 = ColorConversion.ToDouble2(Fields(FieldIndex))
                        FieldIndex += 1
                        Me.Style.Pattern.Dash1 = ColorConversion.ToDouble2(Fields(FieldIndex))
                        FieldIndex += 1
                        Me.Style.Pattern.Dash2 = ColorConversion.ToDouble2(Fields(FieldIndex))
                        FieldIndex += 1
                        Me.Style.Pattern.Dash3 = ColorConversion.ToDouble2(Fields(FieldIndex))
                        FieldIndex += 1
                        Me.Style.Pattern.Dash4 = ColorConversion.ToDouble2(Fields(FieldIndex))
                        FieldIndex += 1
                        Me.Style.Pattern.Dash5 = ColorConversion.ToDouble2(Fields(FieldIndex))
                        FieldIndex += 1
                        Me.Style.Pattern.Dash6 = ColorConversion.ToDouble2(Fields(FieldIndex))
                        FieldIndex += 1
                        Me.Style.Pattern.Dash7 = ColorConversion.ToDouble2(Fields(FieldIndex))
                        FieldIndex += 1
                        Me.Style.Pattern.Dash8 = ColorConversion.ToDouble2(Fields(FieldIndex))
                    End If
                End If
                ' If the string ends before the fill field, the fill is built from the default
                ' string passed here instead.
                FieldIndex += 1
                If FieldIndex <= NumFields Then
                    Fill.Deserialize(Fields(FieldIndex))
                Else
                    Fill.Deserialize(GetString(50052))
                End If
            End If
        End Sub
        ''' <summary>
        ''' Each optional value is written under the same flag test that Deserialize uses to read
        ''' it, so the two routines agree on field positions. The fill always comes last.
        ''' </summary>
        Friend Function Serialize() As String
            Dim ReturnValue As String
            ReturnValue = Version.ToString
            ReturnValue = ReturnValue & FieldSeparator2 & CInt(FillType).ToString
            ReturnValue = ReturnValue & FieldSeparator2 & StyleType.ToString
            ReturnValue = ReturnValue & FieldSeparator2 & TransparencyType.ToString
            ReturnValue = ReturnValue & FieldSeparator2 & WidthType.ToString
            ReturnValue = ReturnValue & FieldSeparator2 & Text
            If TransparencyType = 0 Then
                ReturnValue = ReturnValue & FieldSeparator2 & Transparency.ToString
            End If
            If WidthType = 0 Then
                ReturnValue = ReturnValue & FieldSeparator2 & Style.Width.ToString
            End If
            If StyleType = 0 Then
                ReturnValue = ReturnValue & FieldSeparator2 & Style.BeginArrow.ToString
                ReturnValue = ReturnValue & FieldSeparator2 & Style.EndArrow.ToString
                ReturnValue = ReturnValue & FieldSeparator2 & Style.Pattern.PatternChoice.ToString
                If Style.Pattern.PatternChoice <> 0 Then
                    ReturnValue = ReturnValue & FieldSeparator2 & Style.Pattern.Space1.ToString
                    ReturnValue = ReturnValue & FieldSeparator2 & Style.Pattern.Space2.ToString
                    ReturnValue = ReturnValue & FieldSeparator2 & Style.Pattern.Space3.ToString
                    ReturnValue = ReturnValue & FieldSeparator2 & Style.Pattern.Space4.ToString
                    ReturnValue = ReturnValue & FieldSeparator2 & Style.Pattern.Space5.ToString
                    ReturnValue = ReturnValue & FieldSeparator2 & Style.Pattern.Space6.ToString
                    ReturnValue = ReturnValue & FieldSeparator2 & Style.Pattern.Space7.ToString
                    ReturnValue = ReturnValue & FieldSeparator2 & Style.Pattern.Space8.ToString
                    ReturnValue = ReturnValue & FieldSeparator2 & Style.Pattern.Dash1.ToString
                    ReturnValue = ReturnValue & FieldSeparator2 & Style.Pattern.Dash2.ToString
                    ReturnValue = ReturnValue & FieldSeparator2 & Style.Pattern.Dash3.ToString
                    ReturnValue = ReturnValue & FieldSeparator2 & Style.Pattern.Dash4.ToString
                    ReturnValue = ReturnValue & FieldSeparator2 & Style.Pattern.Dash5.ToString
                    ReturnValue = ReturnValue & FieldSeparator2 & Style.Pattern.Dash6.ToString
                    ReturnValue = ReturnValue & FieldSeparator2 & Style.Pattern.Dash7.ToString
                    ReturnValue = ReturnValue & FieldSeparator2 & Style.Pattern.Dash8.ToString
                End If
            End If
            ReturnValue = ReturnValue & FieldSeparator2 & Fill.Serialize
            Return ReturnValue
        End Function
    End Structure
    <System.Serializable()> Public Structure LinePlotDataType
        Implements System.ICloneable

        ''' <summary>
        ''' Clone copies this count as a plain value. It is not checked against the length of
        ''' XYData.
        ''' </summary>
        Public NumDataPoints As Integer
        Public XYData() As LinePlotPointType
        Public Label As String
        Public XMinMax As MinMaxType
        Public YMinMax As MinMaxType
        Public CLMinMax As MinMaxType
        Public RefValue As Double
        ''' <summary>
        ''' XYData gets a new array with the same upper bound, and each point is cloned into it. An
        ''' XYData of Nothing stays Nothing in the copy. The three MinMax values go through their
        ''' own Clone.
        ''' </summary>
        Friend Function Clone() As Object Implements System.ICloneable.Clone
            Dim Result As LinePlotDataType
            Dim UB As Integer
            Dim I As Integer
            Result.NumDataPoints = Me.NumDataPoints
            If Not (Me.XYData Is Nothing) Then
                UB = (Me.XYData.GetUpperBound(0))
                ReDim Result.XYData(UB)
                For I = 0 To UB
                    Result.XYData(I) = CType(Me.XYData(I).Clone, LinePlotPointType)
                Next I
            End If
            Result.Label = Me.Label
            Result.XMinMax = CType(Me.XMinMax.Clone, MinMaxType)
            Result.YMinMax = CType(Me.YMinMax.Clone, MinMaxType)
            Result.CLMinMax = CType(Me.CLMinMax.Clone, MinMaxType)
            Result.RefValue = Me.RefValue
            Return Result
        End Function
    End Structure
    <System.Serializable()> Public Structure LinePlotLineDataType
        Implements System.ICloneable

        Public NumGroups As Integer
        Public Groups() As LinePlotDataType
        ''' <summary>
        ''' Groups gets a new array of the same upper bound, and each group goes through
        ''' LinePlotDataType.Clone, so the copy has its own point arrays too. Groups of Nothing
        ''' stays Nothing.
        ''' </summary>
        Friend Function Clone() As Object Implements System.ICloneable.Clone
            Dim Result As LinePlotLineDataType
            Dim UB As Integer
            Dim I As Integer
            Result.NumGroups = Me.NumGroups
            If Not (Me.Groups Is Nothing) Then
                UB = (Me.Groups.GetUpperBound(0))
                ReDim Result.Groups(UB)
                For I = 0 To UB
                    Result.Groups(I) = CType(Me.Groups(I).Clone, LinePlotDataType)
                Next I
            End If
            Return Result
        End Function
    End Structure
    <System.Serializable()> Partial Structure LineGroupsStructure
        Implements System.ICloneable

        Public Version As Integer 'version number in case of program changes affecting this structure
        Public Active As Integer 'active?
        Public NumGroups As Integer
        Public Grp As Integer
        Public FormatSource As _ObjectFormatSource
        ''' <summary>
        ''' The elements are LineStructure values, but assigning this array copies only the
        ''' reference. A separate copy needs a new array with each element's Clone, as the LinePlot
        ''' Clone methods do for their arrays.
        ''' </summary>
        Public Group() As LineStructure
        Public DisplayOrientation As Integer 'Vertical or Horizontal

    End Structure

End Module
End Namespace
