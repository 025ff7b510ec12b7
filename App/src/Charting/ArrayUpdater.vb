Namespace Charting
''' <summary>
''' The design columns of a model term (ModelFitter): a term of several variables has one column
''' per combination of their contrast levels. A variable of one level (numeric) has one; a
''' categorical variable has one per level except the reference (ModelBuilder.SetupContrasts), or
''' one per level when RefIndex points past the levels (no reference).
''' </summary>
Module ArrayUpdater

    ''' <summary>
    ''' numDF = the number of level combinations of the term's numVars variables; comb(1..numVars)
    ''' is set to the first combination (level 1 of each).
    ''' </summary>
    Public Sub Rtn_NumXs(ByRef numDF As Integer, ByRef numVars As Integer, ByRef comb() As Integer, ByRef numLvls() As Integer, ByRef refIndex() As Integer, ByRef contrastTypes() As Integer)
        numDF = 1
        For j As Integer = 1 To numVars
            numDF = numDF * LevelCount(numLvls(j), refIndex(j))
            comb(j) = 1
        Next j
    End Sub

    ''' <summary>
    ''' Advances comb(1..numVars) to the next level combination, the last variable changing
    ''' fastest; after the last combination it starts again at the first.
    ''' </summary>
    Public Sub NxtComb(ByRef numVars As Integer, ByRef comb() As Integer, ByRef numLvls() As Integer, ByRef refIndex() As Integer)
        For j As Integer = numVars To 1 Step -1
            If comb(j) < LevelCount(numLvls(j), refIndex(j)) Then
                comb(j) = comb(j) + 1
                Exit Sub
            End If
            comb(j) = 1
        Next j
    End Sub

    Private Function LevelCount(ByVal levels As Integer, ByVal reference As Integer) As Integer
        If levels <= 1 Then Return 1
        If reference > levels Then Return levels
        Return levels - 1
    End Function

End Module
End Namespace
