Namespace Charting
Partial Module Statistics

    Partial Public Structure AnalysisInput
        ' The hypothesis tests' results by test number (HypothesisTests.FillHypothesisResults).
        Public Hypotheses() As StatisticalRecords.HypoType
    End Structure

End Module
End Namespace
