Namespace Charting
Partial Module MatrixModels

    ''' <summary>
    ''' A data file read for combining with another: its variables (VarInfo, Variables, the
    ''' values read through UsedVars), the values in Data(row, column), its value labels and
    ''' advanced filter, and how it is matched on its KeyCount key variables.
    ''' </summary>
    Partial Public Structure DataSet
        Public FileName As String
        Public VarCount As Integer
        Public MaxRows As Integer
        Public MaxObsIndex As Integer
        Public VarInfo() As StatisticalTypes.FactorType
        Public Variables() As ImportSettings.VarInfoType
        Public UsedVars() As ValueModule.ValueType
        Public Data(,) As Object
        Public AdvancedFilter As String
        Public CombineType As ImportSettings.CombineType
        Public KeyCount As Integer
        Public NonKeyCount As Integer
        Public KeyVars() As StatisticalTypes.FactorType
        Public KeepUnmatched1 As Integer
        Public KeepUnmatched2 As Integer
    End Structure

End Module
End Namespace
