' Reads and writes delimited text records for chart tick marks, fill formats, fill groups, mosaic
' limits, density traces, fill lists and symbol lists, and deep-copies them through Clone. Each
' ParseText splits a record with LineParser.ParseFields, reads values in a fixed order starting at
' field 1, and falls back to fixed defaults when too few fields come back. Each Serialize writes
' the same values in the same order, so a record it writes reads back field for field. A nested
' structure travels as one whole field and is handed to that structure's own parser. Counts such
' as NumGroups and ItemCount hold the highest array index, not the number of entries.
Imports BRAVATRO.Enums

Namespace Charting
Partial Module ChartStructures

    <Serializable()> _
    Partial Public Structure DataTickmarkStructure
        Implements ICloneable

        Public Version As Integer
        Public Active As Integer
        Public Tick As Charting.ChartStructures.TickmarkStructure

        ''' <summary>
        ''' Splits Rec on DataLimitsDelimiter and reads Version, Active and the tick from fields 1,
        ''' 2 and 3; field 0 is never read. A record that yields two or fewer fields resets Version
        ''' and Active to 0 and parses the tick from a fixed resource record, so even an empty
        ''' record leaves every member set.
        ''' </summary>
        Friend Sub ParseText(ByVal Rec As String)
            Dim FldNum As Integer
            Dim Fld() As String = {ResourceStrings.GetString(2624)}

            FldNum = LineParser.ParseFields(Rec, Tolerances.DataLimitsDelimiter, Fld)
            If FldNum <= 2 Then
                Me.Version = 0
                Me.Active = 0
                Me.Tick.ParseTickmark(ResourceStrings.GetString(50052))
            Else
                ' J is raised before each read, so the indexes run 1, 2, 3 in the order Serialize
                ' writes them; adding a field means changing both methods in step.
                Dim J As Integer = 0
                J += 1
                Me.Version = CInt(ColorConversion.ToDouble2(Fld(J)))
                J += 1
                Me.Active = CInt(ColorConversion.ToDouble2(Fld(J)))
                J += 1
                Me.Tick.ParseTickmark(Fld(J))
            End If

        End Sub

        ''' <summary>Writes Version, Active and the tick in the order ParseText reads them.</summary>
        Friend Function Serialize() As String
            Dim d As String = Tolerances.DataLimitsDelimiter
            Return Version.ToString & d & Active.ToString & d & Tick.SerializeTickmark()
        End Function


        ''' <summary>
        ''' Returns a boxed copy that callers cast back to DataTickmarkStructure. Structure fields go through their own
        ''' Clone and arrays are copied, so the copy shares nothing with the original.
        ''' </summary>
        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim Copy As New DataTickmarkStructure
            With Copy
                .Version = Version
                .Active = Active
                .Tick = DirectCast(Tick.Clone(), Charting.ChartStructures.TickmarkStructure)
            End With
            Return Copy
        End Function
    End Structure

    <Serializable()> _
    Partial Public Structure FillFormatStructure
        Implements ICloneable

        Public FillType As Integer
        Public Fill As ChartStructures.FillStructure
        Public Transparency As Integer
        Public TransparencyType As Integer
        Public Version As Integer

        ''' <summary>
        ''' Reads five fields, indexes 1 to 5: Version, FillType, the nested fill record,
        ''' TransparencyType, then Transparency. Three or fewer fields reset all numbers to 0 and
        ''' parse the fill from the fixed resource record.
        ''' </summary>
        Friend Sub ParseText(ByVal Rec As String)
            Dim FldNum As Integer
            Dim Fld() As String = {ResourceStrings.GetString(2624)}

            FldNum = LineParser.ParseFields(Rec, Tolerances.FillFormatDelimiter, Fld)
            If FldNum <= 3 Then
                Me.Version = 0
                Me.FillType = 0

                Me.Fill.ParseText(ResourceStrings.GetString(50052))

                Me.Transparency = 0
                Me.TransparencyType = 0
            Else
                Dim I As Integer = 0
                I += 1
                Me.Version = CInt(ColorConversion.ToDouble2(Fld(I)))
                I += 1
                Me.FillType = CInt(ColorConversion.ToDouble2(Fld(I)))
                I += 1
                ' The whole third field goes to FillStructure.ParseText, so the nested fill
                ' occupies exactly one field of this record.
                Me.Fill.ParseText(Fld(I))
                I += 1
                ' TransparencyType is read before Transparency here and in Serialize, the reverse
                ' of the declaration order above; keep both methods in step.
                Me.TransparencyType = CInt(ColorConversion.ToDouble2(Fld(I)))
                I += 1
                Me.Transparency = CInt(ColorConversion.ToDouble2(Fld(I)))
            End If

        End Sub

        ''' <summary>
        ''' Writes Version, FillType, the fill, TransparencyType and Transparency in the order
        ''' ParseText reads them.
        ''' </summary>
        Friend Function Serialize() As String
            Dim d As String = Tolerances.FillFormatDelimiter
            Return Version.ToString & d & FillType.ToString & d & Fill.Serialize() & d & TransparencyType.ToString & d & Transparency.ToString
        End Function

        ''' <summary>
        ''' A solid fill of color c with transparency t, stored inline (FillType and
        ''' TransparencyType 0).
        ''' </summary>
        Friend Sub Initialize(ByVal c As System.Drawing.Color, ByVal t As Integer)
            Version = 0
            FillType = 0
            Fill.Initialize(c)
            TransparencyType = 0
            Transparency = t
        End Sub


        ''' <summary>
        ''' Returns a boxed copy that callers cast back to FillFormatStructure. Structure fields go through their own
        ''' Clone and arrays are copied, so the copy shares nothing with the original.
        ''' </summary>
        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim Copy As New FillFormatStructure
            With Copy
                .FillType = FillType
                .Fill = DirectCast(Fill.Clone(), ChartStructures.FillStructure)
                .Transparency = Transparency
                .TransparencyType = TransparencyType
                .Version = Version
            End With
            Return Copy
        End Function
    End Structure

    ''' <summary>
    ''' Holds one FillFormatStructure per group, with Group sized NumGroups + 1 because NumGroups is
    ''' the highest index; Serialize and both Initialize overloads loop from 0 to NumGroups.
    ''' </summary>
    <Serializable()> _
    Public Structure FillGroupsStructure
        Implements ICloneable

        Public Version As Integer
        Public Active As _YesNo
        Public FillDirection As Integer
        ''' <summary>
        ''' ID is copied by Clone but neither ParseText nor Serialize touches it, and the same holds
        ''' for Grp, so neither survives a text round trip.
        ''' </summary>
        Public ID As Integer
        Public NumGroups As Integer
        Public FormatSource As _ObjectFormatSource
        Public Group() As FillFormatStructure
        Public Grp As Integer

        ''' <summary>
        ''' Copies scalars directly and rebuilds Group element by element through
        ''' FillFormatStructure.Clone, sizing the new array by Group's own upper bound rather than
        ''' NumGroups; a Nothing Group stays Nothing in the copy.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim C As New FillGroupsStructure

            C.Version = Version
            C.Active = Active
            C.FillDirection = FillDirection
            C.ID = ID
            C.NumGroups = NumGroups
            C.FormatSource = FormatSource
            C.Grp = Grp

            Dim UBnd As Integer
            Dim I As Integer

            If Group IsNot Nothing Then
                UBnd = Group.GetUpperBound(0)
                ReDim C.Group(UBnd)
                For I = 0 To UBnd
                    C.Group(I) = Group(I).Clone
                Next
            End If

            Return C

        End Function

        Friend Sub Initialize(ByVal Num As Integer, ByVal Back As Color, _
            Optional ByVal NoFillFormat As Boolean = False)
            Dim I As Integer
            Dim Ndx As Integer

            Me.Version = 0
            Me.NumGroups = Num
            ReDim Me.Group(Num)
            For I = 0 To Num
                ' The first group is forced to index 0 so it always takes the background branch; a
                ' later group whose WrapIndex result is 0 also lands there and gets Back.
                Ndx = If(I = 0, 0, MathHelper.WrapIndex(I, Tolerances.GroupTypeCount))
                Select Case Ndx
                    Case 0
                        Group(I).Initialize(Back, 0)
                        ' Unless NoFillFormat is set, the Fill that Initialize just built is
                        ' replaced by a clone of the shared fill at Ndx, while Initialize's
                        ' FillType, TransparencyType and Transparency of 0 remain.
                        If Not NoFillFormat Then Group(I).Fill = Tolerances.FillLists.Fills(Ndx).Clone
                    Case Else
                        Group(I).Initialize(Tolerances.GroupSizeTable.Sizes(Ndx), 0)
                        If Not NoFillFormat Then Group(I).Fill = Tolerances.FillLists.Fills(Ndx).Clone
                End Select
            Next

        End Sub

        ''' <summary>
        ''' Sizes Group by NumType: Group gives GroupTypeCount groups after the background group,
        ''' One gives a single one, and any other NumType leaves NumGroups at its previous value.
        ''' Unlike the other overload, the shared fill is always applied, and FillDirection, Grp and
        ''' FormatSource are set while Active is left untouched.
        ''' </summary>
        Friend Sub Initialize(ByVal NumType As BRAVATRO.Enums._ObjectNumType, ByVal Src As _ObjectFormatSource, _
                              ByVal Back As Color, ByVal FillType As Integer)

            Me.Version = 0
            ' 3 is the same FillDirection that ParseText uses for a short record.
            Me.FillDirection = 3
            Me.Grp = 0
            Me.FormatSource = Src

            Dim Ndx As Integer
            Dim I As Integer

            Select Case NumType
                Case _ObjectNumType.Group
                    Me.NumGroups = Tolerances.GroupTypeCount
                Case _ObjectNumType.One
                    Me.NumGroups = 1
            End Select

            ' ReDim without Preserve drops the old groups; with NumGroups = 1 the array has two
            ' entries, 0 for the background and 1 for the first table color.
            ReDim Me.Group(Me.NumGroups)
            For I = 0 To Me.NumGroups
                Ndx = If(I = 0, 0, MathHelper.WrapIndex(I, Tolerances.GroupTypeCount))
                Select Case Ndx
                    Case 0
                        Me.Group(I).Initialize(Back, FillType)
                        Me.Group(I).Fill = Tolerances.FillLists.Fills(Ndx).Clone
                    Case Else
                        Me.Group(I).Initialize(Tolerances.GroupSizeTable.Sizes(Ndx), FillType)
                        Me.Group(I).Fill = Tolerances.FillLists.Fills(Ndx).Clone
                End Select
            Next

        End Sub

        ''' <summary>
        ''' Header fields 1 to 5 are Version, Active, FillDirection, NumGroups and FormatSource, and
        ''' each later field is one whole FillFormatStructure record. Three or fewer fields give an
        ''' inactive default with FillDirection 3, FormatSource Multiple and two groups, both parsed
        ''' from the fixed resource record.
        ''' </summary>
        Friend Sub ParseText(ByVal Rec As String)
            Dim I As Integer
            Dim FldNum As Integer
            Dim Fld() As String = {ResourceStrings.GetString(2624)}

            FldNum = LineParser.ParseFields(Rec, Tolerances.FillGroupsDelimiter, Fld)
            If FldNum <= 3 Then
                Me.Version = 0
                Me.Active = _YesNo.No
                Me.FillDirection = 3
                Me.NumGroups = 1
                Me.FormatSource = _ObjectFormatSource.Multiple
                ReDim Me.Group(Me.NumGroups)
                For I = 0 To Me.NumGroups
                    With Me.Group(I)
                        .ParseText(ResourceStrings.GetString(50052))
                    End With
                Next
            Else
                Dim J As Integer = 0
                J += 1
                Me.Version = CInt(ColorConversion.ToDouble2(Fld(J)))
                J += 1
                Me.Active = CType(ColorConversion.ToDouble2(Fld(J)), _YesNo)
                J += 1
                Me.FillDirection = CInt(ColorConversion.ToDouble2(Fld(J)))
                J += 1
                Me.NumGroups = CInt(ColorConversion.ToDouble2(Fld(J)))
                J += 1
                Me.FormatSource = CType(ColorConversion.ToDouble2(Fld(J)), _ObjectFormatSource)
                ' Clamps NumGroups so the loop never reads past the last field: with J at 5,
                ' groups occupy fields 6 to the upper bound U, so the highest group index is U -
                ' 6. Example: U = 8 gives fields 6, 7 and 8, so a stored NumGroups of 10 becomes 2
                ' and three groups are read; U = 5 gives -1, an empty Group array and no loop
                ' passes.
                Me.NumGroups = Math.Max(-1, Math.Min(Me.NumGroups, Fld.GetUpperBound(0) - J - 1))
                ReDim Me.Group(Me.NumGroups)
                For I = 0 To Me.NumGroups
                    J += 1
                    Me.Group(I).ParseText(Fld(J))
                Next
            End If

        End Sub

        ''' <summary>
        ''' Writes the five header values, with the enums as their integer values, then NumGroups +
        ''' 1 group records; Group must already reach index NumGroups or the loop fails.
        ''' </summary>
        Friend Function Serialize() As String
            Dim D As String = Tolerances.FillGroupsDelimiter
            Dim S As String

            S = Me.Version.ToString
            S = S & D & CInt(Me.Active).ToString
            S = S & D & Me.FillDirection.ToString
            S = S & D & Me.NumGroups.ToString
            S = S & D & CInt(Me.FormatSource).ToString

            Dim I As Integer
            For I = 0 To Me.NumGroups
                S = S & D & Me.Group(I).Serialize
            Next

            Return S

        End Function

    End Structure

    Partial Public Structure DataLimitsMosaicType
        Public Version As Integer
        Public NumFactor1 As Integer
        Public NumFactor2 As Integer
        Public NumFactor3 As Integer
        Public NumFactor4 As Integer

        ''' <summary>
        ''' Reads Version and the four NumFactor values from fields 1 to 5 of a DataLimitsDelimiter
        ''' record; four or fewer fields set all five to 0.
        ''' </summary>
        Friend Sub ParseText(ByVal Rec As String)
            Dim FldNum As Integer
            Dim Fld() As String = {ResourceStrings.GetString(2624)}

            FldNum = LineParser.ParseFields(Rec, Tolerances.DataLimitsDelimiter, Fld)
            If FldNum <= 4 Then
                Me.Version = 0
                Me.NumFactor1 = 0
                Me.NumFactor2 = 0
                Me.NumFactor3 = 0
                Me.NumFactor4 = 0
            Else
                Dim J As Integer = 0
                J += 1
                Me.Version = CInt(ColorConversion.ToDouble2(Fld(J)))
                J += 1
                Me.NumFactor1 = CInt(ColorConversion.ToDouble2(Fld(J)))
                J += 1
                Me.NumFactor2 = CInt(ColorConversion.ToDouble2(Fld(J)))
                J += 1
                Me.NumFactor3 = CInt(ColorConversion.ToDouble2(Fld(J)))
                J += 1
                Me.NumFactor4 = CInt(ColorConversion.ToDouble2(Fld(J)))
            End If

        End Sub

    End Structure

    ''' <summary>
    ''' Only the nine values handled by ParseText and Serialize take part in the text record;
    ''' MaxXDensity, XMax, XMin and XY are neither read nor written there, so parsing keeps their
    ''' current values.
    ''' </summary>
    <Serializable()> _
   Public Structure DensityTraceType

        Public Version As Integer
        Public BarWidth As BarWidthType
        Public DensityPercent As Double
        Public DSum As Double
        Public MaxDensity As Double
        Public MaxXDensity As Double
        Public NumDensities As Integer
        Public TraceDone As Integer
        Public Type As Integer
        Public Wide As Double
        Public XMax As Double
        Public XMin As Double
        Public XY(,) As RangeDefinitions.DensityPoint

#Region "Read/Write Setup Record"

        ''' <summary>
        ''' Reads nine fields from index 1: Version, the nested bar width record, DensityPercent,
        ''' DSum, MaxDensity, NumDensities, TraceDone, Type and Wide. Eight or fewer fields give
        ''' defaults: DensityPercent 5, MaxDensity 5, NumDensities 10, Wide 1, the other numbers 0,
        ''' and the bar width parsed from the fixed resource record.
        ''' </summary>
        Friend Sub ParseText(ByVal Rec As String)
            Dim FldNum As Integer
            Dim Fld() As String = {ResourceStrings.GetString(2624)}

            FldNum = LineParser.ParseFields(Rec, Tolerances.DensityDelimiter, Fld)
            If FldNum <= 8 Then
                Me.Version = 0
                Me.BarWidth.ParseFields(ResourceStrings.GetString(50052))
                Me.DensityPercent = 5
                Me.DSum = 0
                Me.MaxDensity = 5
                Me.NumDensities = 10
                Me.TraceDone = 0
                Me.Type = 0
                Me.Wide = 1
            Else
                Dim J As Integer = 0
                J += 1
                Me.Version = CInt(ColorConversion.ToDouble2(Fld(J)))
                J += 1
                Me.BarWidth.ParseFields(Fld(J))
                J += 1
                Me.DensityPercent = ColorConversion.ToDouble2(Fld(J))
                J += 1
                Me.DSum = ColorConversion.ToDouble2(Fld(J))
                J += 1
                Me.MaxDensity = ColorConversion.ToDouble2(Fld(J))
                J += 1
                Me.NumDensities = CInt(ColorConversion.ToDouble2(Fld(J)))
                J += 1
                Me.TraceDone = CInt(ColorConversion.ToDouble2(Fld(J)))
                J += 1
                Me.Type = CInt(ColorConversion.ToDouble2(Fld(J)))
                J += 1
                Me.Wide = ColorConversion.ToDouble2(Fld(J))
            End If

        End Sub

        ''' <summary>
        ''' Writes the same nine values in ParseText's order, with the bar width as one nested
        ''' field.
        ''' </summary>
        Friend Function Serialize() As String
            Dim D As String = Tolerances.DensityDelimiter
            Dim S As String

            S = Me.Version.ToString
            S = S & D & Me.BarWidth.Serialize
            S = S & D & Me.DensityPercent.ToString
            S = S & D & Me.DSum.ToString
            S = S & D & Me.MaxDensity.ToString
            S = S & D & Me.NumDensities.ToString
            S = S & D & Me.TraceDone.ToString
            S = S & D & Me.Type.ToString
            S = S & D & Me.Wide.ToString

            Return S

        End Function

#End Region

    End Structure

    Partial Public Structure FillStyleList
        Implements ICloneable

        ''' <summary>
        ''' ItemCount is the highest index of Fills, so every method that sizes Fills gives it
        ''' ItemCount + 1 entries.
        ''' </summary>
        Public Version3 As Integer
        Public ItemCount As Integer
        Public Fills() As ChartStructures.FillStructure

        ''' <summary>One solid fill per group (indices 0 to GroupTypeCount) in the group's default color.</summary>
        Friend Sub SetDefaultFills()
            Me.Version3 = 0
            Me.ItemCount = Tolerances.GroupTypeCount
            ReDim Me.Fills(Me.ItemCount)
            For I As Integer = 0 To Me.ItemCount
                ' Each fill takes the GroupSizeTable entry at its own index, so fill 0 uses entry
                ' 0 rather than a background color.
                Me.Fills(I).Initialize(Tolerances.GroupSizeTable.Sizes(I))
            Next
        End Sub

        ''' <summary>Writes the count and then each fill under the keys LoadDefault reads.</summary>
        Friend Sub SaveFills()
            DpiScaler.WriteSetting(DpiScaler.ConfigScope.Standard, ResourceStrings.GetString(533709), ResourceStrings.GetString(513502), Me.ItemCount.ToString, True)
            For I As Integer = 0 To Me.ItemCount
                ' Trim(CStr(I)) turns index 3 into "3", which is appended to the fixed prefix to
                ' form the same key LoadDefault builds for fill 3.
                DpiScaler.WriteSetting(DpiScaler.ConfigScope.Standard, ResourceStrings.GetString(533709), ResourceStrings.GetString(8480) & Trim(CStr(I)), Me.Fills(I).Serialize, True)
            Next
        End Sub


        ''' <summary>
        ''' Reads the stored count from the Default2 scope, passing a fixed resource string as
        ''' ReadSetting's fallback argument. When the returned Value equals that same string, the
        ''' list is rebuilt by SetDefaultFills and written back by SaveFills; otherwise the count
        ''' becomes the highest index and each fill is loaded by ColorConversion.LoadFill from its
        ''' indexed key.
        ''' </summary>
        Friend Sub LoadDefault()
            Dim Count As Integer
            Dim Value As String
            Dim Key As String
            Dim I As Integer

            Value = DpiScaler.ReadSetting(DpiScaler.ConfigScope.Default2, ResourceStrings.GetString(533709), _
                ResourceStrings.GetString(513502), ResourceStrings.GetString(5584), 500)
            Count = CInt(Value)
            Select Case Value
                Case ResourceStrings.GetString(5584)
                    SetDefaultFills()
                    SaveFills()
                Case Else
                    Me.Version3 = 0
                    ' Count is used directly as ItemCount, so a stored 5 loads six fills under
                    ' keys 0 to 5.
                    Me.ItemCount = Count
                    ReDim Me.Fills(Me.ItemCount)
                    For I = 0 To Me.ItemCount
                        Key = ResourceStrings.GetString(8480) & Trim(CStr(I))
                        ColorConversion.LoadFill(ResourceStrings.GetString(533709), Key, Me.Fills(I))
                    Next
            End Select

        End Sub

        ''' <summary>The text ParseText reads: version, count, then each fill, separated by FillListDelimiter.</summary>
        Friend Function Serialize() As String
            Dim D As String = Tolerances.FillListDelimiter
            Dim S As String = Me.Version3.ToString & D & Me.ItemCount.ToString
            For I As Integer = 0 To Me.ItemCount
                S = S & D & Me.Fills(I).Serialize()
            Next
            Return S
        End Function

        ''' <summary>
        ''' Reads Version3 and ItemCount from fields 1 and 2, then one fill record per later field.
        ''' Three or fewer fields do not reset the list from text; they call LoadDefault, which
        ''' reads settings and may write them.
        ''' </summary>
        Friend Sub ParseText(ByVal Rec As String)
            Dim I As Integer
            Dim FldNum As Integer
            Dim Fld() As String = {ResourceStrings.GetString(2624)}

            FldNum = LineParser.ParseFields(Rec, Tolerances.FillListDelimiter, Fld)
            If FldNum <= 3 Then
                LoadDefault()
            Else
                Dim J As Integer = 0
                J += 1
                Me.Version3 = CInt(ColorConversion.ToDouble2(Fld(J)))
                J += 1
                Me.ItemCount = CInt(ColorConversion.ToDouble2(Fld(J)))
                ' Clamps ItemCount to the fills actually present: with J at 2 the fills sit in
                ' fields 3 to the upper bound U, so the highest index is U - 3. Example: U = 6
                ' gives four fills and turns a stored ItemCount of 9 into 3; U = 2 gives -1 and an
                ' empty Fills array.
                Me.ItemCount = Math.Max(-1, Math.Min(Me.ItemCount, Fld.GetUpperBound(0) - J - 1))
                ReDim Me.Fills(Me.ItemCount)
                For I = 0 To Me.ItemCount
                    J += 1
                    Me.Fills(I).ParseText(Fld(J))
                Next
            End If

        End Sub


        ''' <summary>
        ''' Returns a boxed copy that callers cast back to FillStyleList. Structure fields go through their own
        ''' Clone and arrays are copied, so the copy shares nothing with the original.
        ''' </summary>
        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim Copy As New FillStyleList
            With Copy
                .Version3 = Version3
                .ItemCount = ItemCount
                If Fills IsNot Nothing Then
                    ' The copy is sized by Fills' own upper bound rather than ItemCount, so it has
                    ' the source's length even when the two disagree.
                    ReDim .Fills(Fills.GetUpperBound(0))
                    For I As Integer = 0 To Fills.GetUpperBound(0)
                        .Fills(I) = DirectCast(Fills(I).Clone(), ChartStructures.FillStructure)
                    Next
                End If
            End With
            Return Copy
        End Function
    End Structure

    Partial Public Structure SymbolList
        Implements ICloneable
        ''' <summary>The text ParseSymbol reads: version, highest index, then each symbol, separated by SymbolSeparator.</summary>
        Friend Function Serialize() As String
            ' With Count2 = 2 the text is the version, then 2, then symbols 0, 1 and 2; Symbols2
            ' must reach index Count2 or the loop fails.
            Dim D As String = ReportSettings.SymbolSeparator
            Dim S As String = Me.Version2.ToString & D & Me.Count2.ToString
            For I As Integer = 0 To CInt(Me.Count2)
                S = S & D & Me.Symbols2(I).SerializeToString()
            Next
            Return S
        End Function


        Public Version2 As Integer
        Public Count2 As Integer
        Public Symbols2() As ChartStructures.SymbolStructure

    End Structure

End Module
End Namespace
