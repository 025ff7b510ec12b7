' Marks allowed combinations of tile kinds by setting entries of the shared four-dimensional
' NewTile array to 1. Each index of NewTile is a count of one kind, in the order A, C, G, T. Every
' routine takes an [any] array indexed 1 to 4 in that order, where a positive entry lets the kind
' appear. ParseMatchPattern reads one combination from the pattern Qmatch(TileNo), and the other
' routines build combinations from distinct allowed kinds or from nrtotalTilesLeft after calling
' CalcTilesLeft. The loop counters and scratch arrays are class fields, so each call overwrites
' what the previous call left in them.
Option Strict Off
Option Explicit On

Namespace Charting
Partial Friend NotInheritable Class PuzzleSolver
    ''' <summary>
    ''' Upper bound on the count of each kind, at indices 1 to 4, used by the nested enumeration
    ''' loops.
    ''' </summary>
    Dim k7MatR() As Integer
    ''' <summary>
    ''' Count of each kind, at indices 1 to 4, for the combination being built; index 0 is never
    ''' used.
    ''' </summary>
    Dim k7MatS() As Integer
    Dim matchPos() As Integer
    Dim NewTile(,,,) As Integer
    Dim Qmatch() As String

    Dim TileNo As Integer
    Dim TileCode As Integer
    Dim TileChar As String
    Dim strNum As String
    Dim nextPos1 As String

    Dim TileNum1 As Integer
    Dim CanNr As Integer
    Dim charPos As Integer
    Dim kindIndex As Integer

    Dim slot1 As Integer
    Dim slot2 As Integer
    Dim slot3 As Integer
    Dim slot4 As Integer

    Dim sum As Integer
    Dim nrtotalTilesLeft As Integer

    Private Sub ParseMatchPattern(ByRef [any]() As Integer, ByRef strWord As String, ByRef matchString As String)
        ' Clears all counts to zero before the pattern is tallied.
        ReDim k7MatS(4)

        CanNr = Len(Qmatch(TileNo))

        ' Patterns longer than eight characters are rejected before any character is read.
        If CanNr > 8 Then
            GoTo NoLoop
        End If

        For charPos = 1 To CanNr
            TileChar = Mid(Qmatch(TileNo), charPos, 1)
            ' On the last character, the empty look-ahead takes the count-1 branch below.
            If charPos < CanNr Then
                nextPos1 = Mid(Qmatch(TileNo), charPos + 1, 1)
            Else
                nextPos1 = ""

            End If
            Select Case TileChar

                Case "A", "C", "G", "T"
                    ' Maps the letter to its kind index, for example "G" gives 3.
                    slot1 = InStr("ACGT", TileChar)
                    If [any](slot1) > 0 Then
                        Select Case nextPos1

                            ' A following letter or the end of the pattern means this letter
                            ' counts once.
                            Case "G", "C", "T", "A", ""
                                nrtotalTilesLeft = 1
                            Case StringTable2.GetText(20294), StringTable2.GetText(20300), StringTable2.GetText(28071), StringTable2.GetText(20303)
                                ' The next character is read as the count and is then skipped by
                                ' advancing charPos.
                                nrtotalTilesLeft = CInt(MathHelper.ParseIntegerPart(nextPos1))
                                charPos = charPos + 1
                            Case Else
                                GoTo NoLoop

                        End Select
                        ' Counts add up for a repeated letter, so "AAC" ends with A at 2 and C at
                        ' 1.
                        k7MatS(slot1) = k7MatS(slot1) + nrtotalTilesLeft

                        ' No kind may exceed 5, which keeps every NewTile index at 5 or below.
                        If k7MatS(slot1) > 5 Then
                            GoTo NoLoop
                        End If

                    Else
                        GoTo NoLoop

                    End If


                Case Else
                    GoTo NoLoop

            End Select

        Next charPos
        ' Reached only when every character was accepted; for example "AG" marks NewTile(1,0,1,0).
        NewTile(k7MatS(1), k7MatS(2), k7MatS(3), k7MatS(4)) = 1
        Exit Sub

NoLoop:
        ' Any rejection skips the NewTile write and reports the pattern through matchString.
        matchString = strWord + Qmatch(TileNo)

    End Sub

    Private Sub ThreeDifferentTiles(ByRef [any]() As Integer)

        ' The ascending loop bounds visit each triple once, with slot1 < slot2 < slot3.
        For slot1 = 1 To 2
            If [any](slot1) > 0 Then
                For slot2 = slot1 + 1 To 3
                    If [any](slot2) > 0 Then
                        For slot3 = slot2 + 1 To 4
                            If [any](slot3) > 0 Then
                                ' The reset is needed so that ones from the previous triple do not
                                ' remain; for example, allowed A, C and G mark only
                                ' NewTile(1,1,1,0).
                                ReDim k7MatS(4)
                                k7MatS(slot1) = 1
                                k7MatS(slot2) = 1
                                k7MatS(slot3) = 1
                                NewTile(k7MatS(1), k7MatS(2), k7MatS(3), k7MatS(4)) = 1
                            End If
                        Next slot3
                    End If
                Next slot2
            End If
        Next slot1

    End Sub

    Private Sub TwoDifferentTiles(ByRef [any]() As Integer)
        ' Marks one combination for each pair of allowed kinds, each kind with a count of one;
        ' allowed A and T give NewTile(1,0,0,1).
        For slot1 = 1 To 3
            If [any](slot1) > 0 Then
                For slot2 = slot1 + 1 To 4
                    If [any](slot2) > 0 Then
                        ReDim k7MatS(4)
                        k7MatS(slot1) = 1
                        k7MatS(slot2) = 1
                        NewTile(k7MatS(1), k7MatS(2), k7MatS(3), k7MatS(4)) = 1
                    End If
                Next slot2
            End If
        Next slot1

    End Sub


    Private Sub SameTiles(ByRef [any]() As Integer, ByRef strWord As String, ByRef matchString As String)
        'equal number of tiles

        Call CalcTilesLeft(strWord, matchString)

        ' Totals from 1 to 5 are accepted; a zero, a negative total or a total above 5 is reported
        ' through matchString instead.
        If nrtotalTilesLeft > 0 And nrtotalTilesLeft <= 5 Then

            For slot1 = 1 To 4
                If [any](slot1) > 0 Then
                    ReDim k7MatS(4)
                    Select Case slot1
                        Case 1
                            NewTile(nrtotalTilesLeft, 0, 0, 0) = 1
                        Case 2
                            NewTile(0, nrtotalTilesLeft, 0, 0) = 1
                        Case 3
                            NewTile(0, 0, nrtotalTilesLeft, 0) = 1
                        Case 4
                            NewTile(0, 0, 0, nrtotalTilesLeft) = 1
                    End Select
                End If
            Next slot1

        Else
            matchString = StringTable2.GetText(824445) + Qmatch(TileNo)
            Exit Sub
        End If


    End Sub

    Private Sub EqualTileCombos(ByRef [any]() As Integer, ByRef strWord As String, ByRef matchString As String)
        '0,  1,  2,  3,  4 length of any
        Call CalcTilesLeft(strWord, matchString)
        ' Each allowed kind is bounded by the total, capped at 5, and each disallowed kind is held
        ' at 0.
        For kindIndex = 1 To 4
            If [any](kindIndex) > 0 Then
                If nrtotalTilesLeft <= 5 Then
                    k7MatR(kindIndex) = nrtotalTilesLeft
                Else
                    k7MatR(kindIndex) = 5
                End If
            Else
                k7MatR(kindIndex) = 0
            End If
        Next kindIndex

        For slot1 = 0 To k7MatR(1)
            For slot2 = 0 To k7MatR(2)
                For slot3 = 0 To k7MatR(3)
                    For slot4 = 0 To k7MatR(4)
                        ' Keeps only the vectors that use exactly the total; with a total of 2 and
                        ' A and C allowed, this marks (2,0,0,0), (1,1,0,0) and (0,2,0,0). A
                        ' negative total gives an allowed kind a negative bound, so its loop runs
                        ' zero times and nothing is marked.
                        If slot1 + slot2 + slot3 + slot4 = nrtotalTilesLeft Then
                            NewTile(slot1, slot2, slot3, slot4) = 1
                        End If

                    Next slot4
                Next slot3
            Next slot2
        Next slot1


    End Sub

    Private Sub AnyKindEqualCombos(ByRef [any]() As Integer, ByRef strWord As String, ByRef matchString As String)

        Call CalcTilesLeft(strWord, matchString)
        For kindIndex = 1 To 4
            If [any](kindIndex) > 0 Then
                ' Unlike the other routines, this bound is not capped at 5.
                k7MatR(kindIndex) = nrtotalTilesLeft
            Else
                k7MatR(kindIndex) = 0
            End If
        Next kindIndex

        For slot1 = 0 To k7MatR(1)
            For slot2 = 0 To k7MatR(2)
                For slot3 = 0 To k7MatR(3)
                    For slot4 = 0 To k7MatR(4)
                        ' Marks a vector when any single kind reaches the total, regardless of the
                        ' others. With a total of 2 and A and C allowed, it marks (2,0), (2,1),
                        ' (2,2), (0,2) and (1,2) for the first two kinds.
                        If slot1 = nrtotalTilesLeft Or slot2 = nrtotalTilesLeft Or slot3 = nrtotalTilesLeft Or slot4 = nrtotalTilesLeft Then
                            NewTile(slot1, slot2, slot3, slot4) = 1
                        End If

                    Next slot4
                Next slot3
            Next slot2
        Next slot1

    End Sub

    Private Sub LessEqualTileCombos(ByRef [any]() As Integer, ByRef strWord As String, ByRef matchString As String)
        'less equal number of tiles
        Call CalcTilesLeft(strWord, matchString)
        For kindIndex = 1 To 4
            If [any](kindIndex) > 0 Then
                If nrtotalTilesLeft <= 5 Then
                    k7MatR(kindIndex) = nrtotalTilesLeft
                Else
                    k7MatR(kindIndex) = 5
                End If
            Else
                k7MatR(kindIndex) = 0
            End If
        Next kindIndex

        For slot1 = 0 To k7MatR(1)
            For slot2 = 0 To k7MatR(2)
                For slot3 = 0 To k7MatR(3)
                    For slot4 = 0 To k7MatR(4)
                        ' Allows any total up to nrtotalTilesLeft, including the all-zero vector.
                        ' With a total of 1 and A and G allowed, it marks (0,0,0,0), (1,0,0,0) and
                        ' (0,0,1,0).
                        If slot1 + slot2 + slot3 + slot4 <= nrtotalTilesLeft Then
                            NewTile(slot1, slot2, slot3, slot4) = 1
                        End If

                    Next slot4
                Next slot3
            Next slot2
        Next slot1

    End Sub

End Class
End Namespace
