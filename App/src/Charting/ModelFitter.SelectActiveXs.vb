Namespace Charting
    Partial Module ModelFitter

        ''' <summary>
        ''' Lists in ixd(1..count) the design columns of the terms that are in the model
        ''' (status(term) = 1), term by term in model order, each term giving its NumDF columns
        ''' Terms(term).df(1..NumDF). ixd must be large enough for them.
        ''' </summary>
        Public Sub SelectActiveXs(ByRef model As Statistics.MdlModelType, ByRef ixd() As Integer, ByRef status() As Integer, ByRef count As Integer)
            Dim term, i As Integer
            count = 0
            For term = 1 To model.NumTerms
                If status(term) = 1 Then
                    For i = 1 To model.Terms(term).NumDF
                        count += 1
                        ixd(count) = model.Terms(term).df(i)
                    Next i
                End If
            Next term
        End Sub

    End Module
End Namespace
