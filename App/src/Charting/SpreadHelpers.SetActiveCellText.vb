Namespace Charting
    Partial Friend Module SpreadHelpers

        ''' <summary>
        ''' Keeps with the spread the value of the cell being edited (its Tag) while the cell editor
        ''' is open; edit end puts 0 back.
        ''' </summary>
        Friend Sub SetActiveCellText(ByRef spread As FarPoint.Win.Spread.FpSpread, ByVal value As Object)
            spread.Tag = value
        End Sub

    End Module
End Namespace
