''' <summary>
''' Sends a message code to one of several filler modules, each of which may swap the caller's lines
''' array for a fresh one and fill chosen slots from StringTable.Lookup. Dispatch first resets three
''' fields of SharedState.IterationState, then runs the Select Case, and then calls
''' LookupTables.SetLookupValues with whatever array the filler left. Most fillers allocate indices
''' 0 to 6 and set slots 1, 4 and 6 from two shared keys. GenericMessages instead takes slot 1 from
''' the Title of the SharedState.RecordTable entry at index code. Both parameters are ByRef
''' throughout, so each filler and the final step work on the caller's own variables.
''' </summary>
Module MessageDispatcher
    ''' <summary>
    ''' Routes code to the module that fills its message lines. Codes that match no case, such
    ''' as 1 to 4, 136 to 138 or anything above 310, reach the final lookup step with lines as
    ''' passed in.
    ''' </summary>
    Public Sub Dispatch(ByRef code As Integer, ByRef lines() As String)
        ' These resets run on every call, before any branch, so each dispatch starts with Ratio
        ' and Counter at 0 and MaxCount at 10, whatever the previous code left.
        SharedState.IterationState.Ratio = 0
        SharedState.IterationState.Counter = 0
        SharedState.IterationState.MaxCount = 10
        ' No two Case arms overlap, so their order does not change the outcome; 199, for example,
        ' sits on its own between 191 to 198 and 200 to 207. Gaps such as 176 to 180, 208 to 210,
        ' 290, 294 and 305 match nothing. Code 294 also falls through here, even though
        ' SetCodes292To294Messages has an arm for it.
        Select Case code
            ' 5 and 396 both go to GenericMessages, which indexes RecordTable directly with the
            ' code.
            Case 5, 396
                GenericMessages.SetGenericMessages(code, lines)
            Case 40, 41, 42
                MessageGroup40To42.SetCodes40To42Messages(code, lines)
            Case 66
                ChartPanelParser.SetMessages(code, lines)
            Case 67, 68, 69
                GenericMessages.SetGenericMessages(code, lines)
            Case 84
                ErrorDetails.ResolveErrorDetails(code, lines)
            Case 92, 93, 94, 95, 96, 97, 98, 99
                GenericMessages.SetGenericMessages(code, lines)
            Case 100 To 135
                GenericMessages.SetGenericMessages(code, lines)
            Case 139 To 143
                GenericMessages.SetGenericMessages(code, lines)
            Case 157 To 163
                GenericMessages.SetGenericMessages(code, lines)
            Case 164, 165
                MessageCatalog.SetCodeMessages(code, lines)
            Case 166, 167
                GenericMessages.SetGenericMessages(code, lines)
            Case 168, 169
                MiscMessages.SetMiscMessages(code, lines)
            Case 170 To 175
                GenericMessages.SetGenericMessages(code, lines)
            Case 181 To 188, 346
                GenericMessages.SetGenericMessages(code, lines)
            ' Goes to the same target as 164 and 165. Inside SetCodeMessages, 189 shares its text
            ' with 211 to 213, and 190 shares its text with 214 to 216.
            Case 189, 190
                MessageCatalog.SetCodeMessages(code, lines)
            Case 191 To 198
                ErrorDetails.ResolveErrorDetails(code, lines)
            ' 199 shares a module with 40 to 42, but its arm there fills five slots and uses its
            ' own keys for slots 4 and 6.
            Case 199
                MessageGroup40To42.SetCodes40To42Messages(code, lines)
            Case 200 To 207
                ErrorDetails.ResolveErrorDetails(code, lines)
            Case 211 To 216
                MessageCatalog.SetCodeMessages(code, lines)
            Case 217 To 234
                ErrorDetails.ResolveErrorDetails(code, lines)
            Case 235 To 238
                MiscMessages.SetMiscMessages(code, lines)
            Case 239, 240
                GenericMessages.SetGenericMessages(code, lines)
            Case 241 To 250
                ErrorDetails.ResolveErrorDetails(code, lines)
            Case 251
                GenericMessages.SetGenericMessages(code, lines)
            Case 252, 253
                ErrorDetails.ResolveErrorDetails(code, lines)
            Case 254, 255
                GenericMessages.SetGenericMessages(code, lines)
            Case 256 To 259
                ErrorDetails.ResolveErrorDetails(code, lines)
            ' 288 goes to ErrorDetails, so the 288 arm in MiscMessages is not reached through
            ' Dispatch.
            Case 288
                ErrorDetails.ResolveErrorDetails(code, lines)
            Case 289
                MiscMessages.SetMiscMessages(code, lines)
            Case 291
                ErrorCode291Messages.SetCode291Messages(code, lines)
            Case 292, 293
                MessageGroup292To294.SetCodes292To294Messages(code, lines)
            Case 296
                ErrorCode296Messages.SetCode296Messages(code, lines)
            Case 297
                MiscMessages.SetMiscMessages(code, lines)
            Case 300 To 304, 306 To 310
                ErrorDetails.ResolveErrorDetails(code, lines)
        End Select
        ' Runs for every code, matched or not, and always after the filler. It therefore sees
        ' either the caller's original array or the one the filler allocated.
        LookupTables.SetLookupValues(code, lines)
    End Sub
End Module

Module GenericMessages
    ''' <summary>
    ''' Unlike the other fillers it has no Select Case, so any code passed in gets a fresh 0-to-6
    ''' array with slots 0, 2, 3 and 5 left Nothing.
    ''' </summary>
    Public Sub SetGenericMessages(ByRef code As Integer, ByRef lines() As String)
        ReDim lines(6)
        lines(1) = SharedState.RecordTable(code).Title
        lines(4) = StringTable.Lookup(551926)
        lines(6) = StringTable.Lookup(551953)
    End Sub
End Module

Module ErrorCode291Messages
    ''' <summary>
    ''' Only 291 is handled; any other code returns with lines unchanged.
    ''' </summary>
    Public Sub SetCode291Messages(ByRef code As Integer, ByRef lines() As String)
        Select Case code
            Case 291
                ReDim lines(6)
                lines(1) = StringTable.Lookup(782145)
                lines(4) = StringTable.Lookup(551926)
                lines(6) = StringTable.Lookup(551953)
        End Select
    End Sub
End Module

Module MessageGroup292To294
    ''' <summary>
    ''' 294 shares 292's slot-1 key. Dispatch routes only 292 and 293 here.
    ''' </summary>
    Public Sub SetCodes292To294Messages(ByRef code As Integer, ByRef lines() As String)
        Select Case code
            Case 292, 294
                ReDim lines(6)
                lines(1) = StringTable.Lookup(782252)
                lines(4) = StringTable.Lookup(551926)
                lines(6) = StringTable.Lookup(551953)
            Case 293
                ReDim lines(6)
                lines(1) = StringTable.Lookup(782333)
                lines(4) = StringTable.Lookup(551926)
                lines(6) = StringTable.Lookup(551953)
        End Select
    End Sub
End Module

Module ErrorCode296Messages
    ''' <summary>
    ''' Only 296 is handled; other codes leave lines as passed.
    ''' </summary>
    Public Sub SetCode296Messages(ByRef code As Integer, ByRef lines() As String)
        Select Case code
            Case 296
                ReDim lines(6)
                lines(1) = StringTable.Lookup(782400)
                lines(4) = StringTable.Lookup(551926)
                lines(6) = StringTable.Lookup(551953)
        End Select
    End Sub
End Module

''' <summary>
''' Dispatch calls neither this module nor ReservedMessagesB.
''' </summary>
Module ReservedMessagesA
    ''' <summary>
    ''' Has no cases, so code and lines are left unchanged for every code.
    ''' </summary>
    Public Sub PlaceholderA(ByRef code As Integer, ByRef lines() As String)
        Select Case code
        End Select
    End Sub
End Module

Module ReservedMessagesB
    ''' <summary>
    ''' The empty Select Case only evaluates code, so both parameters come back as they went in.
    ''' </summary>
    Public Sub PlaceholderB(ByRef code As Integer, ByRef lines() As String)
        Select Case code
        End Select
    End Sub
End Module

Module MessageGroup40To42
    ''' <summary>
    ''' 40 to 42 use the common layout with one slot-1 key each. 199 gets a fuller layout.
    ''' </summary>
    Public Sub SetCodes40To42Messages(ByRef code As Integer, ByRef lines() As String)
        Select Case code
            Case 40
                ReDim lines(6)
                lines(1) = StringTable.Lookup(782507)
                lines(4) = StringTable.Lookup(551926)
                lines(6) = StringTable.Lookup(551953)
            Case 41
                ReDim lines(6)
                lines(1) = StringTable.Lookup(349129)
                lines(4) = StringTable.Lookup(551926)
                lines(6) = StringTable.Lookup(551953)
            Case 42
                ReDim lines(6)
                lines(1) = StringTable.Lookup(349501)
                lines(4) = StringTable.Lookup(551926)
                lines(6) = StringTable.Lookup(551953)
            ' This arm fills slots 1 to 4 and 6 with its own keys, leaving only slots 0 and 5
            ' Nothing.
            Case 199
                ReDim lines(6)
                lines(1) = StringTable.Lookup(782614)
                lines(2) = StringTable.Lookup(782659)
                lines(3) = StringTable.Lookup(782676)
                lines(4) = StringTable.Lookup(782695)
                lines(6) = StringTable.Lookup(782740)
        End Select
    End Sub
End Module

Module MiscMessages
    ''' <summary>
    ''' Each arm allocates a fresh array, and a code outside the listed ones returns lines
    ''' unchanged.
    ''' </summary>
    Public Sub SetMiscMessages(ByRef code As Integer, ByRef lines() As String)
        Select Case code
            Case 288
                ' Indices 0 to 20 are allocated but only 1 to 12 are filled, so slots 0 and 13 to
                ' 20 stay Nothing. Slot 6 here uses key 671982 rather than the shared slot-6 key.
                ReDim lines(20)
                lines(1) = StringTable.Lookup(782775)
                lines(2) = StringTable.Lookup(782814)
                lines(3) = StringTable.Lookup(782859)
                lines(4) = StringTable.Lookup(782932)
                lines(5) = StringTable.Lookup(782983)
                lines(6) = StringTable.Lookup(671982)
                lines(7) = StringTable.Lookup(783044)
                lines(8) = StringTable.Lookup(783075)
                lines(9) = StringTable.Lookup(783102)
                lines(10) = StringTable.Lookup(783165)
                lines(11) = StringTable.Lookup(783234)
                lines(12) = StringTable.Lookup(783283)
            Case 289
                ReDim lines(6)
                lines(1) = StringTable.Lookup(783344)
                lines(4) = StringTable.Lookup(551926)
                lines(6) = StringTable.Lookup(551953)
            Case 168
                ReDim lines(6)
                lines(1) = StringTable.Lookup(783437)
                lines(4) = StringTable.Lookup(551926)
                lines(6) = StringTable.Lookup(551953)
            Case 169
                ReDim lines(6)
                lines(1) = StringTable.Lookup(783542)
                lines(4) = StringTable.Lookup(551926)
                lines(6) = StringTable.Lookup(551953)
            Case 297
                ReDim lines(6)
                lines(1) = StringTable.Lookup(783641)
                lines(4) = StringTable.Lookup(551926)
                lines(6) = StringTable.Lookup(551953)
            ' 235 and 236 produce the same array, as do 237 and 238 in the next arm.
            Case 235, 236
                ReDim lines(6)
                lines(1) = StringTable.Lookup(783740)
                lines(4) = StringTable.Lookup(551926)
                lines(6) = StringTable.Lookup(551953)
            Case 237, 238
                ReDim lines(6)
                lines(1) = StringTable.Lookup(783872)
                lines(4) = StringTable.Lookup(551926)
                lines(6) = StringTable.Lookup(551953)
        End Select
    End Sub
End Module
