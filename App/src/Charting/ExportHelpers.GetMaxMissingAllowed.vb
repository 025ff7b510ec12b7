Namespace Charting
Partial Module ExportHelpers
    ''' <summary>
    ''' How many rows a column's values are read from: the rows in use in the data sheet. Rows of a
    ''' column beyond its last filled row, up to this count, are its missing values.
    ''' </summary>
    Public Function GetMaxMissingAllowed() As Integer
        Return AppContext.ChartFormFactory.ActiveForm().DataSheet().NonEmptyRowCount
    End Function
End Module
End Namespace
