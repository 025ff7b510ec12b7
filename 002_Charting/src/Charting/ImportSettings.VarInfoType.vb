Namespace Charting
Partial Module ImportSettings

    ''' <summary>
    ''' Which part of a variable's information a read or write takes: all of it, or one field.
    ''' </summary>
    Enum VariableField
        All = 0
        ColumnSpan
        ColumnHeader2
        Column2
        Row2
        Header2
        Footer
        Label3
        Format2
        Filter2
        AdvancedFilter
        LabelSet
        Hidden
    End Enum

    ''' <summary>
    ''' The information kept with one variable (column): its name, label, data type and format,
    ''' its transform, filters, value labels, value order and note.
    ''' </summary>
    <Serializable()> _
    Public Structure VarInfoType
        Public Name As String
        Public Label As String
        Public DataType As ValueModule.DataKind
        Public Format As String
        Public Transform As String
        Public Filter As String
        Public AdvancedFilter As String
        Public ValueLabel As String
        Public ValueOrder As String
        Public Note As String
    End Structure

End Module
End Namespace
