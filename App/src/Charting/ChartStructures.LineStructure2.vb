' Keeps the chart's symbol, line and color lists, reading and writing them in two ways: as
' delimited text and as stored settings. Parse methods split a string into fields and fall back to
' the stored settings when too few fields arrive. Load methods read a count plus one entry per
' index from a settings section. Save methods write the same layout back. Clone methods give deep
' copies, so the shared lists in Tolerances can be copied without sharing arrays.
Imports System.Drawing.Drawing2D
Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports FarPoint.Win.Spread
Imports System.Math
Imports Extreme.Numerics

Namespace Charting
Partial Module ChartStructures
    Partial Public Structure SymbolList
        Implements ICloneable
        Friend Sub ParseSymbol(ByVal text As String)
            Dim index As Integer, j As Integer,
                fields() As String = {StringTable2.GetText(2624)},
                fieldCount As Integer = LineParser.ParseFields(text,
                    ReportSettings.SymbolSeparator, fields)
            ' Three or fewer fields cannot hold a version, a count and an entry, so the stored
            ' list is reloaded from settings instead of parsing the text.
            If (fieldCount <= 3) Then
                LoadSettings()
            Else
                ' Field 0 is skipped because the index is raised before every read: field 1 is the
                ' version, field 2 the count, and entries start at field 3.
                index = 0
                index += 1
                Version2 = ColorConversion.ToDouble2(fields(index))
                index += 1
                Count2 = ColorConversion.ToDouble2(fields(index))
                ' Count2 is an upper bound, so the array holds Count2 + 1 symbols; with a count of
                ' 3, fields 3 through 6 are read, and the text needs at least 7 fields.
                ReDim Symbols2(Count2)
                For j = 0 To Count2
                    index += 1
                    Symbols2(j).ParseFromString(fields(index))
                Next j
            End If
        End Sub
        Friend Sub SaveSymbols()
            ' The caller's cursor is saved so it can be put back after the wait cursor is shown
            ' during the writes.
            Dim i As Integer, oldCursor As Cursor = Cursor.Current, countText As String
            Cursor.Current = Cursors.WaitCursor
            countText = Count2.ToString
            ' The count is written before the entries, under the same count key that the line
            ' lists use, but in this list's own section.
            DpiScaler.WriteSetting(DpiScaler.ConfigScope.Standard, StringTable2.GetText(533734), StringTable2.GetText(513502), countText, True)
            For i = 0 To Count2
                ' Trim(i) turns the index into text, so each symbol is stored under the shared
                ' prefix followed by its index digits, from 0 to Count2.
                Dim key As String = StringTable2.GetText(64941) & Trim(i)
                ColorConversion.SaveSymbol(StringTable2.GetText(533734), key, Symbols2(i))
            Next i
            Cursor.Current = oldCursor
        End Sub
        Friend Sub SaveAltSymbols()
            Dim i As Integer, oldCursor As Cursor = Cursor.Current, countText As String
            Cursor.Current = Cursors.WaitCursor
            countText = Count2.ToString
            ' Same layout as SaveSymbols, but in a separate section, so the alternate list is
            ' stored apart from the main one.
            DpiScaler.WriteSetting(DpiScaler.ConfigScope.Standard, StringTable2.GetText(533763), StringTable2.GetText(513502), countText, True)
            For i = 0 To Count2
                Dim key As String = StringTable2.GetText(64941) & Trim(i)
                ColorConversion.SaveSymbol(StringTable2.GetText(533763), key, Symbols2(i))
            Next i
            Cursor.Current = oldCursor
        End Sub

        ''' <summary>
        ''' Returns a boxed copy that callers cast back to SymbolList. Structure fields go through their own
        ''' Clone and arrays are copied, so the copy shares nothing with the original.
        ''' </summary>
        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim Copy As New SymbolList
            With Copy
                .Version2 = Version2
                .Count2 = Count2
                ' If the source has no array, the copy keeps Nothing as well rather than getting
                ' an empty array.
                If Symbols2 IsNot Nothing Then
                    ReDim .Symbols2(Symbols2.GetUpperBound(0))
                    For I As Integer = 0 To Symbols2.GetUpperBound(0)
                        .Symbols2(I) = DirectCast(Symbols2(I).Clone(), ChartStructures.SymbolStructure)
                    Next
                End If
            End With
            Return Copy
        End Function
    End Structure
    Partial Public Structure LineStructure2
        Implements ICloneable
        ''' <summary>
        ''' Count3 is the highest index in Lines, not its length; Lines holds Count3 + 1 entries.
        ''' </summary>
        Public Version4 As Integer, Count3 As Integer
        Public Lines() As LineStructure
        Friend Sub LoadLines()
            Dim count As Integer, key As String, i As Integer, value As String
            ' The fallback text is also the value checked below, so getting it back is how a
            ' missing stored count is detected.
            value = DpiScaler.ReadSetting(DpiScaler.ConfigScope.Standard, StringTable2.GetText(533796), StringTable2.GetText(513502), StringTable2.GetText(5584), 500)
            count = value
            ' If only the fallback came back, the defaults are built and saved at once, so the
            ' next load finds a stored list; otherwise the stored count sizes the array and each
            ' line is read by index.
            Select Case value
                Case StringTable2.GetText(5584)
                    LoadDefaultLines()
                    SaveLines()
                Case Else
                    ' Loaded lists always get version 0, whatever version they were saved with.
                    Version4 = 0
                    Count3 = count
                    ReDim Lines(Count3)
                    For i = 0 To Count3
                        key = StringTable2.GetText(9739) & Trim(i)
                        ColorConversion.LoadLine(StringTable2.GetText(533796), key, Lines(i))
                    Next i
            End Select
        End Sub
        Friend Sub LoadAltLines()
            Dim count As Integer, key As String, i As Integer, value As String
            ' Same steps as LoadLines, but against the alternate section; its default branch saves
            ' to that section too.
            value = DpiScaler.ReadSetting(DpiScaler.ConfigScope.Standard, StringTable2.GetText(533821), StringTable2.GetText(513502), StringTable2.GetText(5584), 500)
            count = value
            Select Case value
                Case StringTable2.GetText(5584)
                    LoadDefaultAltLines()
                    SaveAltLines()
                Case Else
                    Version4 = 0
                    Count3 = count
                    ReDim Lines(Count3)
                    For i = 0 To Count3
                        key = StringTable2.GetText(9739) & Trim(i)
                        ColorConversion.LoadLine(StringTable2.GetText(533821), key, Lines(i))
                    Next i
            End Select
        End Sub
        Friend Sub ParseLine(ByVal text As String)
            Dim index As Integer, j As Integer,
                fields() As String = {StringTable2.GetText(2624)},
                fieldCount As Integer = LineParser.ParseFields(text,
                    ReportSettings.LineSeparator, fields)
            ' As in ParseSymbol, short text falls back to the stored main list; the alternate list
            ' is never used here.
            If (fieldCount <= 3) Then
                LoadLines()
            Else
                index = 0
                index += 1
                Version4 = ColorConversion.ToDouble2(fields(index))
                index += 1
                Count3 = ColorConversion.ToDouble2(fields(index))
                ReDim Lines(Count3)
                For j = 0 To Count3
                    index += 1
                    Lines(j).Deserialize(fields(index))
                Next j
            End If
        End Sub
        ''' <summary>
        ''' One solid line of width 1 per group (indices 0 to GroupTypeCount), each in the group's
        ''' default color.
        ''' </summary>
        Friend Sub LoadDefaultLines()
            Version4 = 0
            ' The default list has one line per group type, so Count3 equals GroupTypeCount and
            ' Lines holds GroupTypeCount + 1 entries.
            Count3 = Tolerances.GroupTypeCount
            ReDim Lines(Count3)
            For i As Integer = 0 To Count3
                ' Sizes(i) is read for every index up to GroupTypeCount, so GroupSizeTable must
                ' have at least that many entries.
                Lines(i).Initialize(0, 0, 0, 1, Tolerances.GroupSizeTable.Sizes(i))
            Next i
        End Sub

        ''' <summary>The alternate list starts from the same per-group lines.</summary>
        Friend Sub LoadDefaultAltLines()
            LoadDefaultLines()
        End Sub

        Friend Sub SaveLines()
            Dim i As Integer, oldCursor As Cursor = Cursor.Current, countText As String
            Cursor.Current = Cursors.WaitCursor
            ' The count is written first, and LoadLines reads it back to size the array before it
            ' reads any line.
            countText = Count3.ToString
            DpiScaler.WriteSetting(DpiScaler.ConfigScope.Standard, StringTable2.GetText(533796), StringTable2.GetText(513502), countText, True)
            For i = 0 To Count3
                Dim key As String = StringTable2.GetText(9739) & Trim(i)
                ColorConversion.SaveLine(StringTable2.GetText(533796), key, Lines(i))
            Next i
            Cursor.Current = oldCursor
        End Sub
        Friend Sub SaveAltLines()
            Dim i As Integer, oldCursor As Cursor = Cursor.Current, countText As String
            Cursor.Current = Cursors.WaitCursor
            countText = Count3.ToString
            ' Uses the alternate section that LoadAltLines reads, with the same count key and line
            ' key prefix.
            DpiScaler.WriteSetting(DpiScaler.ConfigScope.Standard, StringTable2.GetText(533821), StringTable2.GetText(513502), countText, True)
            For i = 0 To Count3
                Dim key As String = StringTable2.GetText(9739) & Trim(i)
                ColorConversion.SaveLine(StringTable2.GetText(533821), key, Lines(i))
            Next i
            Cursor.Current = oldCursor
        End Sub

        ''' <summary>
        ''' Returns a boxed copy that callers cast back to LineStructure2. Structure fields go through their own
        ''' Clone and arrays are copied, so the copy shares nothing with the original.
        ''' </summary>
        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim Copy As New LineStructure2
            With Copy
                .Version4 = Version4
                .Count3 = Count3
                ' A Nothing Lines array stays Nothing in the copy; each element is copied through
                ' its own Clone so nested data is not shared.
                If Lines IsNot Nothing Then
                    ReDim .Lines(Lines.GetUpperBound(0))
                    For I As Integer = 0 To Lines.GetUpperBound(0)
                        .Lines(I) = DirectCast(Lines(I).Clone(), LineStructure)
                    Next
                End If
            End With
            Return Copy
        End Function
    End Structure
    Partial Public Structure ColorStructure
        Implements ICloneable
        Public ColorCount As Integer
        Public Colors() As Color

        ''' <summary>
        ''' Returns a boxed copy that callers cast back to ColorStructure. Structure fields go through their own
        ''' Clone and arrays are copied, so the copy shares nothing with the original.
        ''' </summary>
        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim Copy As New ColorStructure
            With Copy
                ' ColorCount is copied as it is and is not checked against the length of the
                ' copied array.
                .ColorCount = ColorCount
                ' Color is a structure, so cloning the array copies every color by value.
                If Colors IsNot Nothing Then .Colors = DirectCast(Colors.Clone(), Color())
            End With
            Return Copy
        End Function
    End Structure
End Module
End Namespace

Namespace Charting
Partial Module Tolerances
    ''' <summary>The shared default symbol, fill and line lists that new chart groups copy.</summary>
    Public GroupTemplates As ChartStructures.SymbolList
    ''' <summary>
    ''' Alternate symbol list, separate from GroupTemplates, of the same SymbolList type.
    ''' </summary>
    Public AltGroupTemplates As ChartStructures.SymbolList
    Public FillLists As ChartStructures.FillStyleList
    ''' <summary>
    ''' These are structures, so plain assignment copies Version4 and Count3 but still shares the
    ''' Lines array; use Clone for a copy that can be changed on its own.
    ''' </summary>
    Public GroupChangeLines As ChartStructures.LineStructure2
    Public GroupMarkers As ChartStructures.LineStructure2
    ''' <summary>The format drop-downs' choices: lines (ChartOptions, grid lines GridOptions), gradients, fills and symbols.</summary>
    Public ChartOptions As New PaletteType(Of ChartStructures.LineStructure)
    ''' <summary>
    ''' A palette of the same line type as ChartOptions, kept separate for the grid-line choices.
    ''' </summary>
    Public GridOptions As New PaletteType(Of ChartStructures.LineStructure)
    Public GradientSet As New PaletteType(Of ChartStructures.GradientStructure)
    Public ButtonLayoutCounts As New PaletteType(Of ChartStructures.FillStructure)
    ''' <summary>
    ''' LayoutConstants and ButtonTable both hold SymbolStructure entries, each in its own palette.
    ''' </summary>
    Public LayoutConstants As New PaletteType(Of ChartStructures.SymbolStructure)
    Public ButtonTable As New PaletteType(Of ChartStructures.SymbolStructure)
End Module
End Namespace
