Namespace Charting
Partial Module ValueModule

    ''' <summary>
    ''' The data type of a column as a data file stores it, offset by 10: the file's type 0
    ''' (numeric) is 10, 1 (text) is 11 and 2 (date) is 12.
    ''' </summary>
    Enum ColumnType
        Numeric = 10
        Text = 11
        [Date] = 12
    End Enum

End Module
End Namespace
