' Rebuilds a chart legend's layout settings, either by reading a delimited settings string or,
' when that string yields too few fields, by filling in built-in defaults.
' Erase_LegendPieLabelType sends empty text into Deserialize, so resetting and loading share one
' routine. Deserialize splits the text with LineParser.ParseFields and then walks the resulting
' field array with a single cursor. It reads the top-level scalars, the entry order list, four
' label arrays (GLab, TLab, VLab, SLab) whose bounds are stored just before each array, and
' finally the nested label format. Option Strict Off lets the numeric reads be assigned without
' explicit conversions.
Option Strict Off
Option Explicit On
Namespace Charting
Partial Module ChartStructures

    Partial Structure LegendPieLabelType
        Implements ICloneable

        ''' <summary>
        ''' Resets to the default layout Deserialize builds from empty text, with the entry count
        ''' (3) the chart reads its label sets with.
        ''' </summary>
        Friend Sub Erase_LegendPieLabelType()
            Deserialize(3, "")
        End Sub

        ''' <summary>
        ''' Takes the defaults branch or the read branch based on how many fields ParseFields
        ''' reports. entryCount is used only in the defaults branch, where it sets the upper bound
        ''' of EntryOrder. In the read branch every position is fixed by the order of the reads
        ''' below. Any code that writes this text must emit fields in exactly that order, or every
        ''' later field shifts.
        ''' </summary>
        Friend Sub Deserialize(ByVal entryCount As Integer, ByVal settingsText As String)
            Dim VNs(0) As String
            Dim L, A, I, B, C, TotalUsedFields As Integer

            ' Slot 0 is set before the parse. The read cursor starts at index 1, so this slot
            ' never supplies a setting.
            VNs(0) = "PLOTSHIFTS.FRM"
            ' VNs starts with one element, yet the read branch indexes far beyond it. The reads
            ' therefore rely on ParseFields filling VNs with the split fields, using
            ' Tolerances.RecordSeparator as the delimiter.
            TotalUsedFields = LineParser.ParseFields(settingsText, Tolerances.RecordSeparator, VNs)

            ' Both margin arrays are resized to indices 0 to 3 before the branch, so each branch
            ' fills fresh four-element arrays.
            ReDim Margin(3)
            ReDim MarginInside(3)

            ' Text with 11 or fewer fields is treated as absent and replaced by defaults. Twelve
            ' fields are enough to enter the read branch, even though a complete record needs many
            ' more fields than that.
            If TotalUsedFields <= 11 Then
                Version = 0
                Active = 0
                ActiveOnlyIfMultiGroups = 1
                NumColumns = 0
                EntryDirection = 0
                ' With entryCount 3, EntryOrder gets indices 0 to 3, and the loop below sets each
                ' entry to its own index: 0, 1, 2, 3.
                NumEntryOrder = entryCount
                ReDim EntryOrder(NumEntryOrder)
                For I = 0 To NumEntryOrder
                    EntryOrder(I) = I
                Next I

                ' In the defaults branch, the nested parsers receive fixed literal strings instead
                ' of fields taken from the settings text.
                Label.ParseFromString("Top Label Defaults")
                Label2.ParseFromString("Bottom Label Defaults")
                Frame.Deserialize("Frame Defaults")
                ' FrameAddEnds is not parsed here; only its Active flag is cleared.
                FrameAddEnds.Active = 0
                Fill.ParseText("Fill Defaults")

                'set up labels
                GLabColorSource = 0
                GLabAngleAll = 0
                GLabTextSource = 1
                ' ReDim with bound 100 creates 101 entries, indices 0 to 100. GroupOrder shares
                ' that bound and starts as the identity order. The group texts run from "GROUP 0"
                ' to "GROUP 100".
                NumGLab = 100
                ReDim GLab(NumGLab)
                ReDim GroupOrder(NumGLab)
                GLabSymDisplayType = 0
                GLabUseActualSymSize = 0
                VertSpacingType = 0
                For I = 0 To NumGLab
                    GroupOrder(I) = I
                    With GLab(I)
                        .TxT.CopyX(1, "GROUP " & I.ToString)
                        .Title.CopyX(1, "Group")
                        .TxT.SetLayout(0, 0, 0, 0, 1, 1, 6, 6)
                        .Title.ResetLayout(2)
                        .SymbolSize = 100
                        .Show = 1
                        .CustomFont = 0
                        .CustomLabel = 0
                        .CustomLayout = 0
                        .CustomTitle = 0
                        .CustomSize = 0
                        .NewColumn = 0
                        .ShowVertSpace = 0
                        .VerticalSpace = 10
                    End With
                Next I

                TLabColorSource = 0
                TLabWidthSource = 0
                ' Bound 15 gives 16 TLab entries, each with a Length of 20 and ";" as its
                ' CombiningText.
                NumTLab = 15
                ReDim TLab(NumTLab)
                For I = 0 To NumTLab
                    With TLab(I)
                        .TxT.CopyX(1, "GROUP " & I.ToString)
                        .Title.CopyX(1, "Group")
                        .TxT.SetLayout(0, 0, 0, 0, 1, 1, 6, 6)
                        .Title.ResetLayout(2)
                        .Width = 1
                        .Show = 1
                        .CustomFont = 0
                        .CustomWidth = 0
                        .CustomLength = 0
                        .CustomLayout = 0
                        .CustomTitle = 0
                        .Length = 20
                        .ShowByGroups = 0
                        .LabelOrder = 0
                        .CombiningText = ";"
                        .ShowSymbols = 0
                        .NewColumn = 0
                        .ShowVertSpace = 0
                        .VerticalSpace = 10
                    End With
                Next I

                VLabColorSource = 0
                VLabWidthSource = 0
                ' Bound 0 still allocates one entry at index 0. Its title is "GROUP TITLE", while
                ' the other label arrays use "Group".
                NumVLab = 0
                ReDim VLab(NumVLab)
                For I = 0 To NumVLab
                    With VLab(I)
                        .TxT.CopyX(1, "GROUP " & I.ToString)
                        .Title.CopyX(1, "GROUP TITLE")
                        .TxT.SetLayout(0, 0, 0, 0, 1, 1, 6, 6)
                        .Title.ResetLayout(2)
                        .Width = 1
                        .Show = 1
                        .CustomFont = 0
                        .CustomWidth = 0
                        .CustomLength = 0
                        .CustomLayout = 0
                        .CustomTitle = 0
                        .Length = 20
                        .NewColumn = 0
                        .ShowVertSpace = 0
                        .VerticalSpace = 10
                    End With
                Next I

                SLabColorSource = 0
                SLabDisplayAsSquares = 0
                SLabUseActualSymSize = 0
                ' SLab also starts with a single entry at index 0, with SymbolSize 100 to match
                ' the GLab default.
                NumSLab = 0
                ReDim SLab(NumSLab)
                For I = 0 To NumSLab
                    With SLab(I)
                        .TxT.CopyX(1, "GROUP " & I.ToString)
                        .Title.CopyX(1, "Group")
                        .TxT.SetLayout(0, 0, 0, 0, 1, 1, 6, 6)
                        .Title.ResetLayout(2)
                        .Width = 1
                        .Show = 1
                        .CustomFont = 0
                        .CustomSize = 0
                        .CustomLayout = 0
                        .CustomTitle = 0
                        .SymbolSize = 100
                        .NewColumn = 0
                        .ShowVertSpace = 0
                        .VerticalSpace = 10
                    End With
                Next I

                ShowGroups = 1
                Inside = 0
                NumGroups = 1
                Position = 0
                Width = 100
                Height = 500
                Transparency = 0
                ShiftH = 0
                ShiftV = 0
                'DefaultMargin
                Margin(3) = 10
                ' All four outer margins and all four inner margins default to 10. Index 3 is set
                ' first here, the same order the read branch uses.
                Margin(0) = 10
                Margin(1) = 10
                Margin(2) = 10
                MarginBetweenRowSections = 10
                MarginInsideBetweenColumns = 10
                MarginInsideBetweenSymText = 0
                MarginInside(3) = 10
                MarginInside(0) = 10
                MarginInside(1) = 10
                MarginInside(2) = 10
                SpacingAfter = 0
                SpacingBefore = 0
                Order = 0
                ' LabelFormat is the last member set in either branch.
                LabelFormat.Deserialize("Label Format")

            Else
                ' The cursor is pre-incremented before every read, so the first value taken is
                ' VNs(1).
                I = 0
                I = I + 1 : Version = ColorConversion.ToDouble2(VNs(I))
                I = I + 1 : Active = ColorConversion.ToDouble2(VNs(I))
                I = I + 1 : ActiveOnlyIfMultiGroups = ColorConversion.ToDouble2(VNs(I))
                I = I + 1 : EntryDirection = ColorConversion.ToDouble2(VNs(I))
                ' NumEntryOrder is an upper bound, not a count. A stored value of N is followed by
                ' N+1 entry order fields.
                I = I + 1 : NumEntryOrder = ColorConversion.ToDouble2(VNs(I))

                ReDim EntryOrder(NumEntryOrder)
                ' B is reused later by the TLab loop. The two loops run one after the other, so
                ' the reuse does not interfere.
                For B = 0 To NumEntryOrder
                    I = I + 1 : EntryOrder(B) = ColorConversion.ToDouble2(VNs(I))
                Next B

                ' All positions from here on depend on NumEntryOrder. With a stored value of 3,
                ' fields 1 to 5 are the header, 6 to 9 are EntryOrder, Fill is field 10, and Width
                ' ends this block at field 40.
                I = I + 1 : Fill.ParseText(VNs(I))
                I = I + 1 : Frame.Deserialize(VNs(I))
                I = I + 1 : FrameAddEnds.Deserialize(VNs(I))
                I = I + 1 : Height = ColorConversion.ToDouble2(VNs(I))
                I = I + 1 : Inside = ColorConversion.ToDouble2(VNs(I))
                I = I + 1 : Label.ParseFromString(VNs(I))
                I = I + 1 : Label2.ParseFromString(VNs(I))
                I = I + 1 : MarginInsideBetweenColumns = ColorConversion.ToDouble2(VNs(I))
                I = I + 1 : MarginInsideBetweenSymText = ColorConversion.ToDouble2(VNs(I))
                ' Margins are read in the order 3, 0, 1, 2. The writer must use the same order or
                ' the sides will be swapped.
                I = I + 1 : MarginInside(3) = ColorConversion.ToDouble2(VNs(I))
                I = I + 1 : MarginInside(0) = ColorConversion.ToDouble2(VNs(I))
                I = I + 1 : MarginInside(1) = ColorConversion.ToDouble2(VNs(I))
                I = I + 1 : MarginInside(2) = ColorConversion.ToDouble2(VNs(I))
                I = I + 1 : Margin(3) = ColorConversion.ToDouble2(VNs(I))
                I = I + 1 : Margin(0) = ColorConversion.ToDouble2(VNs(I))
                I = I + 1 : Margin(1) = ColorConversion.ToDouble2(VNs(I))
                I = I + 1 : Margin(2) = ColorConversion.ToDouble2(VNs(I))
                I = I + 1 : MarginBetweenRowSections = ColorConversion.ToDouble2(VNs(I))
                I = I + 1 : NumGroups = ColorConversion.ToDouble2(VNs(I))
                I = I + 1 : NumColumns = ColorConversion.ToDouble2(VNs(I))
                I = I + 1 : Order = ColorConversion.ToDouble2(VNs(I))
                I = I + 1 : Position = ColorConversion.ToDouble2(VNs(I))
                I = I + 1 : ShiftH = ColorConversion.ToDouble2(VNs(I))
                I = I + 1 : ShiftV = ColorConversion.ToDouble2(VNs(I))
                ' ShowFrame and ShowFill are set only when reading stored text. The defaults
                ' branch leaves them unchanged.
                I = I + 1 : ShowFrame = ColorConversion.ToDouble2(VNs(I))
                I = I + 1 : ShowFill = ColorConversion.ToDouble2(VNs(I))
                I = I + 1 : ShowGroups = ColorConversion.ToDouble2(VNs(I))
                I = I + 1 : SpacingAfter = ColorConversion.ToDouble2(VNs(I))
                I = I + 1 : SpacingBefore = ColorConversion.ToDouble2(VNs(I))
                I = I + 1 : Transparency = ColorConversion.ToDouble2(VNs(I))
                I = I + 1 : Width = ColorConversion.ToDouble2(VNs(I))

                ' Seven GLab header fields come before the entries. NumGLab is the third of them.
                ' Continuing the example above, these are fields 41 to 47.
                I = I + 1 : GLabColorSource = ColorConversion.ToDouble2(VNs(I))
                I = I + 1 : GLabAngleAll = ColorConversion.ToDouble2(VNs(I))
                I = I + 1 : NumGLab = ColorConversion.ToDouble2(VNs(I))
                I = I + 1 : GLabTextSource = ColorConversion.ToDouble2(VNs(I))
                I = I + 1 : GLabSymDisplayType = ColorConversion.ToDouble2(VNs(I))
                I = I + 1 : GLabUseActualSymSize = ColorConversion.ToDouble2(VNs(I))
                I = I + 1 : VertSpacingType = ColorConversion.ToDouble2(VNs(I))
                ' GroupOrder is resized with the same bound as GLab, so GroupOrder(A) always has a
                ' slot for every GLab(A).
                ReDim GLab(NumGLab)
                ReDim GroupOrder(NumGLab)
                For A = 0 To NumGLab
                    ' Each GLab entry takes 13 fields, and the last of them is that entry's
                    ' GroupOrder value. In the example, GLab(0) covers fields 48 to 60 and GLab(1)
                    ' starts at 61.
                    I = I + 1 : GLab(A).TxT.ParseLine(VNs(I))
                    I = I + 1 : GLab(A).Title.ParseFromString(VNs(I))
                    I = I + 1 : GLab(A).CustomFont = ColorConversion.ToDouble2(VNs(I))
                    I = I + 1 : GLab(A).CustomLabel = ColorConversion.ToDouble2(VNs(I))
                    I = I + 1 : GLab(A).CustomLayout = ColorConversion.ToDouble2(VNs(I))
                    I = I + 1 : GLab(A).CustomTitle = ColorConversion.ToDouble2(VNs(I))
                    I = I + 1 : GLab(A).CustomSize = ColorConversion.ToDouble2(VNs(I))
                    I = I + 1 : GLab(A).Show = ColorConversion.ToDouble2(VNs(I))
                    I = I + 1 : GLab(A).SymbolSize = ColorConversion.ToDouble2(VNs(I))
                    I = I + 1 : GLab(A).NewColumn = ColorConversion.ToDouble2(VNs(I))
                    I = I + 1 : GLab(A).ShowVertSpace = ColorConversion.ToDouble2(VNs(I))
                    I = I + 1 : GLab(A).VerticalSpace = ColorConversion.ToDouble2(VNs(I))
                    ' RefLineLabel is not stored for GLab entries. It is cleared here without
                    ' moving the cursor.
                    GLab(A).RefLineLabel = ""
                    I = I + 1 : GroupOrder(A) = ColorConversion.ToDouble2(VNs(I))
                Next A

                ' In the TLab header the count comes first, followed by the two source fields. In
                ' the GLab header the count is the third field.
                I = I + 1 : NumTLab = ColorConversion.ToDouble2(VNs(I))
                I = I + 1 : TLabColorSource = ColorConversion.ToDouble2(VNs(I))
                I = I + 1 : TLabWidthSource = ColorConversion.ToDouble2(VNs(I))
                ReDim TLab(NumTLab)
                For B = 0 To NumTLab
                    ' Each TLab entry takes 17 fields. So a stored NumTLab of 15 consumes 16 × 17
                    ' = 272 fields after the three-field header.
                    I = I + 1 : TLab(B).TxT.ParseLine(VNs(I))
                    I = I + 1 : TLab(B).Title.ParseFromString(VNs(I))
                    I = I + 1 : TLab(B).CustomFont = ColorConversion.ToDouble2(VNs(I))
                    I = I + 1 : TLab(B).CustomLayout = ColorConversion.ToDouble2(VNs(I))
                    I = I + 1 : TLab(B).CustomTitle = ColorConversion.ToDouble2(VNs(I))
                    I = I + 1 : TLab(B).CustomLength = ColorConversion.ToDouble2(VNs(I))
                    I = I + 1 : TLab(B).CustomWidth = ColorConversion.ToDouble2(VNs(I))
                    I = I + 1 : TLab(B).Length = ColorConversion.ToDouble2(VNs(I))
                    I = I + 1 : TLab(B).Show = ColorConversion.ToDouble2(VNs(I))
                    I = I + 1 : TLab(B).ShowByGroups = ColorConversion.ToDouble2(VNs(I))
                    I = I + 1 : TLab(B).LabelOrder = ColorConversion.ToDouble2(VNs(I))
                    ' CombiningText is stored as raw text and copied unchanged, without numeric
                    ' conversion.
                    I = I + 1 : TLab(B).CombiningText = VNs(I)
                    I = I + 1 : TLab(B).ShowSymbols = ColorConversion.ToDouble2(VNs(I))
                    I = I + 1 : TLab(B).Width = ColorConversion.ToDouble2(VNs(I))
                    I = I + 1 : TLab(B).NewColumn = ColorConversion.ToDouble2(VNs(I))
                    I = I + 1 : TLab(B).ShowVertSpace = ColorConversion.ToDouble2(VNs(I))
                    I = I + 1 : TLab(B).VerticalSpace = ColorConversion.ToDouble2(VNs(I))
                    ' As with GLab, RefLineLabel is reset rather than read, and it uses no field.
                    TLab(B).RefLineLabel = ""
                Next B

                ' The VLab header also stores the count first. Each entry that follows takes 14
                ' fields.
                I = I + 1 : NumVLab = ColorConversion.ToDouble2(VNs(I))
                I = I + 1 : VLabColorSource = ColorConversion.ToDouble2(VNs(I))
                I = I + 1 : VLabWidthSource = ColorConversion.ToDouble2(VNs(I))
                ReDim VLab(NumVLab)
                For C = 0 To NumVLab
                    I = I + 1 : VLab(C).TxT.ParseLine(VNs(I))
                    I = I + 1 : VLab(C).Title.ParseFromString(VNs(I))
                    I = I + 1 : VLab(C).CustomFont = ColorConversion.ToDouble2(VNs(I))
                    I = I + 1 : VLab(C).CustomLayout = ColorConversion.ToDouble2(VNs(I))
                    I = I + 1 : VLab(C).CustomTitle = ColorConversion.ToDouble2(VNs(I))
                    I = I + 1 : VLab(C).CustomLength = ColorConversion.ToDouble2(VNs(I))
                    I = I + 1 : VLab(C).CustomWidth = ColorConversion.ToDouble2(VNs(I))
                    I = I + 1 : VLab(C).Length = ColorConversion.ToDouble2(VNs(I))
                    I = I + 1 : VLab(C).Show = ColorConversion.ToDouble2(VNs(I))
                    I = I + 1 : VLab(C).Width = ColorConversion.ToDouble2(VNs(I))
                    ' VLab is the only label array that keeps RefLineLabel in the settings text.
                    ' The value is copied as raw text.
                    I = I + 1 : VLab(C).RefLineLabel = VNs(I)
                    I = I + 1 : VLab(C).NewColumn = ColorConversion.ToDouble2(VNs(I))
                    I = I + 1 : VLab(C).ShowVertSpace = ColorConversion.ToDouble2(VNs(I))
                    I = I + 1 : VLab(C).VerticalSpace = ColorConversion.ToDouble2(VNs(I))
                Next C

                ' The SLab header takes four fields, with the count first. Each entry then takes
                ' 11 fields, and RefLineLabel is cleared rather than read.
                I = I + 1 : NumSLab = ColorConversion.ToDouble2(VNs(I))
                I = I + 1 : SLabColorSource = ColorConversion.ToDouble2(VNs(I))
                I = I + 1 : SLabDisplayAsSquares = ColorConversion.ToDouble2(VNs(I))
                I = I + 1 : SLabUseActualSymSize = ColorConversion.ToDouble2(VNs(I))
                ReDim SLab(NumSLab)
                For L = 0 To NumSLab
                    I = I + 1 : SLab(L).TxT.ParseLine(VNs(I))
                    I = I + 1 : SLab(L).Title.ParseFromString(VNs(I))
                    I = I + 1 : SLab(L).CustomFont = ColorConversion.ToDouble2(VNs(I))
                    I = I + 1 : SLab(L).CustomLayout = ColorConversion.ToDouble2(VNs(I))
                    I = I + 1 : SLab(L).CustomTitle = ColorConversion.ToDouble2(VNs(I))
                    I = I + 1 : SLab(L).CustomSize = ColorConversion.ToDouble2(VNs(I))
                    I = I + 1 : SLab(L).Show = ColorConversion.ToDouble2(VNs(I))
                    I = I + 1 : SLab(L).SymbolSize = ColorConversion.ToDouble2(VNs(I))
                    I = I + 1 : SLab(L).NewColumn = ColorConversion.ToDouble2(VNs(I))
                    I = I + 1 : SLab(L).ShowVertSpace = ColorConversion.ToDouble2(VNs(I))
                    I = I + 1 : SLab(L).VerticalSpace = ColorConversion.ToDouble2(VNs(I))
                    SLab(L).RefLineLabel = ""
                Next L

                ' This is the final field read. Any fields the parser returns after it are
                ' ignored.
                I = I + 1 : LabelFormat.Deserialize(VNs(I))
            End If
        End Sub
    End Structure

End Module
End Namespace
