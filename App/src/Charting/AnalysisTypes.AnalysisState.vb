Namespace Charting
Partial Module AnalysisTypes

    ''' <summary>
    ''' The model of a repeated-measures analysis as the plots read it: the parsed model, its
    ''' class variables (CVars), the position of Y in Mdl.Vars, and the counts of class and
    ''' numeric X variables (in Mdl.Vars the class variables follow the numeric ones).
    ''' </summary>
    <Serializable()> _
    Public Structure AnalysisModel
        Public Mdl As Statistics.MdlModelType
        Public CVars() As StatisticalTypes.FactorType
        Public YPos As Integer
        Public NumCXVars As Integer
        Public NumNXVars As Integer
    End Structure

    ''' <summary>
    ''' One data row of the analysis: its X value, the class level of each class variable
    ''' (paramIndex) and its predicted values (predictedSums, slot 0 the prediction).
    ''' </summary>
    <Serializable()> _
    Public Structure AnalysisDataRow
        Public X As Double
        Public paramIndex() As Integer
        Public predictedSums() As Double
    End Structure

    ''' <summary>
    ''' The working state of a repeated-measures analysis as its plots read it: the model and
    ''' its linear model (GLM) with the LS means, the subjects with their rows and the residual
    ''' file (one MxM_SDataType record per subject, in subject order), the X variable, and the
    ''' plot requests with the chart files made so far.
    ''' </summary>
    <Serializable()> _
    Public Structure AnalysisState
        Public Model As AnalysisModel
        Public GLM As Statistics.MdlModelType
        Public XVariable As StatisticalTypes.FactorType
        Public GroupVarIndex As Integer
        Public NumSubjects As Integer
        Public MaxObsPerSubject As Integer
        Public Subjects() As MixedModelTypes.MxM_SubjectType
        Public Rows() As AnalysisDataRow
        Public ResidualFile As DataFile
        Public LSMeanBar As Integer
        Public ScatterPlots As Integer
        Public OneWayChartCount As Integer
        Public OneWayChartNames() As String
        Public TwoWayChartCount As Integer
        Public TwoWayChartNames() As String
        Public ScatterChartCount As Integer
        Public ScatterChartNames() As String
    End Structure

End Module
End Namespace
