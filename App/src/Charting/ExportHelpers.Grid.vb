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
Namespace Charting
Partial Module ExportHelpers

    ''' <summary>
    ''' Names variable column. With checkName the name is first made legal and, unless
    ''' skipDuplicateCheck, different from the other variables' names (MakeUniqueName, which with
    ''' updateGrid also shows an altered name); then it is written into the variable's name field.
    ''' </summary>
    Public Sub SetVariableName(ByVal column As Integer, ByVal checkName As Boolean, ByVal skipDuplicateCheck As Boolean, ByVal name As String, ByVal updateGrid As Boolean)
        If checkName Then MakeUniqueName(name, column, skipDuplicateCheck, ReportSettings.SortColumnIndex, Tolerances.UpperColumnLabels, updateGrid)
        SetCellValueSafe(AppContext.ChartFormFactory.ActiveForm().VarInfoSheet, ImportSettings.VariableField.Column2 + 1, column, name)
    End Sub

End Module
End Namespace
Namespace Charting
Partial Module ExportHelpers

    ''' <summary>
    ''' Reads the variables' names (and with includeLabels their labels) back from the variable
    ''' sheet into the name lists the filter, formula and procedure code look names up in, after
    ''' variables were added, removed or renamed; ColumnLabels takes each variable's label, or its
    ''' name when it has none. Lists are 1-based.
    ''' </summary>
    Public Sub SaveVariableInfo(ByVal includeLabels As Boolean)
        Dim count As Integer = ReportSettings.SortColumnIndex
        ReDim ReportSettings.VarNames(count)
        ReDim ReportSettings.UpperVarNames(count)
        ReDim ReportSettings.ColumnNames(count)
        ReDim Tolerances.UpperColumnLabels(count)
        ReDim ReportSettings.ColumnLabels(count)
        If includeLabels Then ReDim ReportSettings.VariableLabels(count)
        For col As Integer = 1 To count
            Dim name As String = CStr(GetFieldValue(ImportSettings.VariableField.Column2, col)) & ""
            ReportSettings.VarNames(col) = name
            ReportSettings.ColumnNames(col) = name
            ReportSettings.UpperVarNames(col) = UCase(name)
            Tolerances.UpperColumnLabels(col) = UCase(name)
            Dim label As String = GetVariableLabel(col)
            ReportSettings.ColumnLabels(col) = If(label <> "", label, name)
            If includeLabels Then ReportSettings.VariableLabels(col) = label
        Next col
    End Sub

End Module
End Namespace
Namespace Charting
Partial Module ExportHelpers

    ''' <summary>File > Print Setup: the page setup dialog; its orientation is kept for printing the data sheet.</summary>
    Public Sub DoPrintSetupStuff()
        Dim form As BRAVATRO.GridForm = AppContext.ChartFormFactory.ActiveForm()
        Using dialog As New PageSetupDialog()
            dialog.PageSettings = New System.Drawing.Printing.PageSettings()
            dialog.PageSettings.Landscape = (form._printInfo.Orientation = FarPoint.Win.Spread.PrintOrientation.Landscape)
            If dialog.ShowDialog(form) = DialogResult.OK Then
                form._printInfo.Orientation = If(dialog.PageSettings.Landscape, FarPoint.Win.Spread.PrintOrientation.Landscape, FarPoint.Win.Spread.PrintOrientation.Portrait)
            End If
        End Using
    End Sub

End Module
End Namespace
Namespace Charting
Partial Module ExportHelpers

    ''' <summary>
    ''' Readies the lists a text's variable names are replaced from: the names and, in
    ''' ColumnLabels, the labels (SaveVariableInfo), and in ColumnOrder the
    ''' variables longest name first, so a name is never replaced inside a longer one.
    ''' </summary>
    Public Sub FSR_SaveVariables()
        SaveVariableInfo(True)
        Dim count As Integer = ReportSettings.SortColumnIndex
        Dim order As New List(Of Integer)
        For col As Integer = 1 To count
            order.Add(col)
        Next col
        order.Sort(Function(a As Integer, b As Integer)
                       Dim byLength As Integer = Len(ReportSettings.ColumnNames(b)).CompareTo(Len(ReportSettings.ColumnNames(a)))
                       Return If(byLength <> 0, byLength, a.CompareTo(b))
                   End Function)
        ReDim ReportSettings.ColumnOrder(count)
        For i As Integer = 1 To count
            ReportSettings.ColumnOrder(i) = order(i - 1)
        Next i
    End Sub

End Module
End Namespace
