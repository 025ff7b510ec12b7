Namespace Charting
Partial Module ButtonFactory
    ''' <summary>
    ''' A panel's table data as ParseTableData reads it: the grid of values, and the steps with
    ''' their frequencies (StepFreq is indexed by the step value).
    ''' </summary>
    Partial Public Structure ClearedValue
        Public Nrows As Integer
        Public Ncols As Integer
        Public Values(,) As Object
        Public nSteps As Integer
        Public Steps() As Integer
        Public StepsFreq() As Single
        Public MaxSteps As Integer
        Public StepFreq() As Single
    End Structure
End Module
End Namespace
