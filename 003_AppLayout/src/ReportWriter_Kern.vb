Module MessageDispatcher
    ''' <summary>
    ''' Routes code d to the module that fills its message lines. Codes that match no case, such
    ''' as 1 to 4, 136 to 138 or anything above 310, reach the final lookup step with e as
    ''' passed in.
    ''' </summary>
    Public Sub Dispatch(ByRef d As Integer, ByRef e() As String)
        ' Reset before every dispatch, so each message starts with ratio 0, counter 0 and a
        ' limit of 10, even when no case matches.
        SharedState.IterationState.Ratio = 0
        SharedState.IterationState.Counter = 0
        SharedState.IterationState.MaxCount = 10
        ' Select Case takes only the first matching case. The ranges here do not overlap, so
        ' moving a code to another handler means removing it from its current case as well.
        Select Case d
            Case 5, 396
                GenericMessages.SetGenericMessages(d, e)
            Case 40, 41, 42
                MessageGroup40To42.SetCodes40To42Messages(d, e)
            Case 66
                ChartPanelParser.SetMessages(d, e)
            Case 67, 68, 69
                GenericMessages.SetGenericMessages(d, e)
            Case 84
                ErrorDetails.ResolveErrorDetails(d, e)
            Case 92, 93, 94, 95, 96, 97, 98, 99
                GenericMessages.SetGenericMessages(d, e)
            Case 100 To 135
                GenericMessages.SetGenericMessages(d, e)
            Case 139 To 143
                GenericMessages.SetGenericMessages(d, e)
            Case 157 To 163
                GenericMessages.SetGenericMessages(d, e)
            Case 164, 165
                MessageCatalog.SetCodeMessages(d, e)
            Case 166, 167
                GenericMessages.SetGenericMessages(d, e)
            Case 168, 169
                MiscMessages.SetMiscMessages(d, e)
            Case 170 To 175
                GenericMessages.SetGenericMessages(d, e)
            Case 181 To 188, 346
                GenericMessages.SetGenericMessages(d, e)
            Case 189, 190
                MessageCatalog.SetCodeMessages(d, e)
            Case 191 To 198
                ErrorDetails.ResolveErrorDetails(d, e)
            Case 199
                MessageGroup40To42.SetCodes40To42Messages(d, e)
            Case 200 To 207
                ErrorDetails.ResolveErrorDetails(d, e)
            Case 211 To 216
                MessageCatalog.SetCodeMessages(d, e)
            Case 217 To 234
                ErrorDetails.ResolveErrorDetails(d, e)
            Case 235 To 238
                MiscMessages.SetMiscMessages(d, e)
            Case 239, 240
                GenericMessages.SetGenericMessages(d, e)
            Case 241 To 250
                ErrorDetails.ResolveErrorDetails(d, e)
            Case 251
                GenericMessages.SetGenericMessages(d, e)
            Case 252, 253
                ErrorDetails.ResolveErrorDetails(d, e)
            Case 254, 255
                GenericMessages.SetGenericMessages(d, e)
            Case 256 To 259
                ErrorDetails.ResolveErrorDetails(d, e)
            Case 288
                ErrorDetails.ResolveErrorDetails(d, e)
            Case 289
                MiscMessages.SetMiscMessages(d, e)
            Case 291
                ErrorCode291Messages.SetCode291Messages(d, e)
            Case 292, 293
                MessageGroup292To294.SetCodes292To294Messages(d, e)
            Case 296
                ErrorCode296Messages.SetCode296Messages(d, e)
            Case 297
                MiscMessages.SetMiscMessages(d, e)
            Case 300 To 304, 306 To 310
                ErrorDetails.ResolveErrorDetails(d, e)
        End Select
        ' Runs after every case, including unmatched codes, so it sees the lines the handler
        ' just wrote. Called before the handler, anything it set would be lost to the
        ' handler's ReDim.
        LookupTables.SetLookupValues(d, e)
    End Sub
End Module

Module GenericMessages
    Public Sub SetGenericMessages(ByRef d As Integer, ByRef e() As String)
        ' Every code routed here gets indices 0 to 6, and the caller's contents are discarded.
        ' Slots 0, 2, 3 and 5 stay Nothing.
        ReDim e(6)
        e(1) = SharedState.RecordTable(d).Title
        e(4) = StringTable.Lookup(551926)
        e(6) = StringTable.Lookup(551953)
    End Sub
End Module

Module ErrorCode291Messages
    Public Sub SetCode291Messages(ByRef d As Integer, ByRef e() As String)
        Select Case d
            Case 291
                ReDim e(6)
                e(1) = StringTable.Lookup(782145)
                e(4) = StringTable.Lookup(551926)
                e(6) = StringTable.Lookup(551953)
        End Select
    End Sub
End Module

Module MessageGroup292To294
    Public Sub SetCodes292To294Messages(ByRef d As Integer, ByRef e() As String)
        Select Case d
            ' Codes 292 and 294 share one line-1 text.
            Case 292, 294
                ReDim e(6)
                e(1) = StringTable.Lookup(782252)
                e(4) = StringTable.Lookup(551926)
                e(6) = StringTable.Lookup(551953)
            Case 293
                ReDim e(6)
                e(1) = StringTable.Lookup(782333)
                e(4) = StringTable.Lookup(551926)
                e(6) = StringTable.Lookup(551953)
        End Select
    End Sub
End Module

Module ErrorCode296Messages
    Public Sub SetCode296Messages(ByRef d As Integer, ByRef e() As String)
        Select Case d
            Case 296
                ReDim e(6)
                e(1) = StringTable.Lookup(782400)
                e(4) = StringTable.Lookup(551926)
                e(6) = StringTable.Lookup(551953)
        End Select
    End Sub
End Module

Module ReservedMessagesA
    ''' <summary>
    ''' Has no cases, so d and e are left unchanged for every code.
    ''' </summary>
    Public Sub PlaceholderA(ByRef d As Integer, ByRef e() As String)
        Select Case d
        End Select
    End Sub
End Module

Module ReservedMessagesB
    Public Sub PlaceholderB(ByRef d As Integer, ByRef e() As String)
        Select Case d
        End Select
    End Sub
End Module

''' <summary>
''' Besides 40 to 42, this also fills code 199, which Dispatch routes here.
''' </summary>
Module MessageGroup40To42
    Public Sub SetCodes40To42Messages(ByRef d As Integer, ByRef e() As String)
        Select Case d
            Case 40
                ReDim e(6)
                e(1) = StringTable.Lookup(782507)
                e(4) = StringTable.Lookup(551926)
                e(6) = StringTable.Lookup(551953)
            Case 41
                ReDim e(6)
                e(1) = StringTable.Lookup(349129)
                e(4) = StringTable.Lookup(551926)
                e(6) = StringTable.Lookup(551953)
            Case 42
                ReDim e(6)
                e(1) = StringTable.Lookup(349501)
                e(4) = StringTable.Lookup(551926)
                e(6) = StringTable.Lookup(551953)
            Case 199
                ReDim e(6)
                e(1) = StringTable.Lookup(782614)
                e(2) = StringTable.Lookup(782659)
                e(3) = StringTable.Lookup(782676)
                e(4) = StringTable.Lookup(782695)
                e(6) = StringTable.Lookup(782740)
        End Select
    End Sub
End Module

Module MiscMessages
    Public Sub SetMiscMessages(ByRef d As Integer, ByRef e() As String)
        Select Case d
            Case 288
                ReDim e(20)
                e(1) = StringTable.Lookup(782775)
                e(2) = StringTable.Lookup(782814)
                e(3) = StringTable.Lookup(782859)
                e(4) = StringTable.Lookup(782932)
                e(5) = StringTable.Lookup(782983)
                e(6) = StringTable.Lookup(671982)
                e(7) = StringTable.Lookup(783044)
                e(8) = StringTable.Lookup(783075)
                e(9) = StringTable.Lookup(783102)
                e(10) = StringTable.Lookup(783165)
                e(11) = StringTable.Lookup(783234)
                e(12) = StringTable.Lookup(783283)
            Case 289
                ReDim e(6)
                e(1) = StringTable.Lookup(783344)
                e(4) = StringTable.Lookup(551926)
                e(6) = StringTable.Lookup(551953)
            Case 168
                ReDim e(6)
                e(1) = StringTable.Lookup(783437)
                e(4) = StringTable.Lookup(551926)
                e(6) = StringTable.Lookup(551953)
            Case 169
                ReDim e(6)
                e(1) = StringTable.Lookup(783542)
                e(4) = StringTable.Lookup(551926)
                e(6) = StringTable.Lookup(551953)
            Case 297
                ReDim e(6)
                e(1) = StringTable.Lookup(783641)
                e(4) = StringTable.Lookup(551926)
                e(6) = StringTable.Lookup(551953)
            ' Codes 235 and 236 share one text, as do 237 and 238.
            Case 235, 236
                ReDim e(6)
                e(1) = StringTable.Lookup(783740)
                e(4) = StringTable.Lookup(551926)
                e(6) = StringTable.Lookup(551953)
            Case 237, 238
                ReDim e(6)
                e(1) = StringTable.Lookup(783872)
                e(4) = StringTable.Lookup(551926)
                e(6) = StringTable.Lookup(551953)
        End Select
    End Sub
End Module
