Namespace Charting
Partial Module ImportSettings

    ''' <summary>
    ''' Which part of a variable's information a read or write takes: one field (its value is the
    ''' field's 0-based row in the variable sheet, the rows the sheet's labels and change handler
    ''' name: name, label, data type, format, value labels, value order, transformation, note,
    ''' filter, advanced filter), or all of it.
    ''' </summary>
    Enum VariableField
        Column2 = 0
        ColumnHeader2
        ColumnSpan
        Format2
        Row2
        Footer
        Header2
        Label3
        Filter2
        AdvancedFilter
        All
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
