Namespace Charting
Partial Module ImportSettings

    ''' <summary>The pane of the data window that an edit goes to.</summary>
    Enum EditTarget
        Grid = 0
        VarInfo
        ' The variable information sheet under the name ExportHelpers.GetActiveIndex reads.
        Presentation = VarInfo
    End Enum

    ''' <summary>Where the cell being edited comes from, and how the grid's cell events are taken meanwhile.</summary>
    Enum EditMode
        None = 0
        TextBox
        DataCell
        VarInfoCell
        FilterEntry
        SelectWholeCols
        EnableActiveEvent
        DisableEvent
        IgnoreEvent
    End Enum

    ''' <summary>Which sheet of the data window holds the focus of an edit.</summary>
    Enum FocusTarget
        None = 0
        ActiveCell
        MainSheet
        PreviewSheet
        SecondarySheet
    End Enum

    ''' <summary>How the variable information sheet is shown beside the data sheet.</summary>
    Enum ViewMode2
        Hidden = 0
        Primary
    End Enum

    ''' <summary>What a Save As writes: the whole data set or a subset, asked from the menu or not.</summary>
    Enum DataSection
        Standard = 0
        Menu
        Subset
        SubsetExport
    End Enum

    ''' <summary>How a data file is being loaded or saved.</summary>
    Enum LoadMode
        Open = 0
        Import
        CreateDataset
        SaveAs
        ExampleSave
    End Enum

    ''' <summary>The data window's find and replace settings and edit state, kept while the window is open.</summary>
    Structure PreferenceSet
        Dim FindWhat As String
        Dim ReplaceWith As String
        Dim FindCboLst() As String
        Dim RepCboLst() As String
        Dim FindTabIndex As Integer
        Dim FindSCol As Integer
        Dim MatchCase As CheckState
        Dim MatchEntireCell As CheckState
        Dim FrmLoaded As Boolean
        Dim FloatFlag As Boolean
        Dim EditKind As Integer
        Dim OriginalText As String
    End Structure

End Module
End Namespace
