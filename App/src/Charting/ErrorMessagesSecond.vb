' Fills a per-code message array for codes 201 to 203, following the same pattern as the first
' module. The caller's array is replaced by a new 21-slot one (indices 0 to 20), and slots 1 to 16
' are loaded from StringTable2.GetText. Slot 0 and slots 17 to 20 are left as Nothing. Any other
' code leaves the passed array unchanged.
Namespace Charting
Friend Module ErrorMessagesSecond
    Sub FillSecondMessages(ByRef messageCode As Integer, ByRef messages() As String)
        Select Case messageCode
            Case 201
                ' Each GetText call runs while the array is built, so the text is fixed at fill
                ' time rather than looked up when a slot is read.
                messages = New String(20) {}
                messages(1) = StringTable2.GetText(784793)
                messages(2) = StringTable2.GetText(529888)
                messages(3) = StringTable2.GetText(784872)
                messages(4) = StringTable2.GetText(577283)
                messages(5) = StringTable2.GetText(784967)
                messages(6) = StringTable2.GetText(785040)
                messages(7) = StringTable2.GetText(785131)
                messages(8) = StringTable2.GetText(577580)
                messages(9) = StringTable2.GetText(635283)
                messages(10) = StringTable2.GetText(785192)
                messages(11) = StringTable2.GetText(785245)
                messages(12) = StringTable2.GetText(785364)
                messages(13) = StringTable2.GetText(785437)
                ' Slots 13 and 14 use the same key, 785437, so they hold identical text, and the
                ' same pairing repeats in 202 and 203.
                messages(14) = StringTable2.GetText(785437)
                messages(15) = StringTable2.GetText(785462)
                messages(16) = StringTable2.GetText(785501)
            ' Code 202 matches 201 in every slot except 1 and 4, and its slot 4 key, 785635, is
            ' shared with 203, so 202 and 203 differ only at slot 1.
            Case 202
                messages = New String(20) {}
                messages(1) = StringTable2.GetText(785560)
                messages(2) = StringTable2.GetText(529888)
                messages(3) = StringTable2.GetText(784872)
                messages(4) = StringTable2.GetText(785635)
                messages(5) = StringTable2.GetText(784967)
                messages(6) = StringTable2.GetText(785040)
                messages(7) = StringTable2.GetText(785131)
                messages(8) = StringTable2.GetText(577580)
                messages(9) = StringTable2.GetText(635283)
                messages(10) = StringTable2.GetText(785192)
                messages(11) = StringTable2.GetText(785245)
                messages(12) = StringTable2.GetText(785364)
                messages(13) = StringTable2.GetText(785437)
                messages(14) = StringTable2.GetText(785437)
                messages(15) = StringTable2.GetText(785462)
                messages(16) = StringTable2.GetText(785501)
            Case 203
                messages = New String(20) {}
                ' Slot 1 is the only slot that sets 203 apart from 202. To keep the three tables
                ' matching, a change to any shared key below has to be repeated in each case.
                messages(1) = StringTable2.GetText(785734)
                messages(2) = StringTable2.GetText(529888)
                messages(3) = StringTable2.GetText(784872)
                messages(4) = StringTable2.GetText(785635)
                messages(5) = StringTable2.GetText(784967)
                messages(6) = StringTable2.GetText(785040)
                messages(7) = StringTable2.GetText(785131)
                messages(8) = StringTable2.GetText(577580)
                messages(9) = StringTable2.GetText(635283)
                messages(10) = StringTable2.GetText(785192)
                messages(11) = StringTable2.GetText(785245)
                messages(12) = StringTable2.GetText(785364)
                messages(13) = StringTable2.GetText(785437)
                messages(14) = StringTable2.GetText(785437)
                messages(15) = StringTable2.GetText(785462)
                messages(16) = StringTable2.GetText(785501)
        End Select
    End Sub
End Module
End Namespace
