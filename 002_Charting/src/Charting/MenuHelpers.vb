Namespace Charting

''' <summary>
''' The kinds of menu items whose Click handlers the data window attaches (GridForm's
''' AttachContextHandlers picks the handler by kind).
''' </summary>
Module MenuHelpers

    Enum MenuKind
        File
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
