Namespace Charting
Partial Module MatrixPrinter
    ''' <summary>
    ''' How a printed table's column widths are found; the number goes to the ruler as the width
    ''' type. Auto is Automatic under a shorter name.
    ''' </summary>
    Public Enum ColumnWidthMode
        Automatic = 0
        Auto = 0
        Custom = 1
        Aucun = 2
    End Enum

    ''' <summary>
    ''' The column justification of a printed table; the ruler style is the value plus one.
    ''' </summary>
    Public Enum JustifyKind
        Left = 0
        LeftAligned = 0
        Haut = 1
    End Enum
End Module
End Namespace
