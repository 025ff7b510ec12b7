Namespace Charting
Partial Module ReportSettings

    ''' <summary>
    ''' The highest procedure id: the ids run from 1 to 399 (ButtonFactory.ParseRecord and
    ''' PanelFrm.RunProcedure have no case above it). EntryCount, NumProcs, ProcCount and
    ''' NumPanelForms all count these entries.
    ''' </summary>
    Public Const ProcedureCount As Integer = 399

    ''' <summary>
    ''' The procedure catalogue, filled when the program's shared state is first used: one entry
    ''' per id (slot 0 unused), each opened by FrameNavigator.ShowProcedure in a panel of its own
    ''' (NeedsPanel asks for an icon; the files name no icon images, so an entry's icon key is its
    ''' id). The procedures' names, help pages and videos are not in the files: those fields stay
    ''' empty (video kind None, so the panel hides its video item).
    ''' </summary>
    Private Function ProcedureCatalogue() As ProcEntry()
        Dim list(ProcedureCount) As ProcEntry
        For id As Integer = 0 To ProcedureCount
            list(id) = New ProcEntry
            If id > 0 Then list(id).Icon = CStr(id)
        Next
        Return list
    End Function

    ''' <summary>
    ''' The favourites as RefreshFavorites stores them (the count, then the ids, joined by the
    ''' separator text), or none.
    ''' </summary>
    Private Function StoredFavorites() As String()
        Dim stored As String = DpiScaler.ReadSetting(DpiScaler.ConfigScope.Default2, StringTable2.GetText(496504), StringTable2.GetText(496525), "0", 5000)
        Return Strings.Split(stored, StringTable2.GetText(76844))
    End Function

    ''' <summary>The recent procedures as PushRecentItem stores them: the count, then slots 1 to 8.</summary>
    Private Function StoredRecentItems() As String()
        Dim items(8) As String
        items(0) = CStr(Val(DpiScaler.ReadSetting(DpiScaler.ConfigScope.Default2, StringTable2.GetText(496540), StringTable2.GetText(496561), "0", 500)))
        For i As Integer = 1 To CInt(items(0))
            items(i) = DpiScaler.ReadSetting(DpiScaler.ConfigScope.Default2, StringTable2.GetText(496540), StringTable2.GetText(496588) & CStr(i), "0", 500)
        Next
        Return items
    End Function

End Module
End Namespace
