Namespace Charting
Partial Friend NotInheritable Class GridBuilder
    ' The group matrices (ComputeGroupMatrices) and the classification report (FillTableAndFooter, RunReport).
    Private _firstRow As Integer
    Private _lastRow As Integer
    Private _totalVariables As Integer
    Private _previousIndex As Integer
    Private _groupInfo(,) As Object
    Private _groupSums() As Double
    Private _deviations() As Double
    Private _groupDeviations() As Double
    Private _blockRows As Integer
    Private _blockColumns As Integer
    Private _cellRow As Integer
    Private _cellColumn As Integer
    Private _residual As Double
    Private _groupDf As Double
    Private _inverseCount As Double
    Private _weight As Double
    Private SubTotal As Double
    Private Remainder As Integer
    Private BetweenValue As Double
    Private WithinValue As Double
    Private Ratio As Double
    Private MaxColumn As Integer
    Private RowsPerSection As Integer
    Private Totals() As Double
    Private PrintFlag As Integer
    Private RowCounter As Integer
    Private SectionFlag As Integer
    Private ItemText As String
End Class
End Namespace
