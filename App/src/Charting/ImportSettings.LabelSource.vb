Namespace Charting
Partial Module ImportSettings

    ''' <summary>
    ''' Where a variable's value labels come from: pairs written in its value-label field, a named
    ''' list of the workbook, or a file.
    ''' </summary>
    Enum LabelSource
        NamedList
        ListColumn
        FileSource
    End Enum

End Module
End Namespace
