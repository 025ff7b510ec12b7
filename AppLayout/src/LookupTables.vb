' Maps a numeric index to a small array of StringTable entries and hands it back through a ByRef
' parameter. Each recognised index replaces the caller's array with a new one. In that array, slot
' 1 varies by index, and in every case except 34, slots 4 and 6 hold the same two entries. Index
' 34 instead yields a much larger array with eight consecutive entries. Indices with no matching
' Case leave the caller's array exactly as it was passed in, so a caller reusing one variable
' across calls can still see values from an earlier index.
Imports System.Math
Imports System.Data.SqlClient
Imports VB = Microsoft.VisualBasic

Module LookupTables

    ''' <summary>
    ''' The body never assigns index, so the caller's variable is not changed. values is ByRef
    ''' because each matching Case rebinds it to a new array, and that rebinding is the only result
    ''' the caller gets. There is no Case Else, so indices below 6, 26, 40 to 42, 62, 65 to 144, 153
    ''' and anything above 155 return with values untouched, which is Nothing if the caller passed
    ''' Nothing.
    ''' </summary>
    Public Sub SetLookupValues(ByRef index As Integer, ByRef values As String())
        Select Case index

            Case 6
                ' New String(6) {} creates seven elements, indexes 0 to 6. Only 1, 4 and 6 are
                ' filled, so 0, 2, 3 and 5 stay Nothing and readers must allow for that. For
                ' example, index 6 yields Length 7 with values(2) = Nothing. Because the array is
                ' new, an array the caller kept from an earlier call is not altered.
                values = New String(6) {}
                values(1) = StringTable.Lookup(332700)
                ' Slots 4 and 6 repeat the same two lookups in every seven-element branch. Editing
                ' them in one branch alone makes that index differ from all the others.
                values(4) = StringTable.Lookup(551926)
                values(6) = StringTable.Lookup(551953)
            Case 7
                values = New String(6) {}
                values(1) = StringTable.Lookup(333336)
                values(4) = StringTable.Lookup(551926)
                values(6) = StringTable.Lookup(551953)
            Case 8
                values = New String(6) {}
                values(1) = StringTable.Lookup(333784)
                values(4) = StringTable.Lookup(551926)
                values(6) = StringTable.Lookup(551953)
            Case 9
                values = New String(6) {}
                values(1) = StringTable.Lookup(334272)
                values(4) = StringTable.Lookup(551926)
                values(6) = StringTable.Lookup(551953)
            Case 10
                values = New String(6) {}
                values(1) = StringTable.Lookup(551980)
                values(4) = StringTable.Lookup(551926)
                values(6) = StringTable.Lookup(551953)
            Case 11
                values = New String(6) {}
                values(1) = StringTable.Lookup(552150)
                values(4) = StringTable.Lookup(551926)
                values(6) = StringTable.Lookup(551953)
            Case 12
                values = New String(6) {}
                values(1) = StringTable.Lookup(335981)
                values(4) = StringTable.Lookup(551926)
                values(6) = StringTable.Lookup(551953)
            Case 13
                values = New String(6) {}
                values(1) = StringTable.Lookup(336750)
                values(4) = StringTable.Lookup(551926)
                values(6) = StringTable.Lookup(551953)
            Case 14
                values = New String(6) {}
                values(1) = StringTable.Lookup(337521)
                values(4) = StringTable.Lookup(551926)
                values(6) = StringTable.Lookup(551953)
            Case 15
                values = New String(6) {}
                values(1) = StringTable.Lookup(338235)
                values(4) = StringTable.Lookup(551926)
                values(6) = StringTable.Lookup(551953)
            Case 16
                values = New String(6) {}
                values(1) = StringTable.Lookup(338957)
                values(4) = StringTable.Lookup(551926)
                values(6) = StringTable.Lookup(551953)
            Case 17
                values = New String(6) {}
                values(1) = StringTable.Lookup(552265)
                values(4) = StringTable.Lookup(551926)
                values(6) = StringTable.Lookup(551953)
            Case 18
                values = New String(6) {}
                values(1) = StringTable.Lookup(339519)
                values(4) = StringTable.Lookup(551926)
                values(6) = StringTable.Lookup(551953)
            Case 19
                values = New String(6) {}
                values(1) = StringTable.Lookup(340412)
                values(4) = StringTable.Lookup(551926)
                values(6) = StringTable.Lookup(551953)
            Case 20
                values = New String(6) {}
                values(1) = StringTable.Lookup(340901)
                values(4) = StringTable.Lookup(551926)
                values(6) = StringTable.Lookup(551953)
            Case 21

                values = New String(6) {}
                values(1) = StringTable.Lookup(341434)
                values(4) = StringTable.Lookup(551926)
                values(6) = StringTable.Lookup(551953)
            Case 22

                values = New String(6) {}
                values(1) = StringTable.Lookup(552429)
                values(4) = StringTable.Lookup(551926)
                values(6) = StringTable.Lookup(551953)
            Case 23

                values = New String(6) {}
                values(1) = StringTable.Lookup(342803)
                values(4) = StringTable.Lookup(551926)
                values(6) = StringTable.Lookup(551953)
            Case 24

                values = New String(6) {}
                values(1) = StringTable.Lookup(552593)
                values(4) = StringTable.Lookup(551926)
                values(6) = StringTable.Lookup(551953)
            Case 25

                values = New String(6) {}
                values(1) = StringTable.Lookup(344067)
                values(4) = StringTable.Lookup(551926)
                values(6) = StringTable.Lookup(551953)

            ' Index 26 has no Case, so a call with 26 falls through the Select and leaves values
            ' as the caller passed it.
            Case 27

                values = New String(6) {}
                values(1) = StringTable.Lookup(345440)
                values(4) = StringTable.Lookup(551926)
                values(6) = StringTable.Lookup(551953)
            Case 28

                values = New String(6) {}
                values(1) = StringTable.Lookup(345792)
                values(4) = StringTable.Lookup(551926)
                values(6) = StringTable.Lookup(551953)
            Case 29

                values = New String(6) {}
                values(1) = StringTable.Lookup(346142)
                values(4) = StringTable.Lookup(551926)
                values(6) = StringTable.Lookup(551953)
            Case 30

                values = New String(6) {}
                values(1) = StringTable.Lookup(346512)
                values(4) = StringTable.Lookup(551926)
                values(6) = StringTable.Lookup(551953)
            Case 31
                values = New String(6) {}
                values(1) = StringTable.Lookup(346820)
                values(4) = StringTable.Lookup(551926)
                values(6) = StringTable.Lookup(551953)
            Case 32
                values = New String(6) {}
                values(1) = StringTable.Lookup(347188)
                values(4) = StringTable.Lookup(551926)
                values(6) = StringTable.Lookup(551953)
            Case 33
                values = New String(6) {}
                values(1) = StringTable.Lookup(347492)
                values(4) = StringTable.Lookup(551926)
                values(6) = StringTable.Lookup(551953)
            Case 34
                ' This is the only branch that allocates 96 elements (0 to 95). It fills slots 1
                ' through 8 in order, leaving 0 and 9 to 95 as Nothing. Here slots 4 and 6 get
                ' entries specific to this index rather than the shared pair. Code that walks the
                ' array by its length will see 96 items for index 34 and 7 for every other handled
                ' index.
                values = New String(95) {}
                values(1) = StringTable.Lookup(552672)
                values(2) = StringTable.Lookup(552721)
                values(3) = StringTable.Lookup(552750)
                values(4) = StringTable.Lookup(552789)
                values(5) = StringTable.Lookup(552822)
                values(6) = StringTable.Lookup(552871)
                values(7) = StringTable.Lookup(552932)
                values(8) = StringTable.Lookup(552989)
            Case 35
                values = New String(6) {}
                values(1) = StringTable.Lookup(348110)
                values(4) = StringTable.Lookup(551926)
                values(6) = StringTable.Lookup(551953)
            Case 36, 37
                ' Indices 36 and 37 share this branch, and the branch for 38 and 39 sets the
                ' identical three entries. All four indices therefore currently return arrays with
                ' equal contents. Because they are separate branches, editing one pair does not
                ' change the other.
                values = New String(6) {}
                values(1) = StringTable.Lookup(553062)
                values(4) = StringTable.Lookup(551926)
                values(6) = StringTable.Lookup(551953)
            Case 38, 39
                values = New String(6) {}
                values(1) = StringTable.Lookup(553062)
                values(4) = StringTable.Lookup(551926)
                values(6) = StringTable.Lookup(551953)
            ' Indices 40 to 42 match no Case and fall through without touching values.
            Case 43
                values = New String(6) {}
                values(1) = StringTable.Lookup(553179)
                values(4) = StringTable.Lookup(551926)
                values(6) = StringTable.Lookup(551953)
            Case 44
                values = New String(6) {}
                values(1) = StringTable.Lookup(553296)
                values(4) = StringTable.Lookup(551926)
                values(6) = StringTable.Lookup(551953)
            Case 45
                values = New String(6) {}
                values(1) = StringTable.Lookup(553446)
                values(4) = StringTable.Lookup(551926)
                values(6) = StringTable.Lookup(551953)
            ' Each of 46 to 49, 50 to 53, 54 to 57 and 58 to 61 maps four consecutive indices to
            ' one shared slot-1 entry. Within a group, the returned array alone cannot tell the
            ' four indices apart.
            Case 46, 47, 48, 49
                values = New String(6) {}
                values(1) = StringTable.Lookup(553588)
                values(4) = StringTable.Lookup(551926)
                values(6) = StringTable.Lookup(551953)
            Case 50, 51, 52, 53
                values = New String(6) {}
                values(1) = StringTable.Lookup(553718)
                values(4) = StringTable.Lookup(551926)
                values(6) = StringTable.Lookup(551953)
            Case 54, 55, 56, 57
                values = New String(6) {}
                values(1) = StringTable.Lookup(553880)
                values(4) = StringTable.Lookup(551926)
                values(6) = StringTable.Lookup(551953)
            Case 58, 59, 60, 61
                values = New String(6) {}
                values(1) = StringTable.Lookup(554058)
                values(4) = StringTable.Lookup(551926)
                values(6) = StringTable.Lookup(551953)
            ' Index 62 is skipped, so like 26 it leaves values unchanged.
            Case 63
                values = New String(6) {}
                values(1) = StringTable.Lookup(554173)
                values(4) = StringTable.Lookup(551926)
                values(6) = StringTable.Lookup(551953)
            Case 64
                values = New String(6) {}
                values(1) = StringTable.Lookup(554256)
                values(4) = StringTable.Lookup(551926)
                values(6) = StringTable.Lookup(551953)

            ' No index from 65 to 144 is handled. Indices 145, 146 and 147 share one branch and
            ' return equal contents.
            Case 145, 146, 147
                values = New String(6) {}
                values(1) = StringTable.Lookup(554351)
                values(4) = StringTable.Lookup(551926)
                values(6) = StringTable.Lookup(551953)
            Case 148
                values = New String(6) {}
                values(1) = StringTable.Lookup(554537)
                values(4) = StringTable.Lookup(551926)
                values(6) = StringTable.Lookup(551953)
            Case 149
                values = New String(6) {}
                values(1) = StringTable.Lookup(554654)
                values(4) = StringTable.Lookup(551926)
                values(6) = StringTable.Lookup(551953)
            ' Index 150 has its own branch, but it sets the same three entries as 149. Both
            ' indices currently produce arrays with identical contents.
            Case 150
                values = New String(6) {}
                values(1) = StringTable.Lookup(554654)
                values(4) = StringTable.Lookup(551926)
                values(6) = StringTable.Lookup(551953)
            Case 151
                values = New String(6) {}
                values(1) = StringTable.Lookup(554771)
                values(4) = StringTable.Lookup(551926)
                values(6) = StringTable.Lookup(551953)
            Case 152
                values = New String(6) {}
                values(1) = StringTable.Lookup(554935)
                values(4) = StringTable.Lookup(551926)
                values(6) = StringTable.Lookup(551953)
            ' Index 153 has no Case, so it falls through unchanged.
            Case 154
                values = New String(6) {}
                values(1) = StringTable.Lookup(555089)
                values(4) = StringTable.Lookup(551926)
                values(6) = StringTable.Lookup(551953)
            ' Index 155 is the highest value handled. Any larger index returns with values as the
            ' caller passed it.
            Case 155
                values = New String(6) {}
                values(1) = StringTable.Lookup(555265)
                values(4) = StringTable.Lookup(551926)
                values(6) = StringTable.Lookup(551953)

        End Select
    End Sub

End Module
