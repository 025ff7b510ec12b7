Namespace Charting
Partial Module LineRenderer
    ''' <summary>
    ''' Symbol shape codes as stored in Shape.Value. Drawn shapes are negative: -1 draws nothing,
    ''' -3 is the circle, -4 the square, then the other polygons, the stars and the line marks.
    ''' Codes 0 and up are characters of the symbol's font; -999 is custom text and -1000 Unicode
    ''' text. DrawSymbol tests the groups as ranges (ALT_STAR To STAR10, CIRCLE_A To DEFAULT_CHAR,
    ''' VSMALL_EW_LINE To EW_LINE), so each group's values lie together.
    ''' </summary>
    Public Enum SymbolShapeEnum
        UNICODE = -1000
        CHARACTER = -999
        VSMALL_EW_LINE = -34
        VSMALL_LEFT_DIAG = -33
        SMALL_LEFT_DIAG = -32
        VSMALL_RIGHT_DIAG = -31
        SMALL_RIGHT_DIAG = -30
        VSMALL_NS = -29
        SMALL_NS_LINE = -28
        VSMALL_EW = -27
        SMALL_EW_LINE = -26
        PLUS_LINE = -25
        ASTERICK_LINE = -24
        TRIANGLE_LINE = -23
        ARROWHEAD_LINE = -22
        LEFT_DIAG_LINE = -21
        RIGHT_DIAG_LINE = -20
        NS_LINE = -19
        EW_LINE = -18
        DIAMOND = -17
        ALT_DIAMOND = -16
        ALT_STAR = -15
        STAR = -14
        STAR1 = -13
        STAR2 = -12
        STAR3 = -11
        STAR4 = -10
        STAR5 = -9
        STAR6 = -8
        STAR7 = -7
        STAR8 = -6
        STAR9 = -5
        STAR10 = -4
        BALLOON = -3
        NULL_SYMBOL = -2
        CIRCLE_A = 0
        DEFAULT_CHAR = 98303
    End Enum
End Module
End Namespace
