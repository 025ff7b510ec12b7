Imports App.Layout

Public Class ColumnStateLoaderTests
    <Fact>
    Public Sub ReadsRowsOneToFourAndRaisesThirdToOne()
        Dim states(4, 1) As Double
        For r As Integer = 0 To 4
            states(r, 1) = r * 0.25
        Next
        Dim c1, c2 As Integer, l1, l2, p1, p2, p3, p4 As Double
        ColumnStateLoader.LoadState4Rows(c1, c2, 1, l1, l2, p1, p2, p3, p4, states)
        Assert.Equal(0.25, p1)
        Assert.Equal(0.5, p2)
        Assert.Equal(1.0, p3)
        Assert.Equal(1.0, p4)
        Assert.Equal(-1.7E+308, l1)
    End Sub
End Class
