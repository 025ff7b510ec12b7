Imports Charting

Public Class EffectWordProductTests
    <Fact>
    Public Sub ProductOfTwoGeneratorWordsKeepsTheLettersTheyDoNotShare()
        ' Generators D = ABC and E = ABD of a 2^(5-2) design: ABCD times ABDE is CE.
        Dim word As String = "ABCD" & "ABDE"
        RotationEncoder.ReduceEffectWord(word)
        Assert.Equal("CE", word)
        ' A main effect's alias through the word ABCD: A times ABCD is BCD.
        word = "ABCD" & "A"
        RotationEncoder.ReduceEffectWord(word)
        Assert.Equal("BCD", word)
    End Sub
End Class
