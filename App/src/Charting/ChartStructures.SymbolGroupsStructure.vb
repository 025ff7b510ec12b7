' Defines serializable value types for chart symbol formatting: pie-slice style, a simple symbol
' record, a single symbol, and a group set that holds one symbol, value and reference entry per
' slot. Every type deep-copies through Clone by calling Clone on each nested structure member and
' copying plain fields directly. SymType and SymbolGroupsStructure turn themselves into a
' delimited string and back, and each Deserialize reads fields in exactly the order its Serialize
' writes them. SymbolGroupsStructure fills its Group array from template tables in Tolerances.
' SymbolStructure's Initialize overloads choose size, border and fill from a shape code, with 9999
' as a special case.
Imports BRAVATRO.Enums

Namespace Charting
    Partial Module ChartStructures

#Region "Structures_Frames"

        ''' <summary>
        ''' Formatting for one slice: border, fill, outline, shape and text, plus the slice's start
        ''' and sweep angles.
        ''' </summary>
        <Serializable()> Structure SliceStructure
            Implements ICloneable
            Public Version As Integer
            Public BorderColor As FillStructure
            Public BorderColorTransparency As Integer
            Public BorderWidth As Single
            Public Fill As FillStructure
            Public FillTransparency As Integer
            Public BorderLine As LineStructure
            Public FontSize As Decimal
            Public OffSet As Single
            Public PcntSize As Single
            Public Radius As Single
            Public Shape As ShapeStructure
            Public Text As String
            Public StartAngle As Single
            Public SweepAngle As Single

            ''' <summary>
            ''' Builds a fresh slice and copies each field. Structure-typed members are copied
            ''' through their own Clone so that the copy gets its own nested values. Numbers and the
            ''' immutable Text string are assigned directly.
            ''' </summary>
            Friend Function Clone() As Object Implements System.ICloneable.Clone
                Dim Temp As New SliceStructure

                Temp.Version = Version

                ' The boxed result of Clone has to be cast back to FillStructure before it is
                ' stored.
                Dim NewObj As Object = BorderColor.Clone
                Temp.BorderColor = CType(NewObj, FillStructure)

                Temp.BorderColorTransparency = BorderColorTransparency
                Temp.BorderWidth = BorderWidth

                NewObj = Fill.Clone
                Temp.Fill = CType(NewObj, FillStructure)

                Temp.FillTransparency = FillTransparency

                NewObj = BorderLine.Clone
                Temp.BorderLine = CType(NewObj, LineStructure)

                Temp.FontSize = FontSize
                Temp.OffSet = OffSet
                Temp.PcntSize = PcntSize
                Temp.Radius = Radius

                NewObj = Shape.Clone
                Temp.Shape = CType(NewObj, ShapeStructure)

                Temp.Text = Text
                Temp.StartAngle = StartAngle
                Temp.SweepAngle = SweepAngle

                Return Temp
            End Function

        End Structure

        ''' <summary>
        '''A chart STYPE variable format.
        ''' </summary>
        <Serializable()> Structure SymType
            Implements ICloneable
            'Version 0
            Public Version As Integer
            ''' <summary>
            ''' Brush settings. They are written with GetValues and read back with Parse.
            ''' </summary>
            Public Brsh As BrushType
            ''' <summary>
            ''' Pen settings. They are written with Serialize and read back with Deserialize.
            ''' </summary>
            Public PN As PenType
            Public Fontnum As Integer
            Public Radius As Integer
            Public Text As String
            Public Type As Integer
            ''' <summary>
            ''' Fill settings. They are written with Serialize and read back with SetValues.
            ''' </summary>
            Public Fill As FillStructure

            ''' <summary>
            ''' Deep copy, using the same pattern as the slice clone: nested structures are cloned
            ''' and scalars and Text are copied.
            ''' </summary>
            Friend Function Clone() As Object Implements System.ICloneable.Clone
                Dim Temp As New SymType

                Dim NewObj As Object

                Temp.Version = Version

                NewObj = Brsh.Clone
                Temp.Brsh = CType(NewObj, BrushType)

                NewObj = PN.Clone
                Temp.PN = CType(NewObj, PenType)

                Temp.Fontnum = Fontnum
                Temp.Radius = Radius
                Temp.Text = Text
                Temp.Type = Type

                NewObj = Fill.Clone
                Temp.Fill = CType(NewObj, FillStructure)

                Return Temp
            End Function

            ''' <summary>
            ''' Loads every member from a string made by Serialize below. The fields are split on
            ''' Tolerances.FieldSeparator.
            ''' </summary>
            Friend Sub Deserialize(ByVal S As String)

                ' Flag starts as a one-element array. LineParser.ParseFields fills it and returns
                ' the count that is tested below.
                Dim Flag() As String = {ResourceStrings.GetString(2624)}
                Dim Index1 As Integer = LineParser.ParseFields(S, Tolerances.FieldSeparator, Flag)
                ' A complete record has eight fields, which the code reads as Flag(1) through
                ' Flag(8). A count of 7 or less is treated as unusable, and each member is reset
                ' to a default instead of being read.
                If Index1 <= 7 Then
                    Version = 0
                    Brsh.Parse(ResourceStrings.GetString(50052))
                    PN.Deserialize(ResourceStrings.GetString(50052))
                    Fontnum = 0
                    Radius = 0
                    Text = ResourceStrings.GetString(50052)
                    Type = 0
                    Fill.SetValues(ResourceStrings.GetString(50052))
                Else
                    Dim K As Integer = 0
                    ' K is incremented before each read, so the first field comes from Flag(1).
                    ' The sequence Version, brush, pen, font number, radius, text, type, fill must
                    ' match Serialize.
                    K += 1 : Version = ColorConversion.ToDouble2(Flag(K))
                    K += 1 : Brsh.Parse(Flag(K))
                    K += 1 : PN.Deserialize(Flag(K))
                    K += 1 : Fontnum = ColorConversion.ToDouble2(Flag(K))
                    K += 1 : Radius = ColorConversion.ToDouble2(Flag(K))
                    K += 1 : Text = Flag(K)
                    K += 1 : Type = ColorConversion.ToDouble2(Flag(K))
                    K += 1 : Fill.SetValues(Flag(K))
                End If

            End Sub

            ''' <summary>
            ''' Joins the eight members with Tolerances.FieldSeparator, in the order Deserialize
            ''' expects. Version, brush, pen, font number, radius, text, type and fill give eight
            ''' fields.
            ''' </summary>
            Friend Function Serialize() As String

                Dim Temp As String = Tolerances.FieldSeparator
                Dim GS As String = Version.ToString
                GS &= Temp & Brsh.GetValues
                GS &= Temp & PN.Serialize
                GS &= Temp & Fontnum.ToString
                GS &= Temp & Radius.ToString
                GS &= Temp & Text
                GS &= Temp & Type.ToString
                GS &= Temp & Fill.Serialize
                Return GS

            End Function

        End Structure

        ''' <summary>
        '''A chart SYMBOLGROUPS variable format. This variable
        ''' contains information on chart symbols.
        ''' </summary>
        <Serializable()> Structure SymbolGroupsStructure
            Implements ICloneable
            'Version 3
            Public Version As Integer
            'Version 2
            Public FormatSource As _ObjectFormatSource
            '---Version 1
            Public Group() As SymbolStructure
            ''' <summary>
            ''' Stored and copied, and set to 0 by both initializers. It is not written by
            ''' Serialize.
            ''' </summary>
            Public Grp As Integer
            ''' <summary>
            ''' Lower radius percentage. The initializers and the short-input path of Deserialize
            ''' set it to 80.
            ''' </summary>
            Public RadiusPctMin As Integer
            ''' <summary>
            ''' Upper radius percentage. The initializers and the short-input path of Deserialize
            ''' set it to 140.
            ''' </summary>
            Public RadiusPctMax As Integer

            ''' <summary>
            ''' Upper bound of Group and Value, not a count. A value of 1 means two slots, 0 and 1.
            ''' </summary>
            Public NumGroups As Integer

            ''' <summary>
            ''' Upper bound of Ref. Every loop runs from 1 to NumRefs, so Ref(0) is allocated but
            ''' never filled, written or read.
            ''' </summary>
            Public NumRefs As Integer
            '---Version 0
            Public Ref() As SymbolRefStructure
            ''' <summary>
            ''' Set from the NewNum argument of the initializers and written as an integer.
            ''' </summary>
            Public ShowSymbols As Integer
            Public ShowRadiusPct As Integer
            ''' <summary>
            ''' One string per group slot, parallel to Group.
            ''' </summary>
            Public Value() As String

            ''' <summary>
            ''' Deep copy. Each array that is Nothing stays Nothing in the copy.
            ''' </summary>
            Friend Function Clone() As Object Implements System.ICloneable.Clone
                Dim Temp As New SymbolGroupsStructure

                Temp.Version = Version

                Temp.FormatSource = FormatSource

                ' A new array of the same upper bound is made, and each element is cloned, so the
                ' copy's symbols are separate from the source's.
                If Group IsNot Nothing Then
                    Dim I As Integer
                    Dim J As Integer = Group.GetUpperBound(0)
                    ReDim Temp.Group(J)
                    For I = 0 To J
                        Temp.Group(I) = CType(Group(I).Clone, SymbolStructure)
                    Next I
                End If

                Temp.Grp = Grp
                Temp.RadiusPctMin = RadiusPctMin
                Temp.RadiusPctMax = RadiusPctMax

                Temp.NumGroups = NumGroups

                Temp.NumRefs = NumRefs

                If Ref IsNot Nothing Then
                    Dim I As Integer
                    Dim J As Integer = Ref.GetUpperBound(0)
                    ReDim Temp.Ref(J)
                    For I = 0 To J
                        Temp.Ref(I) = CType(Ref(I).Clone, SymbolRefStructure)
                    Next I
                End If

                Temp.ShowSymbols = ShowSymbols
                Temp.ShowRadiusPct = ShowRadiusPct

                ' Array.Clone gives a new array. That is enough here because the String elements
                ' are immutable.
                If Value IsNot Nothing Then
                    Temp.Value = CType(Value.Clone, String())
                End If

                Return Temp
            End Function

            ''' <summary>
            ''' Resets the set to defaults and seeds each group from Tolerances.GroupTemplates. Any
            ''' earlier contents of the arrays are discarded.
            ''' </summary>
            Friend Sub Initialize(ByVal NewNum As Integer, _
                            ByVal NumType As _ObjectNumType, _
                            ByVal NewFormatSource As _ObjectFormatSource, _
                            ByVal NewNumRefs As Integer, _
                            ByVal NewColor As Color, _
                            ByVal NewWidth As Single, _
                            ByVal NewType As Integer, _
                            ByVal NewFontnum As Integer, _
                            ByVal NewBackFill As Integer)

                Version = 0
                Grp = 0

                FormatSource = NewFormatSource

                ShowSymbols = NewNum

                RadiusPctMax = 140
                RadiusPctMin = 80

                ' Group gives NumGroups = Tolerances.GroupTypeCount and One gives 1. Any other
                ' NumType leaves NumGroups at its previous value.
                Select Case NumType
                    Case _ObjectNumType.Group
                        NumGroups = Tolerances.GroupTypeCount
                    Case _ObjectNumType.One
                        NumGroups = 1
                End Select

                NumRefs = NewNumRefs

                ' Sizes are upper bounds. With NumGroups = 1 and NumRefs = 2, Group and Value get
                ' 2 elements each and Ref gets 3.
                ReDim Group(NumGroups)
                ReDim Value(NumGroups)
                ReDim Ref(NumRefs)

                Dim G As Integer
                Dim R As Integer

                '------------------------------------------------------------

                For G = 0 To NumGroups
                    Value(G) = ""
                    ' Slot G gets a clone of template entry G. The template table must therefore
                    ' hold at least NumGroups + 1 symbols.
                    Group(G) = CType(Tolerances.GroupTemplates.Symbols2(G).Clone, SymbolStructure)
                Next G

                '------------------------------------------------------------

                If NumRefs > 0 Then
                    ' Ref(0) is skipped and keeps its default values. Only slots 1 to NumRefs are
                    ' marked inactive with empty locations.
                    For R = 1 To NumRefs
                        With Ref(R)
                            .Active = 0
                            .LocationX = ""
                            .LocationY = ""
                        End With
                    Next R
                End If

            End Sub

            ''' <summary>
            ''' Same steps as Initialize. The only difference is that group symbols are cloned from
            ''' Tolerances.AltGroupTemplates.
            ''' </summary>
            Friend Sub InitializeAlternate(ByVal NewNum As Integer, _
                            ByVal NumType As _ObjectNumType, _
                            ByVal NewFormatSource As _ObjectFormatSource, _
                            ByVal NewNumRefs As Integer, _
                            ByVal NewColor As Color, _
                            ByVal NewWidth As Single, _
                            ByVal NewType As Integer, _
                            ByVal NewFontnum As Integer, _
                            ByVal NewBackFill As Integer)

                Version = 0
                Grp = 0

                FormatSource = NewFormatSource

                ShowSymbols = NewNum

                RadiusPctMax = 140
                RadiusPctMin = 80

                Select Case NumType
                    Case _ObjectNumType.Group
                        NumGroups = Tolerances.GroupTypeCount
                    Case _ObjectNumType.One
                        NumGroups = 1
                End Select

                NumRefs = NewNumRefs

                ReDim Group(NumGroups)
                ReDim Value(NumGroups)
                ReDim Ref(NumRefs)

                Dim G As Integer
                Dim R As Integer

                '------------------------------------------------------------

                For G = 0 To NumGroups
                    Value(G) = ""
                    ' The alternate template table also needs NumGroups + 1 entries.
                    Group(G) = CType(Tolerances.AltGroupTemplates.Symbols2(G).Clone, SymbolStructure)
                Next G

                '------------------------------------------------------------

                If NumRefs > 0 Then
                    For R = 1 To NumRefs
                        With Ref(R)
                            .Active = 0
                            .LocationX = ""
                            .LocationY = ""
                        End With
                    Next R
                End If

            End Sub

            ''' <summary>
            ''' Rebuilds the whole set from a string made by Serialize. The fields are split on
            ''' Tolerances.ValueSeparator.
            ''' </summary>
            Friend Sub Deserialize(ByVal S As String)

                Dim Flag() As String = {ResourceStrings.GetString(2624)}
                Dim Index1 As Integer = LineParser.ParseFields(S, Tolerances.ValueSeparator, Flag)
                ' With 3 or fewer fields, not even the header (version, group bound, ref bound)
                ' plus any data is present. The code then builds a default set with group slots 0
                ' and 1 and one reference.
                If Index1 <= 3 Then
                    Version = 0
                    NumGroups = 1
                    NumRefs = 1
                    ShowSymbols = 1
                    RadiusPctMax = 140
                    RadiusPctMin = 80
                    FormatSource = _ObjectFormatSource.Multiple
                    ReDim Group(NumGroups)
                    ReDim Value(NumGroups)
                    ReDim Ref(NumRefs)
                    Dim I As Integer
                    For I = 0 To NumGroups
                        With Group(I)
                            ' Each default group symbol is parsed from the same resource-string
                            ' default.
                            .ParseFromString(ResourceStrings.GetString(50052))
                        End With
                    Next I
                    For I = 0 To NumGroups
                        Value(I) = ""
                    Next I
                    For I = 1 To NumRefs
                        With Ref(I)
                            .Active = 0
                            .LocationX = ""
                            .LocationY = ""
                        End With
                    Next I

                Else
                    Dim K As Integer = 0
                    K += 1 : Version = ColorConversion.ToDouble2(Flag(K))
                    ' The two bounds are read first because they decide how many of the following
                    ' fields belong to groups, values and references.
                    K += 1 : NumGroups = ColorConversion.ToDouble2(Flag(K))
                    K += 1 : NumRefs = ColorConversion.ToDouble2(Flag(K))
                    ' The arrays are resized before filling, so earlier contents are discarded.
                    ReDim Group(NumGroups)
                    ReDim Value(NumGroups)
                    Dim I As Integer
                    For I = 0 To NumGroups
                        ' Each group symbol is parsed from one field by ParseFromString, the
                        ' counterpart of SerializeToString.
                        K += 1 : Group(I).ParseFromString(Flag(K))
                    Next I
                    For I = 0 To NumGroups
                        K += 1 : Value(I) = Flag(K)
                    Next I
                    ' Each reference uses three consecutive fields: active flag, X location and Y
                    ' location. For example, NumGroups = 1 and NumRefs = 1 give 3 header fields, 2
                    ' groups, 2 values, 3 reference fields and 4 trailing fields, 14 in all.
                    ReDim Ref(NumRefs)
                    For I = 1 To NumRefs
                        K += 1
                        With Ref(I)
                            .Active = ColorConversion.ToDouble2(Flag(K))
                            K += 1 : .LocationX = Flag(K)
                            K += 1 : .LocationY = Flag(K)
                        End With
                    Next I
                    K += 1 : ShowSymbols = ColorConversion.ToDouble2(Flag(K))
                    ' The format source is stored as its integer value and cast back to the
                    ' enumeration here.
                    K += 1 : FormatSource = CType(ColorConversion.ToDouble2(Flag(K)), _ObjectFormatSource)
                    K += 1 : RadiusPctMax = ColorConversion.ToDouble2(Flag(K))
                    K += 1 : RadiusPctMin = ColorConversion.ToDouble2(Flag(K))
                End If

            End Sub

            ''' <summary>
            ''' Writes fields in the exact order Deserialize reads them. The Ref loop starts at 1,
            ''' so Ref(0) is never written.
            ''' </summary>
            Friend Function Serialize() As String

                Dim Temp As String = Tolerances.ValueSeparator
                Dim GS As String = Version.ToString
                ' NumGroups is recomputed from the array so that the header matches the number of
                ' groups written. For example, a Group array of 3 elements gives Count 3, which
                ' gives NumGroups = 2, so slots 0 to 2 are written. Value needs at least as many
                ' elements.
                NumGroups = Group.Count - 1
                GS &= Temp & NumGroups.ToString
                GS &= Temp & NumRefs.ToString
                Dim G As Integer
                For G = 0 To NumGroups
                    GS &= Temp & Group(G).SerializeToString
                Next G
                For G = 0 To NumGroups
                    GS &= Temp & Value(G)
                Next G
                Dim R As Integer
                For R = 1 To NumRefs
                    GS &= Temp & Ref(R).Active.ToString
                    GS &= Temp & Ref(R).LocationX
                    GS &= Temp & Ref(R).LocationY
                Next R
                GS &= Temp & ShowSymbols.ToString
                ' The enumeration is written as an integer so Deserialize can convert it back with
                ' CType.
                GS &= Temp & CInt(FormatSource).ToString
                GS &= Temp & RadiusPctMax.ToString
                GS &= Temp & RadiusPctMin.ToString

                Return GS

            End Function

        End Structure

        ''' <summary>
        '''A chart SYMBOL variable format. This variable
        ''' contains information on a chart symbol.
        ''' </summary>
        <Serializable()> Partial Structure SymbolStructure
            Implements ICloneable
            'Version 0
            Public Version As Integer
            ''' <summary>
            ''' Unlike the slice structure, the border here is a plain Color. Clone copies it by
            ''' assignment.
            ''' </summary>
            Public BorderColor As Color
            Public BorderColorTransparency As Integer
            Public BorderWidth As Single
            Public Fill As FillStructure
            Public FillTransparency As Integer
            Public FontSize As Decimal
            Public PcntSize As Single
            Public Radius As Single
            Public Shape As ShapeStructure
            Public Text As String

            ''' <summary>
            ''' Deep copy: Fill and Shape are cloned, and the other members are assigned.
            ''' </summary>
            Friend Function Clone() As Object Implements System.ICloneable.Clone
                Dim Temp As New SymbolStructure

                Temp.Version = Version

                Temp.BorderColor = BorderColor
                Temp.BorderColorTransparency = BorderColorTransparency
                Temp.BorderWidth = BorderWidth

                Dim NewObj As Object = Fill.Clone
                Temp.Fill = CType(NewObj, FillStructure)

                Temp.FillTransparency = FillTransparency

                Temp.FontSize = FontSize

                Temp.PcntSize = PcntSize
                Temp.Radius = Radius

                NewObj = Shape.Clone
                Temp.Shape = CType(NewObj, ShapeStructure)

                Temp.Text = Text

                Return Temp
            End Function

            ''' <summary>
            ''' Returns the drawing height of the symbol. A text symbol (Shape.Value = -999) is
            ''' measured with the graphics context. Any other shape is treated as a circle, so the
            ''' height is its diameter.
            ''' </summary>
            Friend Function MeasureTextHeight(ByVal G As Graphics) As Single

                If Shape.Value = -999 Then
                    ' A text symbol with empty text returns 0 without measuring.
                    If Shape.Text.Length > 0 Then
                        ' The font size scales with the radius relative to the default radius. At
                        ' the default radius this gives 9, and at twice the default it gives 18.
                        ' If the result is 0, 9 is used instead.
                        Dim Len As Decimal = 9 * Radius / Tolerances.DefaultRadius
                        If Len = 0 Then Len = 9
                        Dim Total As Single
                        If PcntSize > 0 Then
                            Total = Radius * PcntSize * 0.034
                            ' A positive PcntSize scales the font by that percentage. At the
                            ' default radius with PcntSize 125, Len = 9 × 1.25 = 11.25, and CInt
                            ' below makes it 11.
                            Len = Len * PcntSize * 0.01
                        Else
                            Total = Radius * 2
                        End If

                        If Total <= 0 Then Total = 1
                        Dim TL As New TextLineStructure
                        TL.Ini()
                        TL.Font.FontName = Shape.FontName
                        TL.Font.Size = CInt(Len)
                        TL.Text = Shape.Text
                        Dim ActualWidth As Single
                        Dim ActualHeight As Single
                        ' The measurer returns width and height through its arguments. Only the
                        ' height is used.
                        TextMeasurer.GetTextLineYInches(TL, ActualWidth, ActualHeight, G)

                        MeasureTextHeight = ActualHeight
                    Else
                        Return 0
                    End If

                Else
                    ' For a shape symbol, the height is the full diameter, for example 2 × Radius.
                    MeasureTextHeight = Radius * 2
                End If

            End Function

            ''' <summary>
            ''' Sets up a symbol from a shape code and an ARGB color. NewColor is used for both the
            ''' border and the fill.
            ''' </summary>
            Friend Sub Initialize(ByVal Symbol As Integer, ByVal NewColor As Integer)

                Version = 0

                Radius = Tolerances.DefaultRadius
                FillTransparency = 0

                FontSize = 10

                With Shape
                    .FontName = ResourceStrings.GetString(2164)
                    .Text = ""
                End With

                BorderColor = Color.FromArgb(NewColor)
                BorderColorTransparency = 0

                ' Code 9999 turns into shape -3, drawn at 125 percent with no border. Any other
                ' code is used as the shape as given, at 100 percent.
                If Symbol = 9999 Then

                    PcntSize = 125 'Percent of dot to use

                    BorderWidth = 0 'No border

                    Shape.Value = -3
                    ' A round gradient from NewColor to white centred at 31%, 30% of the dot, unlike the solid fill of ordinary symbols.
                    Fill.Pref(FillClassType.Pattern, 0, 31, 30, NewColor, -1)

                Else

                    PcntSize = 100 'Percent of dot to use

                    ' Border width follows the global thin-borders setting: 0 if it is on, 1 if it
                    ' is off.
                    If Tolerances.ThinBorders Then
                        BorderWidth = 0 'No border
                    Else
                        BorderWidth = 1
                    End If

                    Shape.Value = Symbol

                    Fill.Pref(NewColor)

                End If

            End Sub

            ''' <summary>
            ''' The two-value Initialize with the color given as a Color rather than an ARGB number.
            ''' </summary>
            Friend Sub Initialize(ByVal Symbol As Integer, ByVal NewColor As Color)
                ' ToArgb packs the Color into the integer that the overload turns back into a
                ' Color with FromArgb.
                Initialize(Symbol, NewColor.ToArgb())
            End Sub

            ''' <summary>
            ''' Like the two-value overload, except that the border color is given separately. The
            ''' thin-borders rule also applies to code 9999, instead of forcing no border.
            ''' </summary>
            Friend Sub Initialize(ByVal Symbol As Integer, ByVal NewColor As Integer, ByVal NewBorderColor As Integer)

                Version = 0

                Radius = Tolerances.DefaultRadius
                FillTransparency = 0

                FontSize = 10

                With Shape
                    .FontName = ResourceStrings.GetString(2164)
                    .Text = ""
                End With

                BorderColor = Color.FromArgb(NewBorderColor)
                BorderColorTransparency = 0

                If Tolerances.ThinBorders Then
                    BorderWidth = 0 'No border
                Else
                    BorderWidth = 1
                End If

                If Symbol = 9999 Then

                    PcntSize = 125 'Percent of dot to use

                    Shape.Value = -3
                    ' The same gradient fill as in the two-value overload, built from the fill
                    ' color NewColor.
                    Fill.Pref(FillClassType.Pattern, 0, 31, 30, NewColor, -1)

                Else

                    PcntSize = 100 'Percent of dot to use

                    Shape.Value = Symbol

                    Fill.Pref(NewColor)

                End If

            End Sub

            ''' <summary>
            ''' Sets up a symbol with a caller-supplied fill. Code 9999 changes only the size,
            ''' border and shape, and keeps the given fill rather than the gradient.
            ''' </summary>
            Friend Sub Initialize(ByVal Symbol As Integer, ByVal NewColor As Color, ByVal NewFill As FillStructure)

                Version = 0

                Radius = Tolerances.DefaultRadius
                FillTransparency = 0

                FontSize = 10

                With Shape
                    .FontName = ResourceStrings.GetString(2164)
                    .Text = ""
                End With

                BorderColor = NewColor
                BorderColorTransparency = 0
                BorderWidth = BorderWidth
                ' The symbol stores its own clone of the fill argument, not the caller's value.
                Fill = CType(NewFill.Clone, FillStructure)

                ' Code 9999 forces no border. Every other code takes its border width from the
                ' thin-borders setting.
                Select Case Symbol

                    Case 9999

                        PcntSize = 125 'Percent of dot to use

                        BorderWidth = 0 'No border
                        Shape.Value = -3

                    Case Else

                        PcntSize = 100 'Percent of dot to use

                        If Tolerances.ThinBorders Then
                            BorderWidth = 0 'No border
                        Else
                            BorderWidth = 1
                        End If

                        Shape.Value = Symbol

                End Select

            End Sub

            ''' <summary>
            ''' A symbol of the given shape with border NewColor and a solid fill of FillColor.
            ''' </summary>
            Friend Sub InitializeShape(ByVal Symbol As Integer, ByVal NewColor As Color, ByVal FillColor As Color)
                ' NewFill is a local structure, filled with the solid color before it is passed
                ' on. The three-value overload then clones it into the symbol.
                Dim NewFill As FillStructure
                NewFill.Initialize(FillColor)
                Initialize(Symbol, NewColor, NewFill)
            End Sub

        End Structure
#End Region 'Structures_Frames


    End Module
End Namespace
