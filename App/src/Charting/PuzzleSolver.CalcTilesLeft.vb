Option Strict Off
Option Explicit On

Namespace Charting
Partial Friend NotInheritable Class PuzzleSolver
    ''' <summary>
    ''' The total of tiles the pattern Qmatch(TileNo) asks for: the digits it holds after its sign.
    ''' A pattern without digits is rejected like in ParseMatchPattern (appended to strWord).
    ''' </summary>
    Private Sub CalcTilesLeft(ByRef strWord As String, ByRef matchString As String)
        strNum = ""
        For charPos = 1 To Len(Qmatch(TileNo))
            TileChar = Mid(Qmatch(TileNo), charPos, 1)
            If TileChar >= "0" And TileChar <= "9" Then strNum = strNum + TileChar
        Next charPos
        If strNum = "" Then
            nrtotalTilesLeft = -1
            matchString = strWord + Qmatch(TileNo)
        Else
            nrtotalTilesLeft = CInt(MathHelper.ParseIntegerPart(strNum))
        End If
    End Sub
End Class
End Namespace
