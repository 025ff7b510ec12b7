Namespace Charting
    Partial Module ModelFitter

        ''' <summary>
        ''' Clears terms 0 to numTerms before BuildModelTerms fills them: no name, variables,
        ''' degrees of freedom or subterms, and inactive.
        ''' </summary>
        Public Sub SetTermParse(ByVal numTerms As Int32, ByRef terms() As Statistics.TermType)
            For i As Int32 = 0 To numTerms
                terms(i) = New Statistics.TermType With {.Name = "", .NameCase = ""}
                ReDim terms(i).df(0)
                ReDim terms(i).VarId(0)
                ReDim terms(i).SubTerms(0)
            Next i
        End Sub

    End Module
End Namespace
