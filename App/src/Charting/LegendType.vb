' Fills a legend structure either with a fixed set of defaults or from a delimited settings
' string, choosing between the two by how far the field parser gets through the string. The
' parsing path walks the field array with a single cursor that always holds the index of the last
' field consumed. It reads the top-level values first, then four repeating label sections (GLab,
' TLab, VLab, SLab), each made of header values and a count followed by fixed-size entries. Before
' each section's array is resized, EnsureEntriesAvailable checks that enough fields remain, so an
' oversized count is rejected before any entry of that section is read. The parameterless
' Initialize goes through the string version with an empty string, so both entry points share the
' defaults code.
Imports VB = Microsoft.VisualBasic
Imports System.Math
Namespace Charting
Partial Module ChartStructures
    Partial Public Structure LegendType : Implements ICloneable
#Region ""

        ''' <summary>
        ''' Throws IndexOutOfRangeException unless Words holds at least (Count + 1) * WordsPerEntry
        ''' fields after index j, with Count taken as an inclusive upper bound in the way ReDim uses
        ''' it. Count = -1 needs zero fields and passes as long as j is within the array, which
        ''' leaves the caller with an empty array. Anything below -1 is rejected. Example: with
        ''' Count 2, WordsPerEntry 15 and j 40, UBound(Words) must be at least 85.
        ''' </summary>
        Private Shared Sub EnsureEntriesAvailable(ByVal Count As Double, ByVal Words() As String, ByVal j As Integer, ByVal WordsPerEntry As Integer)
            If Count < -1 OrElse (Count + 1) * WordsPerEntry > UBound(Words) - j Then
                Throw New System.IndexOutOfRangeException()
            End If
        End Sub

        ''' <summary>
        ''' The standard defaults, built as for a string too short to read, with four entries in the
        ''' entry order (0 to 3) as most callers give.
        ''' </summary>
        Friend Sub Initialize()
            ' UBGLab keeps its default of 17, so these defaults hold 18 TLab entries alongside 101
            ' GLab entries.
            Initialize(3, "")
        End Sub

        ''' <summary>
        ''' NumEntryOrder and UBGLab only matter in the defaults branch; when the string is parsed,
        ''' every count comes from the string instead. All arrays here are sized by an upper bound,
        ''' so a count of n gives n + 1 entries.
        ''' </summary>
        Friend Sub Initialize(ByVal NumEntryOrder As Integer, ByVal LegendInString As String, Optional ByVal UBGLab As Integer = 17)

            'This reads the legend data from a string.

            Dim Words() As String
            ' Words starts with one element taken from the string table. The parse branch never
            ' reads index 0, because the cursor advances before each read.
            ReDim Words(0)
            Words(0) = StringTable2.GetText(2624)

            ' The position returned by the parser picks the branch below. The parse branch then
            ' reads Words as ParseFields left it, so the string's fields must be separated by
            ' ReportSettings.PlotDelimiter.
            Dim EndPos As Integer = LineParser.ParseFields(LegendInString, ReportSettings.PlotDelimiter, Words)

            ' Both margin arrays are resized before the branch, so either path sees four elements,
            ' 0 to 3, and the parse path can assign them without its own ReDim.
            ReDim Me.Margin(3)
            ReDim Me.MarginInside(3)

            ' An end position of 11 or less is treated as too little data, and the whole structure
            ' is set to defaults rather than partly parsed.
            If EndPos <= 11 Then

                Version = 0
                Active = 0
                ActiveOnlyIfMultiGroups = 1
                NumColumns = 0
                EntryDirection = 0

                Me.NumEntryOrder = NumEntryOrder
                ' EntryOrder becomes the identity order 0..NumEntryOrder; with the parameterless
                ' call, that is 0, 1, 2, 3.
                ReDim Me.EntryOrder(Me.NumEntryOrder)
                Dim i As Integer
                For i = 0 To Me.NumEntryOrder
                    Me.EntryOrder(i) = i
                Next i

                ' Label, Label2, Frame and Fill all start from the same string-table text, each
                ' through its own parser.
                Label.ParseFromString(StringTable2.GetText(50052))
                Label2.ParseFromString(StringTable2.GetText(50052))
                Frame.Parse(StringTable2.GetText(50052))
                FrameAddEnds.Active = 0
                Fill.ParseText(StringTable2.GetText(50052))

                GLabColorSource = 0
                GLabWidthSource = 0
                ' 100 is an upper bound, so 101 group labels are created, and the loop below gives
                ' GroupOrder the matching identity order 0..100.
                NumGLab = 100
                ReDim GLab(NumGLab)
                ReDim GroupOrder(NumGLab)
                GLabSymDisplayType = 0
                GLabUseActualSymSize = 0
                GLabLineDisplayType = 0
                GLabLineSymSource = 0

                VertSpacingType = 0

                For i = 0 To NumGLab
                    Me.GroupOrder(i) = i
                    ' Each entry's text condition is the same string-table text with the entry
                    ' index appended, so entry 7's ends in "7". The title condition is the same
                    ' for all entries.
                    With GLab(i)
                        '  conditional nums
                        .TxT.SetCondition(1, StringTable2.GetText(534202) & i.ToString)
                        .Title.SetCondition(1, StringTable2.GetText(28741))

                        .TxT.ResetLayout(2)
                        .Title.ResetLayout(2)

                        .SymbolSize = 100

                        .Show = 1
                        .Length = 20
                        .Width = 1

                        .CustomFont = 0
                        .CustomLabel = 0
                        .CustomLayout = 0
                        .CustomTitle = 0
                        .CustomSize = 0

                        .NewColumn = 0

                        .ShowVertSpace = 0
                        .VerticalSpace = 10
                    End With
                Next i

                TLabColorSource = 0
                TLabDisplayAsSquares = 0
                TLabUseActualSymSize = 1
                TLabWidthSource = 0
                ' TLab is sized from the UBGLab argument rather than a fixed value, so its default
                ' count is UBGLab + 1 entries.
                NumTLab = UBGLab
                ReDim TLab(NumTLab)
                For i = 0 To NumTLab
                    With TLab(i)
                        '  conditional nums
                        .TxT.SetCondition(1, StringTable2.GetText(534202) & i.ToString)
                        .Title.SetCondition(1, StringTable2.GetText(28741))

                        .TxT.ResetLayout(2)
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

                        .CombiningText = StringTable2.GetText(279486)

                        .ShowSymbols = 0
                        .SymbolSize = 100

                        .NewColumn = 0

                        .ShowVertSpace = 0
                        .VerticalSpace = 10
                    End With
                Next i

                VLabColorSource = 0
                VLabWidthSource = 0
                ' VLab and SLab each start with a single entry at index 0, unlike the larger
                ' default GLab and TLab sections.
                NumVLab = 0
                ReDim VLab(NumVLab)
                For i = 0 To NumVLab
                    With VLab(i)
                        '  conditional nums
                        .TxT.SetCondition(1, StringTable2.GetText(534202) & i.ToString)
                        ' VLab titles take a different string-table text from the titles of the
                        ' other three sections.
                        .Title.SetCondition(1, StringTable2.GetText(534213))

                        .TxT.ResetLayout(2)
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

                Next i

                SLabColorSource = 0
                SLabDisplayAsSquares = 0
                SLabUseActualSymSize = 0
                NumSLab = 0
                ReDim SLab(NumSLab)
                For i = 0 To NumSLab
                    With SLab(i)
                        '  conditional nums
                        .TxT.SetCondition(1, StringTable2.GetText(534202) & i.ToString)
                        .Title.SetCondition(1, StringTable2.GetText(28741))

                        .TxT.ResetLayout(2)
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
                Next i

                ShowGroups = 1
                Inside = 0
                NumGroups = 1
                Position = 0
                Width = 100
                Height = 500
                Transparency = 0
                ShiftH = 0
                ShiftV = 0

                ' Margins are assigned in the order 3, 0, 1, 2, the same order the parse branch
                ' reads them.
                Margin(3) = 10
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

            Else
                ' j is the index of the last field consumed, and every read advances it first, so
                ' the first value read is Words(1). The field order below is the layout of the
                ' string. Inserting, removing or swapping a read shifts every later field and
                ' breaks strings in the existing layout.
                Dim j As Integer = 0

                j = j + 1
                Version = ColorConversion.ToDouble2(Words(j))
                j = j + 1
                Active = ColorConversion.ToDouble2(Words(j))
                j = j + 1
                ActiveOnlyIfMultiGroups = ColorConversion.ToDouble2(Words(j))
                j = j + 1
                EntryDirection = ColorConversion.ToDouble2(Words(j))

                j = j + 1
                Me.NumEntryOrder = ColorConversion.ToDouble2(Words(j))
                ' Checks that NumEntryOrder + 1 fields follow before EntryOrder is resized, one
                ' field per entry.
                EnsureEntriesAvailable(Me.NumEntryOrder, Words, j, 1)
                ReDim Me.EntryOrder(Me.NumEntryOrder)
                Dim i As Integer
                For i = 0 To Me.NumEntryOrder
                    j = j + 1
                    Me.EntryOrder(i) = ColorConversion.ToDouble2(Words(j))
                Next i

                j = j + 1
                ' Fill, Frame and FrameAddEnds each consume exactly one field, which their own
                ' routines parse further.
                Fill.ParseText(Words(j))
                j = j + 1
                Frame.Parse(Words(j))
                j = j + 1
                FrameAddEnds.Deserialize(Words(j))

                j = j + 1
                Height = ColorConversion.ToDouble2(Words(j))

                j = j + 1
                Inside = ColorConversion.ToDouble2(Words(j))
                j = j + 1
                ' Label and Label2 likewise take one field each and parse it through
                ' ParseFromString.
                Label.ParseFromString(Words(j))
                j = j + 1
                Label2.ParseFromString(Words(j))

                j = j + 1
                MarginInsideBetweenColumns = ColorConversion.ToDouble2(Words(j))
                j = j + 1
                MarginInsideBetweenSymText = ColorConversion.ToDouble2(Words(j))


                ' Inside margins, then outer margins, are read in the order 3, 0, 1, 2, so the
                ' string stores index 3 first.
                j = j + 1 : MarginInside(3) = ColorConversion.ToDouble2(Words(j))
                j = j + 1 : MarginInside(0) = ColorConversion.ToDouble2(Words(j))
                j = j + 1 : MarginInside(1) = ColorConversion.ToDouble2(Words(j))
                j = j + 1 : MarginInside(2) = ColorConversion.ToDouble2(Words(j))

                j = j + 1 : Margin(3) = ColorConversion.ToDouble2(Words(j))
                j = j + 1 : Margin(0) = ColorConversion.ToDouble2(Words(j))
                j = j + 1 : Margin(1) = ColorConversion.ToDouble2(Words(j))
                j = j + 1 : Margin(2) = ColorConversion.ToDouble2(Words(j))

                j = j + 1 : MarginBetweenRowSections = ColorConversion.ToDouble2(Words(j))


                j = j + 1
                NumGroups = ColorConversion.ToDouble2(Words(j))
                j = j + 1
                NumColumns = ColorConversion.ToDouble2(Words(j))
                j = j + 1
                Order = ColorConversion.ToDouble2(Words(j))
                j = j + 1
                Position = ColorConversion.ToDouble2(Words(j))
                j = j + 1
                ShiftH = ColorConversion.ToDouble2(Words(j))
                j = j + 1
                ShiftV = ColorConversion.ToDouble2(Words(j))
                j = j + 1
                ShowFrame = ColorConversion.ToDouble2(Words(j))
                j = j + 1
                ShowFill = ColorConversion.ToDouble2(Words(j))


                j = j + 1
                ShowGroups = ColorConversion.ToDouble2(Words(j))
                j = j + 1
                SpacingAfter = ColorConversion.ToDouble2(Words(j))
                j = j + 1
                SpacingBefore = ColorConversion.ToDouble2(Words(j))
                j = j + 1
                Transparency = ColorConversion.ToDouble2(Words(j))
                j = j + 1
                Width = ColorConversion.ToDouble2(Words(j))

                'GLab

                j = j + 1
                GLabColorSource = ColorConversion.ToDouble2(Words(j))
                j = j + 1
                GLabWidthSource = ColorConversion.ToDouble2(Words(j))
                j = j + 1
                ' NumGLab is the third of nine group header fields. It is only used after
                ' VertSpacingType, once all nine header values are consumed, so the entries start
                ' right after VertSpacingType.
                NumGLab = ColorConversion.ToDouble2(Words(j))
                j = j + 1
                GLabTextSource = ColorConversion.ToDouble2(Words(j))
                j = j + 1
                GLabSymDisplayType = ColorConversion.ToDouble2(Words(j))

                j = j + 1
                GLabUseActualSymSize = ColorConversion.ToDouble2(Words(j))

                j = j + 1
                GLabLineDisplayType = ColorConversion.ToDouble2(Words(j))

                j = j + 1
                GLabLineSymSource = ColorConversion.ToDouble2(Words(j))

                j = j + 1
                VertSpacingType = ColorConversion.ToDouble2(Words(j))

                ' Each group entry takes 15 fields, with GroupOrder last. With NumGLab 100, that
                ' is 1515 fields after j.
                EnsureEntriesAvailable(NumGLab, Words, j, 15)
                ReDim Me.GLab(NumGLab)
                ReDim Me.GroupOrder(NumGLab)
                ' GLab and GroupOrder are resized to the same bound, so every group entry has an
                ' order value at the same index.
                For i = 0 To NumGLab
                    With GLab(i)
                        j = j + 1 : .TxT.ParseFromString(Words(j))
                        j = j + 1 : .Title.ParseFromString(Words(j))
                        j = j + 1 : .CustomFont = ColorConversion.ToDouble2(Words(j))
                        j = j + 1 : .CustomLabel = ColorConversion.ToDouble2(Words(j))
                        j = j + 1 : .CustomLayout = ColorConversion.ToDouble2(Words(j))
                        j = j + 1 : .CustomTitle = ColorConversion.ToDouble2(Words(j))
                        j = j + 1 : .CustomSize = ColorConversion.ToDouble2(Words(j))
                        j = j + 1 : .Show = ColorConversion.ToDouble2(Words(j))
                        j = j + 1 : .Length = ColorConversion.ToDouble2(Words(j))
                        j = j + 1 : .Width = ColorConversion.ToDouble2(Words(j))

                        j = j + 1 : .SymbolSize = ColorConversion.ToDouble2(Words(j))

                        j = j + 1 : .NewColumn = ColorConversion.ToDouble2(Words(j))

                        j = j + 1 : .ShowVertSpace = ColorConversion.ToDouble2(Words(j))
                        j = j + 1 : .VerticalSpace = ColorConversion.ToDouble2(Words(j))

                        ' Group entries carry no RefLineLabel field in the string, so it is set to
                        ' an empty string here without advancing j.
                        GLab(i).RefLineLabel = ""

                        ' GroupOrder is interleaved with the entries, one value after each entry's
                        ' fields, rather than stored as a separate block.
                        j = j + 1 : GroupOrder(i) = ColorConversion.ToDouble2(Words(j))

                    End With
                Next i
                j = j + 1
                ' The TLab count comes before its four header values, whereas in the group section
                ' the count is the third header field.
                NumTLab = ColorConversion.ToDouble2(Words(j))

                j = j + 1
                TLabColorSource = ColorConversion.ToDouble2(Words(j))
                j = j + 1
                TLabDisplayAsSquares = ColorConversion.ToDouble2(Words(j))
                j = j + 1
                TLabUseActualSymSize = ColorConversion.ToDouble2(Words(j))

                j = j + 1
                TLabWidthSource = ColorConversion.ToDouble2(Words(j))

                ' Each TLab entry takes 18 fields. With the default-sized count of 17, that is 324
                ' fields after j.
                EnsureEntriesAvailable(NumTLab, Words, j, 18)
                ReDim TLab(NumTLab)
                For i = 0 To NumTLab
                    With TLab(i)
                        j = j + 1 : .TxT.ParseFromString(Words(j))
                        j = j + 1 : .Title.ParseFromString(Words(j))
                        j = j + 1 : .CustomFont = ColorConversion.ToDouble2(Words(j))
                        j = j + 1 : .CustomLayout = ColorConversion.ToDouble2(Words(j))
                        j = j + 1 : .CustomTitle = ColorConversion.ToDouble2(Words(j))
                        j = j + 1 : .CustomLength = ColorConversion.ToDouble2(Words(j))
                        j = j + 1 : .CustomWidth = ColorConversion.ToDouble2(Words(j))
                        j = j + 1 : .Length = ColorConversion.ToDouble2(Words(j))
                        j = j + 1 : .Show = ColorConversion.ToDouble2(Words(j))
                        j = j + 1 : .ShowByGroups = ColorConversion.ToDouble2(Words(j))
                        j = j + 1 : .LabelOrder = ColorConversion.ToDouble2(Words(j))
                        j = j + 1 : .CombiningText = Words(j)


                        j = j + 1 : .ShowSymbols = ColorConversion.ToDouble2(Words(j))

                        j = j + 1 : .Width = ColorConversion.ToDouble2(Words(j))
                        j = j + 1 : .SymbolSize = ColorConversion.ToDouble2(Words(j))

                        j = j + 1 : .NewColumn = ColorConversion.ToDouble2(Words(j))

                        j = j + 1 : .ShowVertSpace = ColorConversion.ToDouble2(Words(j))
                        j = j + 1 : .VerticalSpace = ColorConversion.ToDouble2(Words(j))

                        ' As with group entries, TLab entries store no RefLineLabel, so it is set
                        ' to an empty string.
                        TLab(i).RefLineLabel = ""
                    End With
                Next i

                j = j + 1
                ' The VLab count comes first and is followed by two header values, colour source
                ' and width source.
                NumVLab = ColorConversion.ToDouble2(Words(j))

                j = j + 1
                VLabColorSource = ColorConversion.ToDouble2(Words(j))
                j = j + 1
                VLabWidthSource = ColorConversion.ToDouble2(Words(j))

                ' Each VLab entry takes 14 fields. Even a single-entry section needs 14 fields
                ' after j, or the check throws.
                EnsureEntriesAvailable(NumVLab, Words, j, 14)
                ReDim VLab(NumVLab)
                For i = 0 To NumVLab
                    With VLab(i)
                        j = j + 1 : .TxT.ParseFromString(Words(j))
                        j = j + 1 : .Title.ParseFromString(Words(j))
                        j = j + 1 : .CustomFont = ColorConversion.ToDouble2(Words(j))
                        j = j + 1 : .CustomLayout = ColorConversion.ToDouble2(Words(j))
                        j = j + 1 : .CustomTitle = ColorConversion.ToDouble2(Words(j))
                        j = j + 1 : .CustomLength = ColorConversion.ToDouble2(Words(j))
                        j = j + 1 : .CustomWidth = ColorConversion.ToDouble2(Words(j))
                        j = j + 1 : .Length = ColorConversion.ToDouble2(Words(j))
                        j = j + 1 : .Show = ColorConversion.ToDouble2(Words(j))
                        j = j + 1 : .Width = ColorConversion.ToDouble2(Words(j))
                        ' VLab is the only section whose RefLineLabel is read from the string,
                        ' which is why it has no Length-free layout like SLab and no clearing line
                        ' after its loop.
                        j = j + 1 : .RefLineLabel = Words(j)
                        j = j + 1 : .NewColumn = ColorConversion.ToDouble2(Words(j))

                        j = j + 1 : .ShowVertSpace = ColorConversion.ToDouble2(Words(j))
                        j = j + 1 : .VerticalSpace = ColorConversion.ToDouble2(Words(j))

                    End With
                Next i

                j = j + 1
                ' The SLab count is followed by three header values before the entries begin.
                NumSLab = ColorConversion.ToDouble2(Words(j))

                j = j + 1
                SLabColorSource = ColorConversion.ToDouble2(Words(j))
                j = j + 1
                SLabDisplayAsSquares = ColorConversion.ToDouble2(Words(j))

                j = j + 1
                SLabUseActualSymSize = ColorConversion.ToDouble2(Words(j))

                ' Each SLab entry takes 11 fields, the fewest of the four sections. A count of -1
                ' passes the check and leaves SLab empty.
                EnsureEntriesAvailable(NumSLab, Words, j, 11)
                ReDim SLab(NumSLab)
                For i = 0 To NumSLab
                    With SLab(i)
                        j = j + 1 : .TxT.ParseFromString(Words(j))
                        j = j + 1 : .Title.ParseFromString(Words(j))
                        j = j + 1 : .CustomFont = ColorConversion.ToDouble2(Words(j))
                        j = j + 1 : .CustomLayout = ColorConversion.ToDouble2(Words(j))
                        j = j + 1 : .CustomTitle = ColorConversion.ToDouble2(Words(j))
                        j = j + 1 : .CustomSize = ColorConversion.ToDouble2(Words(j))
                        j = j + 1 : .Show = ColorConversion.ToDouble2(Words(j))

                        j = j + 1 : .SymbolSize = ColorConversion.ToDouble2(Words(j))
                        j = j + 1 : .NewColumn = ColorConversion.ToDouble2(Words(j))

                        j = j + 1 : .ShowVertSpace = ColorConversion.ToDouble2(Words(j))
                        j = j + 1 : .VerticalSpace = ColorConversion.ToDouble2(Words(j))

                        ' RefLineLabel is set to an empty string for each SLab entry, as for GLab
                        ' and TLab, since the string has no field for it.
                        SLab(i).RefLineLabel = ""
                    End With
                Next i
            End If

        End Sub
#End Region
    End Structure
End Module
End Namespace
