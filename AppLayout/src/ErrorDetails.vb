' Maps a numeric error code to a small array of display strings fetched through
' ResourceStrings.Lookup. A single Select Case picks the branch, and each filled branch rebuilds
' the caller's array. It then puts a code-specific string at index 1 and two strings shared by
' every filled branch at indices 4 and 6. The result travels back only through the ByRef array, so
' the caller owns it and reads it after the call. Codes with no matching case, and the two codes
' whose cases are empty, leave the array exactly as it was passed in.
Option Explicit On
Option Strict On


''' <summary>
''' Holds no fields of its own, so the routine's result depends only on its arguments and on what
''' ResourceStrings.Lookup returns for each id.
''' </summary>
Friend Module ErrorDetails
    ''' <summary>
    ''' errorNumber is declared ByRef but is only read, so the caller's value is unchanged
    ''' afterwards. For a matched, non-empty case, the caller's details reference ends up pointing
    ''' at a newly allocated array. Anything the caller had stored in it before is no longer
    ''' reachable through that variable.
    ''' </summary>
    Public Sub ResolveErrorDetails(ByRef errorNumber As Integer, ByRef details() As String)
        ' Every listed value appears in exactly one case, so the order of the cases does not
        ' change which branch runs. If a value were added to a second case, only the earlier one
        ' would ever match. There is no Case Else, so an unlisted code such as 305 or 199 skips
        ' every branch and returns with details untouched.
        Select Case errorNumber
            Case 259
                ' ReDim without Preserve discards the old contents and sets the upper bound to 6,
                ' giving seven elements, indices 0 through 6, all Nothing. Only indices 1, 4 and 6
                ' are then assigned, so indices 0, 2, 3 and 5 stay Nothing. Any code reading the
                ' array must tolerate Nothing in those slots.
                ReDim details(6)
                ' Index 1 carries the only text that differs between branches. For errorNumber
                ' 259, this sets details(1) to Lookup(783995), and the next two lines fill the
                ' shared slots.
                details(1) = ResourceStrings.Lookup(783995)
                ' Ids 551926 and 551953 are identical in every filled branch. Changing what
                ' indices 4 or 6 show means editing each branch in the same way, or the codes will
                ' start to disagree.
                details(4) = ResourceStrings.Lookup(551926)
                details(6) = ResourceStrings.Lookup(551953)
            Case 257
                ReDim details(6)
                details(1) = ResourceStrings.Lookup(784175)
                details(4) = ResourceStrings.Lookup(551926)
                details(6) = ResourceStrings.Lookup(551953)
            Case 256
                ReDim details(6)
                details(1) = ResourceStrings.Lookup(784347)
                details(4) = ResourceStrings.Lookup(551926)
                details(6) = ResourceStrings.Lookup(551953)
            Case 248
                ReDim details(6)
                details(1) = ResourceStrings.Lookup(784529)
                details(4) = ResourceStrings.Lookup(551926)
                details(6) = ResourceStrings.Lookup(551953)
            Case 247
                ReDim details(6)
                details(1) = ResourceStrings.Lookup(784689)
                details(4) = ResourceStrings.Lookup(551926)
                details(6) = ResourceStrings.Lookup(551953)
            Case 246
                ReDim details(6)
                details(1) = ResourceStrings.Lookup(784843)
                details(4) = ResourceStrings.Lookup(551926)
                details(6) = ResourceStrings.Lookup(551953)
            Case 249
                ReDim details(6)
                details(1) = ResourceStrings.Lookup(785007)
                details(4) = ResourceStrings.Lookup(551926)
                details(6) = ResourceStrings.Lookup(551953)
            Case 245
                ReDim details(6)
                details(1) = ResourceStrings.Lookup(785153)
                details(4) = ResourceStrings.Lookup(551926)
                details(6) = ResourceStrings.Lookup(551953)
            Case 244
                ReDim details(6)
                details(1) = ResourceStrings.Lookup(785309)
                details(4) = ResourceStrings.Lookup(551926)
                details(6) = ResourceStrings.Lookup(551953)
            Case 243
                ReDim details(6)
                details(1) = ResourceStrings.Lookup(785441)
                details(4) = ResourceStrings.Lookup(551926)
                details(6) = ResourceStrings.Lookup(551953)
            Case 242
                ReDim details(6)
                details(1) = ResourceStrings.Lookup(785605)
                details(4) = ResourceStrings.Lookup(551926)
                details(6) = ResourceStrings.Lookup(551953)
            Case 241
                ReDim details(6)
                details(1) = ResourceStrings.Lookup(785728)
                details(4) = ResourceStrings.Lookup(551926)
                details(6) = ResourceStrings.Lookup(551953)
            ' Codes 300 to 304 and 306 to 310 each have their own branch. Code 305 is not listed
            ' and falls through every case.
            Case 300
                ReDim details(6)
                details(1) = ResourceStrings.Lookup(785819)
                details(4) = ResourceStrings.Lookup(551926)
                details(6) = ResourceStrings.Lookup(551953)
            Case 301
                ReDim details(6)
                details(1) = ResourceStrings.Lookup(785949)
                details(4) = ResourceStrings.Lookup(551926)
                details(6) = ResourceStrings.Lookup(551953)
            Case 302
                ReDim details(6)
                details(1) = ResourceStrings.Lookup(786085)
                details(4) = ResourceStrings.Lookup(551926)
                details(6) = ResourceStrings.Lookup(551953)
            Case 303
                ReDim details(6)
                details(1) = ResourceStrings.Lookup(786188)
                details(4) = ResourceStrings.Lookup(551926)
                details(6) = ResourceStrings.Lookup(551953)
            Case 304
                ReDim details(6)
                details(1) = ResourceStrings.Lookup(786293)
                details(4) = ResourceStrings.Lookup(551926)
                details(6) = ResourceStrings.Lookup(551953)
            Case 306
                ReDim details(6)
                details(1) = ResourceStrings.Lookup(786398)
                details(4) = ResourceStrings.Lookup(551926)
                details(6) = ResourceStrings.Lookup(551953)
            Case 307
                ReDim details(6)
                details(1) = ResourceStrings.Lookup(786556)
                details(4) = ResourceStrings.Lookup(551926)
                details(6) = ResourceStrings.Lookup(551953)
            Case 308
                ReDim details(6)
                details(1) = ResourceStrings.Lookup(786708)
                details(4) = ResourceStrings.Lookup(551926)
                details(6) = ResourceStrings.Lookup(551953)
            Case 309
                ReDim details(6)
                details(1) = ResourceStrings.Lookup(786876)
                details(4) = ResourceStrings.Lookup(551926)
                details(6) = ResourceStrings.Lookup(551953)
            Case 310
                ReDim details(6)
                details(1) = ResourceStrings.Lookup(787030)
                details(4) = ResourceStrings.Lookup(551926)
                details(6) = ResourceStrings.Lookup(551953)
            ' The codes 200 to 207 are listed individually and out of numeric order. Select Case
            ' compares against every listed value, so this ordering has no effect on matching.
            Case 207
                ReDim details(6)
                details(1) = ResourceStrings.Lookup(787200)
                details(4) = ResourceStrings.Lookup(551926)
                details(6) = ResourceStrings.Lookup(551953)
            Case 252
                ReDim details(6)
                details(1) = ResourceStrings.Lookup(787301)
                details(4) = ResourceStrings.Lookup(551926)
                details(6) = ResourceStrings.Lookup(551953)
            Case 206
                ReDim details(6)
                details(1) = ResourceStrings.Lookup(787390)
                details(4) = ResourceStrings.Lookup(551926)
                details(6) = ResourceStrings.Lookup(551953)
            Case 250
                ReDim details(6)
                details(1) = ResourceStrings.Lookup(787489)
                details(4) = ResourceStrings.Lookup(551926)
                details(6) = ResourceStrings.Lookup(551953)
            Case 205
                ReDim details(6)
                details(1) = ResourceStrings.Lookup(787610)
                details(4) = ResourceStrings.Lookup(551926)
                details(6) = ResourceStrings.Lookup(551953)
            Case 204
                ReDim details(6)
                details(1) = ResourceStrings.Lookup(787742)
                details(4) = ResourceStrings.Lookup(551926)
                details(6) = ResourceStrings.Lookup(551953)
            Case 203
                ReDim details(6)
                details(1) = ResourceStrings.Lookup(787835)
                details(4) = ResourceStrings.Lookup(551926)
                details(6) = ResourceStrings.Lookup(551953)
            Case 202
                ReDim details(6)
                details(1) = ResourceStrings.Lookup(787936)
                details(4) = ResourceStrings.Lookup(551926)
                details(6) = ResourceStrings.Lookup(551953)
            Case 201
                ReDim details(6)
                details(1) = ResourceStrings.Lookup(788027)
                details(4) = ResourceStrings.Lookup(551926)
                details(6) = ResourceStrings.Lookup(551953)
            Case 200
                ReDim details(6)
                details(1) = ResourceStrings.Lookup(788134)
                details(4) = ResourceStrings.Lookup(551926)
                details(6) = ResourceStrings.Lookup(551953)
            Case 198
                ReDim details(6)
                details(1) = ResourceStrings.Lookup(788211)
                details(4) = ResourceStrings.Lookup(551926)
                details(6) = ResourceStrings.Lookup(551953)
            ' Comma-separated values share one branch, so 196, 231 and 232 all receive the same
            ' array. For example, errorNumber 231 matches here and gets details(1) =
            ' Lookup(788304), exactly as 196 does. Splitting one of these codes out needs its own
            ' Case placed in a branch that no longer lists it.
            Case 196, 231, 232
                ReDim details(6)
                details(1) = ResourceStrings.Lookup(788304)
                details(4) = ResourceStrings.Lookup(551926)
                details(6) = ResourceStrings.Lookup(551953)
            Case 197, 233, 234
                ReDim details(6)
                details(1) = ResourceStrings.Lookup(788474)
                details(4) = ResourceStrings.Lookup(551926)
                details(6) = ResourceStrings.Lookup(551953)
            Case 195, 229, 230
                ReDim details(6)
                details(1) = ResourceStrings.Lookup(788636)
                details(4) = ResourceStrings.Lookup(551926)
                details(6) = ResourceStrings.Lookup(551953)
            ' Four codes share this branch, so 194, 226, 227 and 228 produce identical arrays,
            ' with Lookup(788770) at index 1.
            Case 194, 226, 227, 228
                ReDim details(6)
                details(1) = ResourceStrings.Lookup(788770)
                details(4) = ResourceStrings.Lookup(551926)
                details(6) = ResourceStrings.Lookup(551953)
            Case 193, 223, 224, 225
                ReDim details(6)
                details(1) = ResourceStrings.Lookup(788891)
                details(4) = ResourceStrings.Lookup(551926)
                details(6) = ResourceStrings.Lookup(551953)
            Case 192, 217, 218, 219
                ReDim details(6)
                details(1) = ResourceStrings.Lookup(789021)
                details(4) = ResourceStrings.Lookup(551926)
                details(6) = ResourceStrings.Lookup(551953)
            Case 253
                ReDim details(6)
                details(1) = ResourceStrings.Lookup(789112)
                details(4) = ResourceStrings.Lookup(551926)
                details(6) = ResourceStrings.Lookup(551953)
            ' Like the other grouped branches, 191 and the three codes 220 to 222 map to one
            ' index-1 string. This is the last branch that assigns any values.
            Case 191, 220, 221, 222
                ReDim details(6)
                details(1) = ResourceStrings.Lookup(789242)
                details(4) = ResourceStrings.Lookup(551926)
                details(6) = ResourceStrings.Lookup(551953)
            ' Case 84 matches but runs no statements, so details is neither resized nor filled.
            ' The caller gets back the same array it passed in, which is the same outcome as an
            ' unlisted code.
            Case 84
            ' Case 98 behaves like Case 84: it matches and returns without touching details. If
            ' the caller passed Nothing, it is still Nothing after the call.
            Case 98

        End Select
    End Sub
End Module
