' Builds a sparse table of message strings for a given code. The routine replaces the caller's
' array with a newly sized one and fills only selected indices with text fetched by numeric key
' from StringTable2.GetText. Callers read each message by its index in the returned array, so the
' index positions are what matters, while gaps and slot 0 stay Nothing. A code not listed leaves
' the caller's array exactly as it was passed in.
Namespace Charting
Friend Module ErrorMessagesFirst
    ''' <summary>
    ''' Both parameters are ByRef, but only messages is assigned here, so the caller's variable ends
    ''' up referring to the new array while messageCode comes back unchanged.
    ''' </summary>
    Sub FillFirstMessages(ByRef messageCode As Integer, ByRef messages() As String)
        ' Each Case allocates with New String(n), which in Visual Basic gives n+1 slots numbered 0
        ' to n. For example, 93 yields 94 slots, so index 93 is the highest index that can be read
        ' for code 181.
        Select Case messageCode
            Case 181
                messages = New String(93) {}
                messages(1) = StringTable2.GetText(783932)
                ' Key 710027 also fills slot 123 of code 186, so both codes show the same text at
                ' these positions.
                messages(2) = StringTable2.GetText(710027)
                messages(10) = StringTable2.GetText(784007)
                messages(11) = StringTable2.GetText(784018)
                messages(12) = StringTable2.GetText(784047)
                messages(13) = StringTable2.GetText(784066)
                messages(14) = StringTable2.GetText(526880)
                messages(30) = StringTable2.GetText(768867)
                messages(31) = StringTable2.GetText(767677)
                messages(32) = StringTable2.GetText(783324)
                messages(33) = StringTable2.GetText(783371)
                messages(34) = StringTable2.GetText(783402)
                messages(35) = StringTable2.GetText(783465)
                messages(36) = StringTable2.GetText(784085)

            Case 182
                ' Only five of these 37 slots are filled (1, 2, 4, 11 and 36), so reading 3 or 12,
                ' for example, returns Nothing.
                messages = New String(36) {}
                messages(1) = StringTable2.GetText(607565)
                messages(2) = StringTable2.GetText(754918)
                messages(4) = StringTable2.GetText(754949)
                messages(11) = StringTable2.GetText(755008)
                messages(36) = StringTable2.GetText(755041)

            Case 186
                ' This is the largest table in the module, with 141 slots. The highest filled
                ' index is 127, so slots 128 to 140 and gaps such as 4 and 8 to 63 remain Nothing.
                messages = New String(140) {}
                messages(1) = StringTable2.GetText(784132)
                messages(2) = StringTable2.GetText(508853)
                messages(3) = StringTable2.GetText(712050)
                messages(5) = StringTable2.GetText(259136)
                messages(6) = StringTable2.GetText(710054)
                messages(7) = StringTable2.GetText(403011)
                messages(64) = StringTable2.GetText(556909)
                messages(66) = StringTable2.GetText(728831)
                messages(67) = StringTable2.GetText(728872)
                messages(75) = StringTable2.GetText(74369)
                messages(76) = StringTable2.GetText(728907)
                messages(81) = StringTable2.GetText(533110)
                messages(91) = StringTable2.GetText(530324)
                messages(94) = StringTable2.GetText(729011)
                messages(110) = StringTable2.GetText(729056)
                messages(111) = StringTable2.GetText(609133)
                messages(112) = StringTable2.GetText(471900)
                messages(113) = StringTable2.GetText(106846)
                messages(114) = StringTable2.GetText(722052)
                messages(115) = StringTable2.GetText(729079)
                messages(116) = StringTable2.GetText(729096)
                messages(117) = StringTable2.GetText(729111)
                messages(118) = StringTable2.GetText(729140)
                messages(119) = StringTable2.GetText(555885)
                messages(120) = StringTable2.GetText(95529)
                messages(121) = StringTable2.GetText(729159)
                messages(122) = StringTable2.GetText(413461)
                messages(123) = StringTable2.GetText(710027)
                messages(124) = StringTable2.GetText(337202)
                messages(126) = StringTable2.GetText(784185)
                messages(127) = StringTable2.GetText(630831)

            Case 187
                ' This makes 140 slots (0 to 139), filled up to index 130; its reader, CapabilityAnalyzer,
                ' reads up to 139 (the capability section's title).
                messages = New String(139) {}
                messages(1) = StringTable2.GetText(784218)
                messages(2) = StringTable2.GetText(784289)
                messages(11) = StringTable2.GetText(784332)
                messages(12) = StringTable2.GetText(784387)
                messages(13) = StringTable2.GetText(784472)
                messages(14) = StringTable2.GetText(784547)
                messages(15) = StringTable2.GetText(784632)
                messages(20) = StringTable2.GetText(784713)
                messages(25) = StringTable2.GetText(662671)
                messages(28) = StringTable2.GetText(631922)
                messages(34) = StringTable2.GetText(784756)
                messages(35) = StringTable2.GetText(722185)
                messages(36) = StringTable2.GetText(50052)
                messages(37) = StringTable2.GetText(523827)
                messages(38) = StringTable2.GetText(527147)
                messages(39) = StringTable2.GetText(505454)
                messages(40) = StringTable2.GetText(577039)
                messages(48) = StringTable2.GetText(505461)
                ' Slots 129 and 130 sit far past the block that ends at 48, leaving 49 to 128 as
                ' Nothing between them.
                messages(129) = StringTable2.GetText(754891)
                messages(130) = StringTable2.GetText(413472)
        End Select
    End Sub
End Module
End Namespace
