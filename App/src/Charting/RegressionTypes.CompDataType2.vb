Namespace Charting
Partial Module RegressionTypes

    ''' <summary>
    ''' One sale of the comparable-sales report: its data row and labels (Label(0) the name), its
    ''' variables (X) and the moment values it is compared on (XSim, the last one a date), the sale
    ''' price and its age (Days, Months), the adjustment per slot (Adj) and the adjusted price after
    ''' each (SalePriceAdj), the total absolute adjustment, its distances to the subject and the
    ''' group value it is ordered by.
    ''' </summary>
    Public Structure CompDataType2
        Public Row As Integer
        Public Label() As String
        Public X() As Double
        Public XSim() As Double
        Public SalePrice As Double
        Public Days As Double
        Public Months As Integer
        Public Adj() As Double
        Public SalePriceAdj() As Double
        Public AbsDollarAdj As Double
        Public DistanceEucl As Double
        Public DistanceMink As Double
        Public OrderLabel As String
    End Structure

End Module
End Namespace
