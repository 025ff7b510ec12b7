Namespace Charting
''' <summary>What the data window's menus are: which handler a menu item's click goes to.</summary>
Module MenuHelpers

    Enum MenuKind
        File = 0
        Edit
        Format
        Row
        Combo
        Data
        VariableInfo
        Help
        Context
    End Enum

End Module
End Namespace
