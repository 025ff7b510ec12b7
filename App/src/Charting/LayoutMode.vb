Namespace Charting
Partial Module ButtonFactory
    ''' <summary>
    ''' The direction a panel's table fields are laid out in.
    ''' </summary>
    Public Enum LayoutMode
        Rows = 0
        Columns = 1
    End Enum
End Module
End Namespace
