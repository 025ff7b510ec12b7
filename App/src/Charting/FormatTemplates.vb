' Fills a caller's string array with template texts chosen by a numeric index, and every text
' comes from StringTable2.GetText. One Select Case maps the index to a fixed layout. Most indices
' produce a seven-slot array with slots 1, 4 and 6 filled, and only slot 1 differs between them.
' Index 34 produces a ninety-six-slot array with slots 1 through 8 filled. The array is passed
' ByRef, so the caller's array is replaced rather than filled in place, and an index with no Case
' leaves it as it was.
Namespace Charting
Module FormatTemplates
    ''' <summary>
    ''' Callers must read slots by position, because the layout depends on the index. For example,
    ''' index 12 yields bounds 0 to 6 with texts at 1, 4 and 6 and Nothing at 0, 2, 3 and 5, while
    ''' index 34 yields bounds 0 to 95 with texts at 1 through 8. Unfilled slots stay Nothing, so
    ''' code that walks the whole array has to skip them.
    ''' </summary>
    Public Sub LoadTemplates(ByRef index As Integer, ByRef templates() As String)
        ' There is no Case Else, so indices below 6, 40 to 42, 62, 65 to 144 and above 155 fall
        ' through without touching templates. For such an index, a caller that passed Nothing gets
        ' Nothing back, and one that passed an earlier array keeps its old contents.
        Select Case index
            Case 6
                ' ReDim without Preserve discards what the caller's array held, so no entry from
                ' an earlier call survives into the new layout. Upper bound 6 gives seven
                ' elements, indices 0 through 6.
                ReDim templates(6)
                templates(1) = StringTable2.GetText(1422771)
                ' Every seven-slot case fills slots 4 and 6 from the same pair of ids, 754891 and
                ' 788622. Each case repeats the pair, so changing an id here changes it only for
                ' index 6; the other cases must be edited one by one to stay consistent.
                templates(4) = StringTable2.GetText(754891)
                templates(6) = StringTable2.GetText(788622)
            Case 7
                ReDim templates(6)
                templates(1) = StringTable2.GetText(1422892)
                templates(4) = StringTable2.GetText(754891)
                templates(6) = StringTable2.GetText(788622)
            Case 8
                ReDim templates(6)
                templates(1) = StringTable2.GetText(1422959)
                templates(4) = StringTable2.GetText(754891)
                templates(6) = StringTable2.GetText(788622)
            Case 9
                ReDim templates(6)
                templates(1) = StringTable2.GetText(1423089)
                templates(4) = StringTable2.GetText(754891)
                templates(6) = StringTable2.GetText(788622)
            Case 10
                ReDim templates(6)
                templates(1) = StringTable2.GetText(1423164)
                templates(4) = StringTable2.GetText(754891)
                templates(6) = StringTable2.GetText(788622)
            Case 11
                ReDim templates(6)
                templates(1) = StringTable2.GetText(1423334)
                templates(4) = StringTable2.GetText(754891)
                templates(6) = StringTable2.GetText(788622)
            Case 12
                ReDim templates(6)
                templates(1) = StringTable2.GetText(1423449)
                templates(4) = StringTable2.GetText(754891)
                templates(6) = StringTable2.GetText(788622)
            Case 13
                ReDim templates(6)
                templates(1) = StringTable2.GetText(1423595)
                templates(4) = StringTable2.GetText(754891)
                templates(6) = StringTable2.GetText(788622)
            Case 14
                ReDim templates(6)
                templates(1) = StringTable2.GetText(1423733)
                templates(4) = StringTable2.GetText(754891)
                templates(6) = StringTable2.GetText(788622)
            Case 15
                ReDim templates(6)
                templates(1) = StringTable2.GetText(1423869)
                templates(4) = StringTable2.GetText(754891)
                templates(6) = StringTable2.GetText(788622)
            Case 16
                ReDim templates(6)
                templates(1) = StringTable2.GetText(1424015)
                templates(4) = StringTable2.GetText(754891)
                templates(6) = StringTable2.GetText(788622)
            Case 17
                ReDim templates(6)
                templates(1) = StringTable2.GetText(1424106)
                templates(4) = StringTable2.GetText(754891)
                templates(6) = StringTable2.GetText(788622)
            Case 18
                ReDim templates(6)
                templates(1) = StringTable2.GetText(1424270)
                templates(4) = StringTable2.GetText(754891)
                templates(6) = StringTable2.GetText(788622)
            Case 19
                ReDim templates(6)
                templates(1) = StringTable2.GetText(1424420)
                templates(4) = StringTable2.GetText(754891)
                templates(6) = StringTable2.GetText(788622)
            Case 20
                ReDim templates(6)
                templates(1) = StringTable2.GetText(1424525)
                templates(4) = StringTable2.GetText(754891)
                templates(6) = StringTable2.GetText(788622)
            Case 21
                ReDim templates(6)
                templates(1) = StringTable2.GetText(1424642)
                templates(4) = StringTable2.GetText(754891)
                templates(6) = StringTable2.GetText(788622)
            Case 22
                ReDim templates(6)
                templates(1) = StringTable2.GetText(1424772)
                templates(4) = StringTable2.GetText(754891)
                templates(6) = StringTable2.GetText(788622)
            Case 23
                ReDim templates(6)
                templates(1) = StringTable2.GetText(1424936)
                templates(4) = StringTable2.GetText(754891)
                templates(6) = StringTable2.GetText(788622)
            Case 24
                ReDim templates(6)
                templates(1) = StringTable2.GetText(1425043)
                templates(4) = StringTable2.GetText(754891)
                templates(6) = StringTable2.GetText(788622)
            Case 25
                ReDim templates(6)
                templates(1) = StringTable2.GetText(1425122)
                templates(4) = StringTable2.GetText(754891)
                templates(6) = StringTable2.GetText(788622)
            Case 26
                ReDim templates(6)
                templates(1) = StringTable2.GetText(1425219)
                templates(4) = StringTable2.GetText(754891)
                templates(6) = StringTable2.GetText(788622)
            Case 27
                ReDim templates(6)
                ' From index 27 through 33, and again at 35, the slot-1 id leaves the rising
                ' sequence used for 6 to 26. The id for an index therefore cannot be worked out
                ' from its neighbours and must be read from its own Case.
                templates(1) = StringTable2.GetText(912267)
                templates(4) = StringTable2.GetText(754891)
                templates(6) = StringTable2.GetText(788622)
            Case 28
                ReDim templates(6)
                templates(1) = StringTable2.GetText(1266114)
                templates(4) = StringTable2.GetText(754891)
                templates(6) = StringTable2.GetText(788622)
            Case 29
                ReDim templates(6)
                templates(1) = StringTable2.GetText(912793)
                templates(4) = StringTable2.GetText(754891)
                templates(6) = StringTable2.GetText(788622)
            Case 30
                ReDim templates(6)
                templates(1) = StringTable2.GetText(920436)
                templates(4) = StringTable2.GetText(754891)
                templates(6) = StringTable2.GetText(788622)
            Case 31
                ReDim templates(6)
                templates(1) = StringTable2.GetText(921497)
                templates(4) = StringTable2.GetText(754891)
                templates(6) = StringTable2.GetText(788622)
            Case 32
                ReDim templates(6)
                templates(1) = StringTable2.GetText(925966)
                templates(4) = StringTable2.GetText(754891)
                templates(6) = StringTable2.GetText(788622)
            Case 33
                ReDim templates(6)
                templates(1) = StringTable2.GetText(934922)
                templates(4) = StringTable2.GetText(754891)
                templates(6) = StringTable2.GetText(788622)
            ' Index 34 sits between seven-slot cases, so a caller stepping through 33, 34 and 35
            ' sees the upper bound go from 6 to 95 and back to 6.
            Case 34
                ' This is the only layout that fills slots 2, 3, 5, 7 and 8, and it gives slots 4
                ' and 6 their own ids instead of the shared pair; slot 0 and slots 9 through 95
                ' stay Nothing.
                ReDim templates(95)
                templates(1) = StringTable2.GetText(765758)
                templates(2) = StringTable2.GetText(765807)
                templates(3) = StringTable2.GetText(765836)
                templates(4) = StringTable2.GetText(765875)
                templates(5) = StringTable2.GetText(765908)
                templates(6) = StringTable2.GetText(765957)
                templates(7) = StringTable2.GetText(766018)
                templates(8) = StringTable2.GetText(766075)
            Case 35
                ReDim templates(6)
                templates(1) = StringTable2.GetText(762190)
                templates(4) = StringTable2.GetText(754891)
                templates(6) = StringTable2.GetText(788622)
            ' A comma list matches either value, so indices 36 and 37 produce identical arrays, as
            ' do 38 and 39 in the next Case.
            Case 36, 37
                ReDim templates(6)
                templates(1) = StringTable2.GetText(1425300)
                templates(4) = StringTable2.GetText(754891)
                templates(6) = StringTable2.GetText(788622)
            Case 38, 39
                ReDim templates(6)
                templates(1) = StringTable2.GetText(1425397)
                templates(4) = StringTable2.GetText(754891)
                templates(6) = StringTable2.GetText(788622)
            Case 43
                ReDim templates(6)
                templates(1) = StringTable2.GetText(1425496)
                templates(4) = StringTable2.GetText(754891)
                templates(6) = StringTable2.GetText(788622)
            Case 44
                ReDim templates(6)
                templates(1) = StringTable2.GetText(1425613)
                templates(4) = StringTable2.GetText(754891)
                templates(6) = StringTable2.GetText(788622)
            Case 45
                ReDim templates(6)
                templates(1) = StringTable2.GetText(1425763)
                templates(4) = StringTable2.GetText(754891)
                templates(6) = StringTable2.GetText(788622)
            ' Case 46 To 49 includes both ends. For example, index 47 matches here and yields a
            ' seven-slot array whose slot 1 comes from id 1425905. The next three ranges also
            ' cover four indices each, up to 61.
            Case 46 To 49
                ReDim templates(6)
                templates(1) = StringTable2.GetText(1425905)
                templates(4) = StringTable2.GetText(754891)
                templates(6) = StringTable2.GetText(788622)
            Case 50 To 53
                ReDim templates(6)
                templates(1) = StringTable2.GetText(1426035)
                templates(4) = StringTable2.GetText(754891)
                templates(6) = StringTable2.GetText(788622)
            Case 54 To 57
                ReDim templates(6)
                templates(1) = StringTable2.GetText(1426197)
                templates(4) = StringTable2.GetText(754891)
                templates(6) = StringTable2.GetText(788622)
            Case 58 To 61
                ReDim templates(6)
                templates(1) = StringTable2.GetText(1426355)
                templates(4) = StringTable2.GetText(754891)
                templates(6) = StringTable2.GetText(788622)
            ' Index 62 has no Case between 58 To 61 and 63, so it leaves templates untouched.
            Case 63
                ReDim templates(6)
                templates(1) = StringTable2.GetText(1426470)
                templates(4) = StringTable2.GetText(754891)
                templates(6) = StringTable2.GetText(788622)
            Case 64
                ReDim templates(6)
                templates(1) = StringTable2.GetText(1426553)
                templates(4) = StringTable2.GetText(754891)
                templates(6) = StringTable2.GetText(788622)
            ' Indices 145, 146 and 147 share one slot-1 text. From 148 to 155 each index has its
            ' own, and 155 is the highest index that produces a layout.
            Case 145 To 147
                ReDim templates(6)
                templates(1) = StringTable2.GetText(1426648)
                templates(4) = StringTable2.GetText(754891)
                templates(6) = StringTable2.GetText(788622)
            Case 148
                ReDim templates(6)
                templates(1) = StringTable2.GetText(1426814)
                templates(4) = StringTable2.GetText(754891)
                templates(6) = StringTable2.GetText(788622)
            Case 149
                ReDim templates(6)
                templates(1) = StringTable2.GetText(1426911)
                templates(4) = StringTable2.GetText(754891)
                templates(6) = StringTable2.GetText(788622)
            Case 150
                ReDim templates(6)
                templates(1) = StringTable2.GetText(1427008)
                templates(4) = StringTable2.GetText(754891)
                templates(6) = StringTable2.GetText(788622)
            Case 151
                ReDim templates(6)
                templates(1) = StringTable2.GetText(1427107)
                templates(4) = StringTable2.GetText(754891)
                templates(6) = StringTable2.GetText(788622)
            Case 152
                ReDim templates(6)
                templates(1) = StringTable2.GetText(1427251)
                templates(4) = StringTable2.GetText(754891)
                templates(6) = StringTable2.GetText(788622)
            Case 153
                ReDim templates(6)
                templates(1) = StringTable2.GetText(1427387)
                templates(4) = StringTable2.GetText(754891)
                templates(6) = StringTable2.GetText(788622)
            Case 154
                ReDim templates(6)
                templates(1) = StringTable2.GetText(1427553)
                templates(4) = StringTable2.GetText(754891)
                templates(6) = StringTable2.GetText(788622)
            Case 155
                ReDim templates(6)
                templates(1) = StringTable2.GetText(1427711)
                templates(4) = StringTable2.GetText(754891)
                templates(6) = StringTable2.GetText(788622)
        End Select
    End Sub
End Module
End Namespace
