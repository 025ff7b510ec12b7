' Sets per-entry width codes in ReportSettings, rewrites a string through a fixed chain of
' substitutions, and joins integer ids with a separator.
Namespace Charting
Partial Module OutlineBuilder
    ''' <summary>
    ''' Entries 264 to 281 and 283 to 285 get code 2, entry 90 gets 1, and the rest, including 282,
    ''' get 0. The loop starts at 1, so entry 0 is never set.
    ''' </summary>
    Public Sub InitCharacterWidths()
        For i As Integer = 1 To ReportSettings.EntryCount
            Select Case i
                Case 264 To 281, 283 To 285
                    ReportSettings.Entries(i).WidthCode = 2
                Case 90
                    ReportSettings.Entries(i).WidthCode = 1
                Case Else
                    ReportSettings.Entries(i).WidthCode = 0
            End Select
        Next
    End Sub
    Friend Function NormalizeText(text As String) As String
        ' The replacements run in order, each on the previous result, so a later pattern can match
        ' text produced by an earlier one. Four patterns share one replacement, and two are
        ' deleted.
        Dim result As String = Replace(text, StringTable2.GetText(1741), StringTable2.GetText(171998))
        result = Replace(result, StringTable2.GetText(1422766), StringTable2.GetText(171998))
        result = Replace(result, StringTable2.GetText(49368), StringTable2.GetText(171998))
        result = Replace(result, StringTable2.GetText(175867), "")
        result = Replace(result, StringTable2.GetText(37187), StringTable2.GetText(171998))
        result = Replace(result, StringTable2.GetText(36886), "")
        result = Replace(result, StringTable2.GetText(50052), StringTable2.GetText(77092))
        result = Replace(result, StringTable2.GetText(271946), StringTable2.GetText(413318))
        Return result
    End Function

    ''' <summary>A list of procedure topics: the procedure ids joined by the list separator.</summary>
    Friend Function TopicList(ByVal ids() As Integer) As String
        Dim result As String = ""
        For i As Integer = 0 To ids.Length - 1
            ' The separator goes only between ids, so {3, 7} gives 3, the separator, then 7, and
            ' an empty array returns "".
            result &= CStr(ids(i)) & If(i < ids.Length - 1, ResourceStrings.GetString(37146), "")
        Next
        Return result
    End Function
End Module
End Namespace
