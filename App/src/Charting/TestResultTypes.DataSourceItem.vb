Namespace Charting
Partial Module TestResultTypes

    ''' <summary>
    ''' The settings and working state of a spot-mapping analysis: where its options stand in the
    ''' panel's entries (the ndx_ indices), the options read from them, the map file's spots (ids,
    ''' id order, the label each spot is assigned) and the columns results and ids are saved to.
    ''' </summary>
    Public Structure DataSourceItem
        Public ndx_alpha As Integer
        Public ndx_fdr As Integer
        Public ndx_alg_burtet As Integer
        Public ndx_alg_remove_correlated As Integer
        Public ndx_alg_auto_remove_correlated As Integer
        Public ndx_annoLabel() As Integer
        Public ndx_annoMapping() As Integer
        Public ndx_annoMappingFiles() As Integer
        Public ndx_save() As Integer
        Public alpha As Double
        Public fdr As Double
        Public alg_burtet As Integer
        Public alg_remove_correlated As Integer
        Public alg_auto_remove_correlated As Integer
        Public mapFactors() As StatisticalTypes.FactorType
        Public m As Integer
        Public spotId() As String
        Public sort() As Integer
        Public M_Analysis_Level_Assign() As Integer
        Public M_Analysis_Total_Active As Integer
        Public maxNLabels As Integer
        Public hasLabel As Integer
        Public hasDefaultLabel As Integer
        Public LabelNames() As String
        Public LabelVarNo() As Integer
        Public LabelsOfAnnoFiles() As Integer
        Public saveResults As Integer
        Public saveCount As Integer
        Public saveFactor As StatisticalTypes.FactorType
        Public saveIds As Integer
        Public idFactor As StatisticalTypes.FactorType
        ' The file list of a spot analysis (RegressionModule.InitializeFileList, ReadSpotFiles): the
        ' levels named (NumberOfLevels, NumberOfGroups, their output names FileOut and columns OutVar),
        ' the selected spots in map order (FindPattern, 1..SelectedCount) with their label order
        ' (Index), the message when none is selected, and the column of data file names (Factors).
        Public NumberOfLevels As Integer
        Public NumberOfGroups As Integer
        Public FileOut() As String
        Public OutVar() As Integer
        Public FindPattern() As Integer
        Public Index() As Integer
        Public SelectedCount As Integer
        Public ErrorMessage As String
        Public Factors() As StatisticalTypes.FactorType
    End Structure

End Module
End Namespace
