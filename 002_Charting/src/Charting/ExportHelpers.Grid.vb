Namespace Charting
Partial Module ExportHelpers

    ''' <summary>The undo and redo buttons and menu items follow the data window's undo lists.</summary>
    Public Sub UndoRedoDemand()
        AppContext.ChartFormFactory.ActiveForm().UpdateUndoRedo()
    End Sub

    ''' <summary>The number of variables the sort can use: every column of the data sheet.</summary>
    Public Function SortedColumnCount() As Integer
        Return ReportSettings.SortColumnIndex
    End Function

    ''' <summary>Reads the data back from the open file after they were unloaded.</summary>
    Public Sub ReloadDataSheet()
        Dim ErrorOccurred As Boolean
        LoadLibrary(ReportSettings.ReportLayout.Name(0), ErrorOccurred)
        If Not ErrorOccurred Then ReportSettings.DataUnloaded = False
    End Sub

End Module
End Namespace
