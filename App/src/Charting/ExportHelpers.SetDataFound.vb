Namespace Charting
Partial Module ExportHelpers

    ''' <summary>Marks whether the data window holds data that was read in (its Context.DataLoaded).</summary>
    Public Sub SetDataFound(ByVal found As Boolean)
        AppContext.ChartFormFactory.ActiveForm().Context.DataLoaded = found
    End Sub

End Module
End Namespace
