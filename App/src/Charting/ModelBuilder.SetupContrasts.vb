Namespace Charting
Partial Module ModelBuilder

    ''' <summary>
    ''' Reference coding of the categorical variables (Mdl.Vars NumNXVars + 1 .. NumNXVars +
    ''' NumCXVars): Contrast(level, category) is 1 where category is the level-th category other
    ''' than the reference (RefIndex, the last category when none is set), else 0.
    ''' </summary>
    Public Sub SetupContrasts(ByVal numericCount As Integer, ByVal categoricalCount As Integer, ByRef model As Statistics.MdlModelType)
        For k As Integer = numericCount + 1 To numericCount + categoricalCount
            With model.Vars(k)
                Dim reference As Integer = If(.RefIndex > 0, .RefIndex, .NumLevels)
                ReDim .Contrast(.NumLevels, .NumLevels)
                Dim level As Integer = 0
                For category As Integer = 1 To .NumLevels
                    If category <> reference Then
                        level += 1
                        .Contrast(level, category) = 1.0
                    End If
                Next category
            End With
        Next k
    End Sub

End Module
End Namespace
