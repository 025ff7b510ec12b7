Namespace Charting
Partial Module Tolerances
    ''' <summary>
    ''' The choices that a format drop-down offers, in three rows of buttons: Row1 holds the built-in choices (and
    ''' the recently used ones in front), Row2 and Row3 the two lists the user saves. Each row is 1-based:
    ''' Row1(1) to Row1(Row1Count).
    ''' </summary>
    Public Class PaletteType(Of T)
        Public Row1() As T
        Public Row1Count As Integer
        Public Row2() As T
        Public Row2Count As Integer
        Public Row3() As T
        Public Row3Count As Integer
    End Class

    ''' <summary>The color choices (ARGB values) and the default back colors of the page and the plot.</summary>
    Public Class ColorPaletteType
        Inherits PaletteType(Of Integer)
        Public BackColor As Color
        Public PlotBackColor As Color
    End Class

    ''' <summary>A list of symbol key codes, KeyCodes(1) to KeyCodes(KeyCount).</summary>
    Public Class SymbolKeyTable
        Public KeyCodes() As Integer
        Public KeyCount As Integer
    End Class

    ''' <summary>The symbol drop-downs' key codes: the text symbols and the four shape keys.</summary>
    Public SymbolValues As New SymbolKeyTable
    Public SymbolTable2 As New SymbolKeyTable
    ''' <summary>The color choices.</summary>
    Public ColorPalettes As New ColorPaletteType
End Module
End Namespace
