' Holds the settings for chart text lines and symbols, converts them to and from delimited
' strings, and measures the space a line's text takes. Each structure's SerializeToString joins
' its fields with a separator in a fixed order. Its ParseFromString splits the string with
' LineParser.ParseFields and reads the fields back in the same order, starting at V(1). When the
' field count is too small for a part, that part gets fixed defaults. TextLineStructure keeps two
' layout entries, 0 and 1, in parallel arrays, and LayType picks the active one. ParseFromString,
' called directly or through Initialize, allocates those arrays, so it must run before ResetLayout
' or SetJustifiedLayout index them.
Imports BRAVATRO.Enums

Namespace Charting
Partial Module ChartStructures


    Partial Public Structure SymbolStructure
        Implements ICloneable

        ''' <summary>
        ''' Reads the fields in the order SerializeToString writes them, and the count N decides how
        ''' much is read. N of 9 or less resets the symbol through Initialize(-3, Color.LightGray).
        ''' N of 10 reads the ten base fields. N of 11 or 12 also reads the two transparencies, 13
        ''' adds the shape type, and 14 or more adds the character set, code page and alphabet.
        ''' Values beyond the count are set to 0, so shorter strings still load.
        ''' </summary>
        Friend Sub ParseFromString(ByVal InString As String)
            Dim V() As String
            Dim N As Integer
            Dim I As Integer
            ReDim V(0)
            ' Fields below are read from V(1) upward, so V(0) is never read as a field by this
            ' method.
            V(0) = ResourceStrings.GetString(2624)

            ' N is the count that ParseFields returns, and every later branch compares against it
            ' to decide which fields exist.
            N = LineParser.ParseFields(InString, Tolerances.SymbolSeparator, V)

            ' Example: N = 9 takes this branch and ignores every field, while N = 10 goes on to
            ' read V(1) through V(10).
            If N <= 9 Then
                'appears to be the lite verion of symbol
                Initialize(-3, Color.LightGray)
            Else
                I = 0

                I = I + 1
                Version = CInt(ColorConversion.ToDouble2(V(I)))
                I = I + 1
                BorderWidth = CInt(ColorConversion.ToDouble2(V(I)))
                I = I + 1
                FontSize = CInt(ColorConversion.ToDouble2(V(I)))
                I = I + 1
                PcntSize = CInt(ColorConversion.ToDouble2(V(I)))
                I = I + 1
                Radius = CInt(ColorConversion.ToDouble2(V(I)))
                I = I + 1
                ' Turns the single ARGB integer written by ToArgb back into a Color, alpha
                ' included.
                BorderColor = Color.FromArgb(CInt(ColorConversion.ToDouble2(V(I))))
                I = I + 1
                Shape.Value = CInt(ColorConversion.ToDouble2(V(I)))
                I = I + 1
                Shape.FontName = V(I)
                I = I + 1
                Shape.Text = V(I)
                I = I + 1
                ' The fill is stored as one field and handed whole to Fill.Deserialize.
                Fill.Deserialize(V(I))

                ' Strings with exactly ten fields carry no transparencies, so both are taken as 0.
                If N <= 10 Then
                    BorderColorTransparency = 0
                    FillTransparency = 0
                Else
                    I = I + 1
                    BorderColorTransparency = CInt(ColorConversion.ToDouble2(V(I)))
                    I = I + 1
                    FillTransparency = CInt(ColorConversion.ToDouble2(V(I)))
                    ' With 11 or 12 fields the string ends after the transparencies, so all four
                    ' shape encoding values fall back to 0.
                    If N <= 12 Then
                        Shape.ShapeType = 0
                        Shape.CharacterSet = 0
                        Shape.CodePage = 0
                        Shape.Alphabet = 0
                    Else
                        I = I + 1
                        Shape.ShapeType = CInt(ColorConversion.ToDouble2(V(I)))
                        ' Exactly 13 fields carry the shape type but not the three encoding values
                        ' that follow it.
                        If N <= 13 Then
                            Shape.CharacterSet = 0
                            Shape.CodePage = 0
                            Shape.Alphabet = 0
                        Else
                            I = I + 1
                            Shape.CharacterSet = CInt(ColorConversion.ToDouble2(V(I)))
                            I = I + 1
                            Shape.CodePage = CInt(ColorConversion.ToDouble2(V(I)))
                            I = I + 1
                            Shape.Alphabet = CInt(ColorConversion.ToDouble2(V(I)))
                        End If
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Always writes all sixteen fields in the order ParseFromString reads them, so a string
        ''' made here takes the parser's fullest branch. FontName and Text are joined in as they
        ''' are, with no escaping done here.
        ''' </summary>
        Friend Function SerializeToString() As String
            Dim Del As String
            Dim InString As String
            Del = Tolerances.SymbolSeparator

            InString = Version.ToString
            InString = InString & Del & BorderWidth.ToString
            InString = InString & Del & FontSize.ToString
            InString = InString & Del & PcntSize.ToString
            InString = InString & Del & Radius.ToString
            ' ToArgb packs alpha, red, green and blue into one Integer. An opaque color has alpha
            ' 255 in the top byte, so the number written is negative.
            InString = InString & Del & BorderColor.ToArgb.ToString
            InString = InString & Del & Shape.Value.ToString
            InString = InString & Del & Shape.FontName
            InString = InString & Del & Shape.Text
            InString = InString & Del & Fill.Serialize
            InString = InString & Del & BorderColorTransparency.ToString
            InString = InString & Del & FillTransparency.ToString
            InString = InString & Del & Shape.ShapeType.ToString
            InString = InString & Del & Shape.CharacterSet.ToString
            InString = InString & Del & Shape.CodePage.ToString
            InString = InString & Del & Shape.Alphabet.ToString

            Return InString

        End Function
    End Structure

    <Serializable()> _
    Partial Public Structure TextLineStructure
        Implements ICloneable
        ''' <summary>
        ''' The fields down to Transparency hold one value for the whole line. Each array below
        ''' holds two layout entries, index 0 and index 1, and LayType names the entry that a preset
        ''' writes.
        ''' </summary>
        Public Version As Integer

        Public Active As Integer
        Public Color As Integer
        Public Font As FontType
        Public LayType As Integer
        Public Text As String
        ''' <summary>
        ''' Clone copies TextTemp, but SerializeToString does not write it and ParseFromString does
        ''' not read it, so it is lost in a round trip through the string form.
        ''' </summary>
        Public TextTemp As String

        Public Transparency As Integer

        ''' <summary>
        ''' Every array here is Nothing in a new structure until Init_Lite allocates it, and
        ''' indexing before then throws NullReferenceException.
        ''' </summary>
        Public HortAlign() As Integer
        Public LocationH() As String
        Public LocationV() As String
        Public MarginAbove() As Integer
        Public MarginBelow() As Integer
        Public Rotation() As Integer
        Public ShiftH() As Integer
        Public ShiftV() As Integer
        Public VertAlign() As Integer
        Public VertPosition() As Integer

        ''' <summary>
        ''' Assigning a structure copies its array fields only as references, so two copies would
        ''' share the same layout arrays. Clone gives the new line its own arrays and a font from
        ''' Font.Clone, so later edits to one line do not show in the other. Arrays that are Nothing
        ''' stay Nothing in the copy.
        ''' </summary>
        Friend Function Clone() As Object Implements System.ICloneable.Clone
            Dim _TextLine As New TextLineStructure
            With _TextLine
                .Version = Me.Version
                .Active = Me.Active
                .Color = Me.Color
                .Font = DirectCast(Me.Font.Clone(), FontType)
                .LayType = Me.LayType
                .Text = Me.Text
                .TextTemp = Me.TextTemp
                .Transparency = Me.Transparency
                If Me.HortAlign IsNot Nothing Then .HortAlign = DirectCast(Me.HortAlign.Clone, Integer())
                If Me.LocationH IsNot Nothing Then .LocationH = DirectCast(Me.LocationH.Clone, String())
                If Me.LocationV IsNot Nothing Then .LocationV = DirectCast(Me.LocationV.Clone, String())
                If Me.MarginAbove IsNot Nothing Then .MarginAbove = DirectCast(Me.MarginAbove.Clone, Integer())
                If Me.MarginBelow IsNot Nothing Then .MarginBelow = DirectCast(Me.MarginBelow.Clone, Integer())
                If Me.Rotation IsNot Nothing Then .Rotation = DirectCast(Me.Rotation.Clone, Integer())
                If Me.ShiftH IsNot Nothing Then .ShiftH = DirectCast(Me.ShiftH.Clone, Integer())
                If Me.ShiftV IsNot Nothing Then .ShiftV = DirectCast(Me.ShiftV.Clone, Integer())
                If Me.VertAlign IsNot Nothing Then .VertAlign = DirectCast(Me.VertAlign.Clone, Integer())
                If Me.VertPosition IsNot Nothing Then .VertPosition = DirectCast(Me.VertPosition.Clone, Integer())
            End With
            Return _TextLine
        End Function
        ''' <summary>
        ''' Needs every layout array to hold indices 0 and 1. Shifts and locations are cleared for
        ''' both entries. The preset then picks LayType and writes rotation, alignment and margins
        ''' only at that index, so the other entry keeps its values. A LineType outside 0 to 16
        ''' clears only the shifts and locations and leaves LayType as it was.
        ''' </summary>
        ''' <summary>
        ''' Makes the two layout entries (0 and 1) that ParseFromString and ResetLayout fill.
        ''' </summary>
        Private Sub Init_Lite()
            ' ReDim without Preserve replaces the arrays with new zeroed ones. Any structure copy
            ' that shared the old arrays keeps its values, and these entries start at 0 or
            ' Nothing.
            ReDim HortAlign(1), LocationH(1), LocationV(1), MarginAbove(1), MarginBelow(1)
            ReDim Rotation(1), ShiftH(1), ShiftV(1), VertAlign(1), VertPosition(1)
        End Sub

        ''' <summary>
        ''' An inactive, empty line with the default font and both layout entries zeroed, as
        ''' ParseFromString gives for an empty string. Clear, Ini, LL_TextLineDefault, Reset and
        ''' InitializeText without arguments are the same.
        ''' </summary>
        Friend Sub Initialize()
            ParseFromString("")
        End Sub

        Friend Sub Clear()
            Initialize()
        End Sub

        Friend Sub Ini()
            Initialize()
        End Sub

        Friend Sub LL_TextLineDefault()
            Initialize()
        End Sub

        Friend Sub Reset()
            Initialize()
        End Sub

        Friend Sub InitializeText()
            Initialize()
        End Sub

        ''' <summary>
        ''' A default line (see Initialize) with Active set to a and the text t. The many names
        ''' below are the ones the callers use for this setting.
        ''' </summary>
        Friend Sub SetText(ByVal a As Integer, ByVal t As String)
            ' Initialize runs first so every other field is reset, and only Active and Text carry
            ' the arguments. A Nothing text is kept as is and serializes as an empty field,
            ' because & treats Nothing as an empty string.
            Initialize()
            Active = a
            Text = t
        End Sub

        Friend Sub SetLabel(ByVal a As Integer, ByVal t As String)
            SetText(a, t)
        End Sub

        Friend Sub SetTitle(ByVal a As Integer, ByVal t As String)
            SetText(a, t)
        End Sub

        Friend Sub SetLabelText(ByVal a As Integer, ByVal t As String)
            SetText(a, t)
        End Sub

        Friend Sub SetTitleText(ByVal a As Integer, ByVal t As String)
            SetText(a, t)
        End Sub

        Friend Sub SetCaption(ByVal a As Integer, ByVal t As String)
            SetText(a, t)
        End Sub

        Friend Sub SetCondition(ByVal a As Integer, ByVal t As String)
            SetText(a, t)
        End Sub

        Friend Sub [Set](ByVal a As Integer, ByVal t As String)
            SetText(a, t)
        End Sub

        Friend Sub Init(ByVal a As Integer, ByVal t As String)
            SetText(a, t)
        End Sub

        Friend Sub InitText(ByVal a As Integer, ByVal t As String)
            SetText(a, t)
        End Sub

        Friend Sub InitializeLabel(ByVal a As Integer, ByVal t As String)
            SetText(a, t)
        End Sub

        Friend Sub Erase_LabelText(ByVal a As Integer, ByVal t As String)
            SetText(a, t)
        End Sub

        Friend Sub InitLabel(ByVal a As Integer, ByVal t As String)
            SetText(a, t)
        End Sub

        Friend Sub InitRefLabel(ByVal a As Integer, ByVal t As String)
            SetText(a, t)
        End Sub

        Friend Sub InitializeRefLabel(ByVal a As Integer, ByVal t As String)
            SetText(a, t)
        End Sub

        Friend Sub InitializeLegendLabel(ByVal a As Integer, ByVal t As String)
            SetText(a, t)
        End Sub

        Friend Sub InitializeText(ByVal a As Integer, ByVal t As String)
            SetText(a, t)
        End Sub

        Friend Sub FormDefaults(ByVal a As Integer, ByVal t As String)
            SetText(a, t)
        End Sub

        Friend Sub ResetText(ByVal a As Integer, ByVal t As String)
            SetText(a, t)
        End Sub

        Friend Sub ResetLabels(ByVal a As Integer, ByVal t As String)
            SetText(a, t)
        End Sub

        Friend Sub SetValue(ByVal a As Integer, ByVal t As String)
            SetText(a, t)
        End Sub

        Friend Sub SetNote(ByVal a As Integer, ByVal t As String)
            SetText(a, t)
        End Sub

        Friend Sub SetRefLabel(ByVal a As Integer, ByVal t As String)
            SetText(a, t)
        End Sub

        Friend Sub SetEntryText(ByVal a As Integer, ByVal t As String)
            SetText(a, t)
        End Sub

        Friend Sub AssignText(ByVal a As Integer, ByVal t As String)
            SetText(a, t)
        End Sub

        Friend Sub CopyX(ByVal a As Integer, ByVal t As String)
            SetText(a, t)
        End Sub

        Friend Sub Erase_TextLineStructure(ByVal a As Integer, ByVal t As String)
            SetText(a, t)
        End Sub

        ''' <summary>
        ''' ApplyStyle, SetFontPtr and Reset with a number lay the line out as ResetLayout does for
        ''' that line type.
        ''' </summary>
        Friend Sub ApplyStyle(ByVal LineType As Integer)
            ResetLayout(LineType)
        End Sub

        Friend Sub SetFontPtr(ByVal LineType As Integer)
            ResetLayout(LineType)
        End Sub

        Friend Sub Reset(ByVal LineType As Integer)
            ResetLayout(LineType)
        End Sub

        ''' <summary>Serialize and Deserialize are the names some callers use.</summary>
        Friend Function Serialize() As String
            Return SerializeToString()
        End Function

        Friend Sub Deserialize(ByVal InString As String)
            ParseFromString(InString)
        End Sub

        ''' <summary>
        ''' The arrays must already hold indices 0 and 1, which ParseFromString provides. Example:
        ''' LineType 13 sets LayType 0 and writes rotation 0, both alignments 1, margin above 6 and
        ''' margin below 23 into entry 0. Entry 1 keeps its rotation, alignments and margins.
        ''' VertPosition is never changed by any preset.
        ''' </summary>
        Friend Sub ResetLayout(ByVal LineType As Integer)

            ShiftH(0) = 0
            ShiftV(0) = 0
            LocationH(0) = 0
            LocationV(0) = 0

            ShiftH(1) = 0
            ShiftV(1) = 0
            LocationH(1) = 0
            LocationV(1) = 0

            ' Cases 5 and 6 set identical values, and cases 7 and 15 differ only in VertAlign.
            ' Cases 3, 8 and 14 are the only presets that select entry 1.
            Select Case LineType
                Case 0 'Standard
                    LayType = 0
                    Rotation(LayType) = 0
                    HortAlign(LayType) = 0
                    VertAlign(LayType) = 0
                    MarginAbove(LayType) = 0
                    MarginBelow(LayType) = 0
                Case 1
                    LayType = 0
                    Rotation(LayType) = 0
                    HortAlign(LayType) = 1
                    VertAlign(LayType) = 1
                    MarginAbove(LayType) = 0
                    MarginBelow(LayType) = 0

                Case 2
                    LayType = 0
                    Rotation(LayType) = 0
                    HortAlign(LayType) = 1
                    VertAlign(LayType) = 1
                    MarginAbove(LayType) = 6
                    MarginBelow(LayType) = 6

                Case 3
                    LayType = 1
                    Rotation(LayType) = 0
                    HortAlign(LayType) = 1
                    VertAlign(LayType) = 1
                    MarginAbove(LayType) = 3
                    MarginBelow(LayType) = 3
                Case 4
                    LayType = 0
                    Rotation(LayType) = 0
                    HortAlign(LayType) = 2
                    VertAlign(LayType) = 1
                    MarginAbove(LayType) = 3
                    MarginBelow(LayType) = 3


                Case 5
                    LayType = 0
                    Rotation(LayType) = 0
                    HortAlign(LayType) = 1
                    VertAlign(LayType) = 0
                    MarginAbove(LayType) = 6
                    MarginBelow(LayType) = 6

                Case 6
                    LayType = 0
                    Rotation(LayType) = 0
                    HortAlign(LayType) = 1
                    VertAlign(LayType) = 0
                    MarginAbove(LayType) = 6
                    MarginBelow(LayType) = 6

                Case 7
                    LayType = 0
                    Rotation(LayType) = 2
                    HortAlign(LayType) = 1
                    VertAlign(LayType) = 0
                    MarginAbove(LayType) = 6
                    MarginBelow(LayType) = 6

                Case 8
                    LayType = 1
                    Rotation(LayType) = 0
                    HortAlign(LayType) = 1
                    VertAlign(LayType) = 0
                    MarginAbove(LayType) = 6
                    MarginBelow(LayType) = 6

                Case 9
                    LayType = 0
                    Rotation(LayType) = 3
                    HortAlign(LayType) = 1
                    VertAlign(LayType) = 0
                    MarginAbove(LayType) = 6
                    MarginBelow(LayType) = 6

                Case 10
                    LayType = 0
                    Rotation(LayType) = 0
                    HortAlign(LayType) = 2
                    VertAlign(LayType) = 1
                    MarginAbove(LayType) = 6
                    MarginBelow(LayType) = 6

                Case 11
                    LayType = 0
                    Rotation(LayType) = 0
                    HortAlign(LayType) = 2
                    VertAlign(LayType) = 1
                    MarginAbove(LayType) = 3
                    MarginBelow(LayType) = 3

                Case 12
                    LayType = 0
                    Rotation(LayType) = 0
                    HortAlign(LayType) = 1
                    VertAlign(LayType) = 1
                    MarginAbove(LayType) = 3
                    MarginBelow(LayType) = 3
                Case 13
                    LayType = 0
                    Rotation(LayType) = 0
                    HortAlign(LayType) = 1
                    VertAlign(LayType) = 1
                    MarginAbove(LayType) = 6
                    MarginBelow(LayType) = 23
                Case 14
                    LayType = 1
                    Rotation(LayType) = 0
                    HortAlign(LayType) = 1
                    VertAlign(LayType) = 1
                    MarginAbove(LayType) = 6
                    MarginBelow(LayType) = 6
                Case 15
                    LayType = 0
                    Rotation(LayType) = 2
                    HortAlign(LayType) = 1
                    VertAlign(LayType) = 1
                    MarginAbove(LayType) = 6
                    MarginBelow(LayType) = 6

                Case 16 'Comment
                    LayType = 0
                    Rotation(LayType) = 0
                    HortAlign(LayType) = 0
                    VertAlign(LayType) = 1
                    MarginAbove(LayType) = 10
                    MarginBelow(LayType) = 0

            End Select

        End Sub
        ''' <summary>
        ''' Selects entry 1 through LayType but writes the rotation, alignments and margins into
        ''' entry 0, and sets only entry 1's rotation to 0. The rest of entry 1 keeps its values.
        ''' The enum arguments are stored as their integer values, and both layout entries must
        ''' already be allocated, as in ResetLayout.
        ''' </summary>
        Friend Sub SetJustifiedLayout(ByVal RadiusType As AxisBuilder.LabelPosition, Optional ByVal dXRot As AxisBuilder.LabelRotation = AxisBuilder.LabelRotation.Horizontal, Optional ByVal L1Just As _Justification = _Justification.Center, Optional ByVal L2Just As _Justification = _Justification.Center)
            ShiftH(0) = 0
            ShiftV(0) = 0
            LocationH(0) = 0
            LocationV(0) = 0

            ShiftH(1) = 0
            ShiftV(1) = 0
            LocationH(1) = 0
            LocationV(1) = 0

            LayType = 1
            Rotation(0) = dXRot
            HortAlign(0) = L1Just
            VertAlign(0) = L2Just
            Rotation(1) = 0

            ' Example: YAxisTitle gives entry 0 margins of 5 above and 5 below. A position named
            ' in no case leaves entry 0's margins as they were.
            Select Case RadiusType
                Case AxisBuilder.LabelPosition.XAxisTitle
                    MarginAbove(0) = 5
                    MarginBelow(0) = 5
                Case AxisBuilder.LabelPosition.YAxisTitle
                    MarginAbove(0) = 5
                    MarginBelow(0) = 5
                Case AxisBuilder.LabelPosition.RadiusAxisTitle, AxisBuilder.LabelPosition.XAxisTicLabels, AxisBuilder.LabelPosition.YAxisTicLabels
                    MarginAbove(0) = 6
                    MarginBelow(0) = 6
                Case AxisBuilder.LabelPosition.RadiusAxisTicLabels, AxisBuilder.LabelPosition.BaseAxisTicLabels, AxisBuilder.LabelPosition.AngleAxisTicLabels
                    MarginAbove(0) = 2
                    MarginBelow(0) = 2
            End Select

        End Sub
        ''' <summary>
        ''' Reads the 27 fields SerializeToString writes: seven line values, then ten per layout
        ''' entry, with entry 0 first. One field or none yields the empty default line, and TextTemp
        ''' is left untouched in either case.
        ''' </summary>
        Friend Sub ParseFromString(ByVal InString As String)
            Dim V() As String
            Dim N As Integer
            Dim I As Integer
            ReDim V(0)
            V(0) = ResourceStrings.GetString(2624)

            N = LineParser.ParseFields(InString, Tolerances.LineSeparator, V)

            ' Allocating here means arrays from an earlier state, possibly shared with a structure
            ' copy, are replaced rather than written into.
            Init_Lite()

            ' A count of one or less is treated as no saved line. Every value gets its default,
            ' the font is loaded from a resource string, and both locations become empty strings.
            If N <= 1 Then
                Version = 0
                Active = 0
                Color = 0
                Font.Deserialize(ResourceStrings.GetString(50052))
                Text = ""
                Transparency = 0

                LayType = 0
                HortAlign(0) = 0
                LocationH(0) = ""
                LocationV(0) = ""
                MarginAbove(0) = 0
                MarginBelow(0) = 0
                Rotation(0) = 0
                ShiftH(0) = 0
                ShiftV(0) = 0
                VertAlign(0) = 0
                VertPosition(0) = 0

                HortAlign(1) = 0
                LocationH(1) = ""
                LocationV(1) = ""
                MarginAbove(1) = 0
                MarginBelow(1) = 0
                Rotation(1) = 0
                ShiftH(1) = 0
                ShiftV(1) = 0
                VertAlign(1) = 0
                VertPosition(1) = 0
            Else
                Init_Lite()
                I = 0
                I = I + 1
                Version = CInt(ColorConversion.ToDouble2(V(I)))
                I = I + 1
                Active = CInt(ColorConversion.ToDouble2(V(I)))
                I = I + 1
                Color = CInt(ColorConversion.ToDouble2(V(I)))
                I = I + 1
                ' Font and Text each take one whole field, and Text keeps the raw field string
                ' with no conversion.
                Font.Deserialize(V(I))
                I = I + 1
                Text = V(I)
                I = I + 1
                Transparency = CInt(ColorConversion.ToDouble2(V(I)))

                I = I + 1
                LayType = CInt(ColorConversion.ToDouble2(V(I)))

                I = I + 1
                ' Entry 0's ten fields come in alphabetical order of the array names, and
                ' SerializeToString uses the same order. Changing the order on one side only would
                ' shift every later field.
                HortAlign(0) = CInt(ColorConversion.ToDouble2(V(I)))
                I = I + 1
                LocationH(0) = V(I)
                I = I + 1
                LocationV(0) = V(I)
                I = I + 1
                MarginAbove(0) = CInt(ColorConversion.ToDouble2(V(I)))
                I = I + 1
                MarginBelow(0) = CInt(ColorConversion.ToDouble2(V(I)))
                I = I + 1
                Rotation(0) = CInt(ColorConversion.ToDouble2(V(I)))
                I = I + 1
                ShiftH(0) = CInt(ColorConversion.ToDouble2(V(I)))
                I = I + 1
                ShiftV(0) = CInt(ColorConversion.ToDouble2(V(I)))
                I = I + 1
                VertAlign(0) = CInt(ColorConversion.ToDouble2(V(I)))
                I = I + 1
                VertPosition(0) = CInt(ColorConversion.ToDouble2(V(I)))

                ' Entry 1 takes fields 18 to 27, in the same order as entry 0.
                I = I + 1
                HortAlign(1) = CInt(ColorConversion.ToDouble2(V(I)))
                I = I + 1
                LocationH(1) = V(I)
                I = I + 1
                LocationV(1) = V(I)
                I = I + 1
                MarginAbove(1) = CInt(ColorConversion.ToDouble2(V(I)))
                I = I + 1
                MarginBelow(1) = CInt(ColorConversion.ToDouble2(V(I)))
                I = I + 1
                Rotation(1) = CInt(ColorConversion.ToDouble2(V(I)))
                I = I + 1
                ShiftH(1) = CInt(ColorConversion.ToDouble2(V(I)))
                I = I + 1
                ShiftV(1) = CInt(ColorConversion.ToDouble2(V(I)))
                I = I + 1
                VertAlign(1) = CInt(ColorConversion.ToDouble2(V(I)))
                I = I + 1
                VertPosition(1) = CInt(ColorConversion.ToDouble2(V(I)))
            End If

        End Sub
        ''' <summary>
        ''' Writes the 27 fields ParseFromString reads, in the same order, and leaves out TextTemp.
        ''' Text and the location strings are joined as they are.
        ''' </summary>
        Friend Function SerializeToString() As String
            Dim Del As String

            Dim InString As String = Version.ToString
            Del = Tolerances.LineSeparator

            InString = InString & Del & Active.ToString
            InString = InString & Del & Color.ToString

            InString = InString & Del & Font.Serialize
            InString = InString & Del & Text
            ' Transparency is joined without ToString, and & converts the Integer to its decimal
            ' text, matching the other numeric fields.
            InString = InString & Del & Transparency
            InString = InString & Del & LayType.ToString

            InString = InString & Del & HortAlign(0).ToString
            InString = InString & Del & LocationH(0)
            InString = InString & Del & LocationV(0)
            InString = InString & Del & MarginAbove(0).ToString
            InString = InString & Del & MarginBelow(0).ToString
            InString = InString & Del & Rotation(0).ToString
            InString = InString & Del & ShiftH(0).ToString
            InString = InString & Del & ShiftV(0).ToString
            InString = InString & Del & VertAlign(0).ToString
            InString = InString & Del & VertPosition(0).ToString

            InString = InString & Del & HortAlign(1).ToString
            InString = InString & Del & LocationH(1)
            InString = InString & Del & LocationV(1)
            InString = InString & Del & MarginAbove(1).ToString
            InString = InString & Del & MarginBelow(1).ToString
            InString = InString & Del & Rotation(1).ToString
            InString = InString & Del & ShiftH(1).ToString
            InString = InString & Del & ShiftV(1).ToString
            InString = InString & Del & VertAlign(1).ToString
            InString = InString & Del & VertPosition(1).ToString

            SerializeToString = InString

        End Function


    End Structure

    <Serializable()> _
    Partial Public Structure TextPieLineStructure
        Implements ICloneable
        ''' <summary>
        ''' This is the pie-label form of the text line: the same line values plus two rotation
        ''' presets and per-entry ExtraRadius and Decimals, with LayType indexing the layout arrays.
        ''' </summary>
        Public Version As Integer
        Public Active As Integer
        Public Color As Integer
        Public Font As FontType
        Public LayType As Integer 'Active Text Line Index
        Public Text As String
        Public TextHold As String 'Preserved text while not selected
        Public Transparency As Integer 'Transparancy of this line

        Public RotationType As Integer 'Prepared rotation
        Public CustomRotationType As Integer 'Prepared rotation

        Public ExtraRadius() As Integer 'For Pie data labels use
        Public Decimals() As Integer 'For Pie data labels use
        Public HortAlign() As Integer
        Public LocationH() As String
        Public LocationV() As String

        Public MarginAbove() As Integer
        Public MarginBelow() As Integer
        Public Rotation() As Integer
        Public ShiftH() As Integer
        Public ShiftV() As Integer

        Public VertAlign() As Integer
        Public VertPosition() As Integer

        ''' <summary>
        ''' Makes the same deep copy as TextLineStructure.Clone, and also copies the two rotation
        ''' types and separate ExtraRadius and Decimals arrays.
        ''' </summary>
        Friend Function Clone() As Object Implements System.ICloneable.Clone
            Dim _TextLine As New TextPieLineStructure
            With _TextLine
                .Version = Me.Version
                .Active = Me.Active
                .Color = Me.Color
                .Font = DirectCast(Me.Font.Clone(), FontType)
                .LayType = Me.LayType
                .Text = Me.Text
                .TextHold = Me.TextHold
                .Transparency = Me.Transparency
                .RotationType = Me.RotationType
                .CustomRotationType = Me.CustomRotationType

                If Me.ExtraRadius IsNot Nothing Then .ExtraRadius = DirectCast(Me.ExtraRadius.Clone, Integer())
                If Me.Decimals IsNot Nothing Then .Decimals = DirectCast(Me.Decimals.Clone, Integer())

                If Me.HortAlign IsNot Nothing Then .HortAlign = DirectCast(Me.HortAlign.Clone, Integer())
                If Me.LocationH IsNot Nothing Then .LocationH = DirectCast(Me.LocationH.Clone, String())
                If Me.LocationV IsNot Nothing Then .LocationV = DirectCast(Me.LocationV.Clone, String())
                If Me.MarginAbove IsNot Nothing Then .MarginAbove = DirectCast(Me.MarginAbove.Clone, Integer())
                If Me.MarginBelow IsNot Nothing Then .MarginBelow = DirectCast(Me.MarginBelow.Clone, Integer())
                If Me.Rotation IsNot Nothing Then .Rotation = DirectCast(Me.Rotation.Clone, Integer())
                If Me.ShiftH IsNot Nothing Then .ShiftH = DirectCast(Me.ShiftH.Clone, Integer())
                If Me.ShiftV IsNot Nothing Then .ShiftV = DirectCast(Me.ShiftV.Clone, Integer())
                If Me.VertAlign IsNot Nothing Then .VertAlign = DirectCast(Me.VertAlign.Clone, Integer())
                If Me.VertPosition IsNot Nothing Then .VertPosition = DirectCast(Me.VertPosition.Clone, Integer())

            End With
            Return _TextLine

        End Function

        ''' <summary>
        ''' Makes entry LayIn the active one, writes every layout value for it, and clears its
        ''' shifts and locations. Other entries are left as they were. Each array must already hold
        ''' index LayIn, or indexing throws. Example: SetLayout(1, 10, 2, 0, 1, 1, 6, 6) sets
        ''' LayType 1, ExtraRadius(1) 10, Decimals(1) 2, Rotation(1) 0, both alignments 1 and both
        ''' margins 6.
        ''' </summary>
        Friend Sub SetLayout(ByVal LayIn As Integer, ByVal ExtraRad As Integer, ByVal _Decimals As Integer, ByVal Rot As Integer, ByVal HorAlign As Integer, _
                              ByVal VertAl As Integer, ByVal Above As Integer, ByVal Below As Integer)

            LayType = LayIn
            ExtraRadius(LayType) = ExtraRad
            Decimals(LayType) = _Decimals
            Rotation(LayType) = Rot
            HortAlign(LayType) = HorAlign
            VertAlign(LayType) = VertAl
            MarginAbove(LayType) = Above
            MarginBelow(LayType) = Below
            ShiftH(LayType) = 0
            ShiftV(LayType) = 0
            LocationH(LayType) = 0
            LocationV(LayType) = 0

        End Sub

    End Structure


End Module
End Namespace

Namespace Charting
Partial Module TextMeasurer
    ''' <summary>
    ''' The width and height, in the units of G, that the line's text takes in its font (name,
    ''' size and the bold, italic and underline flags, any non-zero value being on).
    ''' </summary>
    Friend Sub MeasureText(ByVal TL As ChartStructures.TextLineStructure, ByRef Width As Single, ByRef Height As Single, ByVal G As Graphics)
        ' Any non-zero flag switches its style on, and the flags combine with Or, so bold and
        ' italic together give Bold Or Italic.
        Dim Style As FontStyle = FontStyle.Regular
        If TL.Font.Bold <> 0 Then Style = Style Or FontStyle.Bold
        If TL.Font.Italics <> 0 Then Style = Style Or FontStyle.Italic
        If TL.Font.Underline <> 0 Then Style = Style Or FontStyle.Underline
        ' Math.Max keeps the size at 1 or more because the Font constructor rejects sizes of zero
        ' or less, so a stored size of 0 is measured as 1. Using disposes the GDI+ font once the
        ' measurement is taken.
        Using F As New Font(TL.Font.FontName, CSng(Math.Max(1, TL.Font.Size)), Style)
            ' MeasureString reports the size in G's page units, and the result is handed straight
            ' back through the ByRef arguments.
            Dim S As SizeF = G.MeasureString(TL.Text, F)
            Width = S.Width
            Height = S.Height
        End Using
    End Sub

    ''' <summary>MeasureText converted to inches with the resolution of G.</summary>
    Friend Sub GetTextLineYInches(ByVal TL As ChartStructures.TextLineStructure, ByRef Width As Single, ByRef Height As Single, ByVal G As Graphics)
        ' Example: with pixel page units, a width of 192 on a Graphics with DpiX 96 becomes 2
        ' inches. Height is divided by DpiY, so each axis uses its own resolution.
        MeasureText(TL, Width, Height, G)
        Width = Width / G.DpiX
        Height = Height / G.DpiY
    End Sub

    ''' <summary>MeasureText for the text line of a pie label.</summary>
    Friend Sub MeasureText(ByVal TL As ChartStructures.TextPieLineStructure, ByRef Width As Single, ByRef Height As Single, ByVal G As Graphics)
        ' Uses the same style flags and size floor as the TextLineStructure overload, because only
        ' the structure type differs.
        Dim Style As FontStyle = FontStyle.Regular
        If TL.Font.Bold <> 0 Then Style = Style Or FontStyle.Bold
        If TL.Font.Italics <> 0 Then Style = Style Or FontStyle.Italic
        If TL.Font.Underline <> 0 Then Style = Style Or FontStyle.Underline
        Using F As New Font(TL.Font.FontName, CSng(Math.Max(1, TL.Font.Size)), Style)
            Dim S As SizeF = G.MeasureString(TL.Text, F)
            Width = S.Width
            Height = S.Height
        End Using
    End Sub
End Module
End Namespace
