Namespace Charting
Partial Module ImportSettings

    ''' <summary>One column of the file being imported: its name, label, number note and data type.</summary>
    Public Structure ColumnDefinition
        Public Name As String
        Public Label As String
        Public NValue As String
        Public DataType As ValueModule.ColumnType
    End Structure

End Module
End Namespace
