Namespace Charting
Partial Module MixedModelTypes

    ''' <summary>
    ''' The working state of a mixed-model fit: the model and its group models, the subjects and
    ''' their work file, the G and R structures, the pool of candidate solutions and the best one,
    ''' the tests and the report and plot flags.
    ''' </summary>
    <Serializable()> _
    Public Structure AnalysisState
        Public Model As Statistics.MdlModelType
        Public GroupModels() As Statistics.MdlModelType
        Public NumGroups As Integer
        Public NumParms As Integer
        Public NumRBlocks As Integer
        Public NumSubjects As Integer
        Public Subjects() As MxM_SubjectType
        Public FileNumber As Integer
        Public WorkFile As DataFile
        Public GStructure() As MxM_GStructureType
        Public RDim As Integer
        Public RStructure(,) As Double
        Public CorrelationFlag As Integer
        Public StartCorr() As Double
        Public StartCorrIndex As Integer
        Public UseStartValues As Integer
        Public MaxTries As Integer
        Public HessianType As Integer
        Public Tolerance As Double
        Public Sigma2 As Double
        Public Pool() As MxM_PoolType
        Public BestPool As MxM_PoolType
        Public BestIndex As Integer
        Public BestLikelihood As Double
        Public Fit As MxM_FitType
        Public SData2 As MxM_SData2Type
        Public Estimability As EstimableFlags
        Public NumTestVars As Integer
        Public TestVars() As StatisticalTypes.FactorType
        Public LinTests() As Statistics.LinTestType
        Public MeansReport As Integer
        Public MeansPlot As Integer
        Public CovMeansReport As Integer
        Public CovMeansPlot As Integer
    End Structure

End Module
End Namespace
