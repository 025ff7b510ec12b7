Namespace Charting
Partial Module ButtonFactory
    ''' <summary>
    ''' The layout mode of a panel element, from MapElementKind; UpdateState moves between them.
    ''' </summary>
    Public Enum ButtonMode
        None2 = 0
        Default2 = 1
        HeadingPanel = 2
        Medium = 3
        Line2 = 4
        Button3 = 5
        Caption = 6
        Extended = 7
        Label3 = 8
        Divider = 9
        Action2 = 10
        Pair = 11
        DateTimeBox = 12
        CheckedListBox2 = 13
        CheckBox2 = 14
        Lattice = 15
        CheckBoxButton = 16
        Compact = 17
        VertSpacer = 18
    End Enum
End Module
End Namespace
