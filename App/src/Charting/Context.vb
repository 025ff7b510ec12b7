Namespace Charting
Partial Module Context

    ''' <summary>
    ''' One row of a solver's table: its number and name (Id/Name, Number/Variable, Family), its
    ''' values or coefficients over the columns, its bounds or constant and its status or
    ''' direction; the quadratic-programming rows keep their label and results in Lb, X, gAvgC,
    ''' gResid and gStdUS.
    ''' </summary>
    Public Structure DataRecord2
        Public Id As Integer
        Public Number As Integer
        Public Name As String
        Public Variable As String
        Public Family As String
        Public Values() As Double
        Public Coefficients() As Double
        Public Constant As Double
        Public Min As Double
        Public Max As Double
        Public Target As Double
        Public Status As Integer
        Public Response As Integer
        Public Direction As Integer
        Public obsIndex As Integer
        Public Lb As String
        Public X() As Double
        Public gAvgC As String
        Public gResid As Double
        Public gStdUS As Integer
    End Structure

    ''' <summary>
    ''' One data row of an analysis: its group or whether it is missing. The
    ''' multivariate routines keep one per data row: its database row (obsIndex), its missing
    ''' count (n_missing_skip_row) and its robust weight. The group routines keep a row's group in
    ''' GroupIndex and the group it is classified into in ClassifiedGroup.
    ''' </summary>
    Public Structure DataRecord
        Public GroupIndex As Integer
        Public ClassifiedGroup As Integer
        Public MissingState As Integer
        Public obsIndex As Integer
        Public n_missing_skip_row As Integer
        Public weight As Double
    End Structure

    ''' <summary>
    ''' The number formats of a report's columns.
    ''' </summary>
    Public Structure ColumnOptionsType
        Public LabelFormat As String
        Public CountFormat As String
        Public MeanFormat As String
        Public VarianceFormat As String
        Public DetailFormat As String
        Public SummaryFormat As String
        Public ConstantFormat As String
    End Structure

End Module
End Namespace
