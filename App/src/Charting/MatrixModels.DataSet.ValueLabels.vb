Namespace Charting
Partial Module MatrixModels

    ''' <summary>
    ''' The value labels of a DataSet. Apart from the rest of DataSet because ImportSettings.vb,
    ''' which declares ValueLabelSet, is not in the build yet.
    ''' </summary>
    Partial Public Structure DataSet
        Public ValueLabels As ImportSettings.ValueLabelSet
    End Structure

End Module
End Namespace
