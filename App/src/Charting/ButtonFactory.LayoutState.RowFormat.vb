' LayoutState holds a button row's layout state and turns it into delimited text. ToRowString
' increments the current counter's use count and shifts Position and Adjustment by Mode unless
' TopHeld is set. It then joins eleven fields with the separator from GetText(76844) and hands the
' mode flags to UpdateState. FormatRange splits text into lines and fields and rewrites numeric
' fields that are not excluded.
Imports BRAVATRO.Enums

Namespace Charting
Partial Module ButtonFactory
Partial Public Structure LayoutState
    Public Index As Int32
    Public Position As Int32
    Public Mode As ButtonMode
    Public Counters As Counter()
    Public Adjustment As Int32
    Public DefaultSpacing As Int32
    Public Highlight As Boolean
    Public Dirty As Boolean
    Public TopHeld As Boolean

    ''' <summary>
    ''' An override of zero means the stored field is used instead, so zero itself can never be
    ''' forced through an override.
    ''' </summary>
    Public Function ToRowString(ByVal text As String, ByVal name As String, ByVal value As Int32, Optional ByVal extra As String = "", Optional ByVal spacingOverride As Int32 = 0, Optional ByVal positionOverride As Int32 = 0, Optional ByVal adjustmentOverride As Int32 = 0, Optional ByVal size As Int32 = 0, Optional ByVal level As Int32 = 0, Optional ByVal extent As Int32 = 0) As String
        Dim nextMode As ButtonMode = ButtonMode.Pair
        Dim k As Int32, parts() As String, computedSize As Int32 = ComputeSize(_ButtonType.Spreadsheet_101, level, extent, size, False)
        ' These shifts persist in the structure. For example, in Medium mode Position 20 becomes
        ' 27 and Adjustment 0 becomes -10. Modes other than HeadingPanel and Medium leave both
        ' values unchanged.
        If Not TopHeld Then
            Select Case Mode
                Case Is = ButtonMode.HeadingPanel
                    Position += 10
                Case Is = ButtonMode.Medium
                    Position += 7
                    Adjustment -= 10
            End Select
        End If
        ' Counters must have an element at Index. The count is incremented before it is emitted,
        ' so the first row reports 1.
        Counters(Index).UseCount += 1
        ' Elements 1 through 11 are used and element 0 stays empty.
        ReDim parts(11)
        parts(1) = Counters(Index).UseCount
        parts(2) = CType(_ButtonType.Spreadsheet_101, Int32).ToString
        parts(3) = CStr(Index - 1)
        parts(4) = computedSize
        parts(5) = If(positionOverride = 0, Position, positionOverride) & StringTable2.GetText(50052) & If(adjustmentOverride = 0, Adjustment, adjustmentOverride)
        parts(6) = size
        parts(7) = If(spacingOverride = 0, DefaultSpacing, spacingOverride)
        parts(8) = value.ToString
        parts(9) = name.ToString
        parts(10) = text
        parts(11) = extra
        ' The separator goes only between fields, so the eleven fields are joined by ten
        ' separators.
        For k = 1 To 11
            ToRowString &= parts(k) & If(k < 11, StringTable2.GetText(76844), "")
        Next
        ' UpdateState always receives Pair as the next mode from here.
        UpdateState(nextMode, Mode, Dirty, level, Highlight)
    End Function

    Public Function FormatRange(ByVal text As String, Optional ByVal exclusions As String = "") As String
        Dim lines(0), fields(0) As String
        Dim convert As Boolean
        Dim leadingTab, trailingTab, hasField As Boolean
        Dim lineCount As Int32, fieldCount As Int32, exclusionCount As Int32, result As String, excluded(0) As String
        ' A leading or trailing separator is stripped before splitting and put back once the
        ' fields have been rebuilt.
        If Left(text, 1) = StringTable2.GetText(76844) Then
            text = Right$(text, text.Length - 1)
            leadingTab = True
        End If
        If Right(text, 1) = StringTable2.GetText(76844) Then
            text = Left(text, text.Length - 1)
            trailingTab = True
        End If
        exclusionCount = LineParser.SplitWords(exclusions, excluded)
        lineCount = LineParser.GetColumnCount(text, StringTable2.GetText(37146), lines)
        For n1 As Int32 = 1 To lineCount
            fieldCount = LineParser.SplitFields(lines(n1), fields)
            hasField = False
            For c1 As Int32 = 1 To fieldCount
                ' Empty fields are dropped, so the GetText(50052) joiner appears only between kept
                ' fields.
                If fields(c1) <> "" Then
                    If hasField Then result &= StringTable2.GetText(50052)
                    convert = True
                    For c2 As Int32 = 1 To exclusionCount
                        If fields(c1) = excluded(c2) Then convert = False
                    Next
                    ' A matching field becomes the GetText(171998) prefix plus its absolute value,
                    ' so "-12" gives the prefix and "12". CInt rounds "2.5" to 2 and throws on
                    ' values outside Int32.
                    If convert And Information.IsNumeric(fields(c1)) And fields(c1) <> StringTable2.GetText(5584) Then
                        result &= StringTable2.GetText(171998) & Math.Abs(CInt(fields(c1)))
                    Else : result &= fields(c1)
                    End If
                    hasField = True
                End If
            Next
            ' The line delimiter is added only between lines, not after the last.
            result &= If(n1 < lineCount, StringTable2.GetText(37146), "")
        Next
        If leadingTab Then result = StringTable2.GetText(76844) & result
        If trailingTab Then result &= StringTable2.GetText(76844)
        Return result
    End Function

End Structure
End Module
End Namespace
