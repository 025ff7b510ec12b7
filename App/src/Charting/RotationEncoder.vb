Namespace Charting
Module RotationEncoder
    '-----------------------------------------------------------------------------------------------------------------------

    Public Sub ReduceEffectWord(ByRef MySet As String)            'Remove duplicate characters in a set
        '---------------------------------------------------------------------------------------------------------------------
        Dim Mat() As Integer, I As Integer, hold() As Integer, n As Integer, num As Integer, Msg As String
        Msg = StringTable2.GetText(50052)
        FormatHelpers.CheckSet(MySet, Msg)
        num = Len(MySet)
        ReDim hold(num)
        ReDim Mat(num)
        For I = 1 To num
            Mat(I) = Asc(Mid(MySet, I, 1))
        Next I
        RankUtilities.SortIndices(0, num, Mat, hold)
        n = 0
        I = 1
        Do While I <= num
            ' A pair of equal characters cancels (a factor times itself is the identity), so the
            ' product of two effect words keeps the letters they do not share: "ABCD" and "AE"
            ' give "BCDE".
            If I < num AndAlso Mat(hold(I)) = Mat(hold(I + 1)) Then
                I = I + 2
            Else
                n = n + 1
                Mid$(MySet, n, 1) = Chr(Mat(hold(I)))
                I = I + 1
            End If
        Loop
        ' An empty set skips the loops and leaves n at 0.
        If n > 0 Then
            MySet = Left(MySet, n)
        Else
            MySet = ""
        End If
        '------------------------------------------------------------------------------------------------------------------------------------
    End Sub
    ''' <summary>
    ''' The mean residual of cell (i, j, k) of a 2 x 2 x 2 split: its sum over its case count. A cell
    ''' with no cases sets emptyFlag to 1 and leaves mean unchanged.
    ''' </summary>
    Public Sub CubeCellMean(ByVal i As Integer, ByVal j As Integer, ByVal k As Integer, ByRef sums(,,) As Double, ByRef counts(,,) As Integer, ByRef emptyFlag As Integer, ByRef mean As Double)
        If counts(i, j, k) = 0 Then
            emptyFlag = 1
        Else
            mean = sums(i, j, k) / counts(i, j, k)
        End If
    End Sub
End Module
End Namespace
