''' <summary>
''' The panel files of a procedure panel: File > ExportData saves the panel's entries to a file the
''' user picks (LabelLayout.WritePanelObjects, mode 0, which lists it among the panel's recent
''' files), File > Open reads one into the panel, and so does a click on an entry of the panel's
''' recent list (Window > Recent). The file dialogs have no filter: its text is in no file.
''' </summary>
Module PanelFiles

    ''' <summary>Joins the panel's Open, ExportData and recent entries, and lists the files stored for it.</summary>
    Public Sub Attach(ByVal panel As BRAVATRO.PanelFrm)
        If panel.MainMenuStrip Is Nothing Then Exit Sub
        Dim menu As ToolStripItemCollection = panel.MainMenuStrip.Items
        AddHandler PowerCalculate.FindMenuItem(menu, "Menu_File_Open").Click, Sub(s As Object, e As EventArgs) ReadFile(panel, PickFile(New OpenFileDialog))
        AddHandler PowerCalculate.FindMenuItem(menu, "Menu_File_ExportData").Click, Sub(s As Object, e As EventArgs) SaveFile(panel, PickFile(New SaveFileDialog))
        For k As Integer = 1 To 20
            AddHandler panel.FileItems(k).Click, Sub(s As Object, e As EventArgs) ReadFile(panel, DirectCast(s, ToolStripItem).ToolTipText)
        Next
        DirectCast(PowerCalculate.FindMenuItem(menu, "Menu_Window_Recent"), ToolStripMenuItem).DropDown = DirectCast(panel.FileItems(1).Owner, ToolStripDropDown)
        Dim count As Integer, files() As String = Nothing
        LabelLayout.ListPanelFiles(count, files, panel.ProcIdNum)
        LabelLayout.ApplyFileLabels(count, files, panel.ProcIdNum)
    End Sub

    ''' <summary>The file the user picks in the dialog, or "" when it is cancelled.</summary>
    Private Function PickFile(ByVal dialog As FileDialog) As String
        Using dialog
            If dialog.ShowDialog() = DialogResult.OK Then Return dialog.FileName
        End Using
        Return ""
    End Function

    ''' <summary>The item records of the panel's fields, 1 to NumFields.</summary>
    Private Function PanelRecords(ByVal panel As BRAVATRO.PanelFrm) As SharedTypes.PanelObjType()
        Dim items(panel.NumFields) As SharedTypes.PanelObjType
        For k As Integer = 1 To panel.NumFields
            items(k) = CType(panel.Field(k), SharedTypes.PanelObjType)
        Next
        Return items
    End Function

    ''' <summary>Saves the panel's entries to path (nothing when it is "").</summary>
    Public Sub SaveFile(ByVal panel As BRAVATRO.PanelFrm, ByVal path As String)
        If path = "" Then Exit Sub
        ' An entry still being typed reaches its item when its box is validated.
        panel.ValidateChildren(ValidationConstraints.None)
        Dim result As Integer, mode As Integer = 0, n As Integer = panel.NumFields, proc As Integer = panel.ProcIdNum
        LabelLayout.WritePanelObjects(result, mode, path, n, PanelRecords(panel), proc)
    End Sub

    ''' <summary>Reads the panel file path into the panel's items and controls; it becomes the newest recent file.</summary>
    Public Sub ReadFile(ByVal panel As BRAVATRO.PanelFrm, ByVal path As String)
        Dim n As Integer = panel.NumFields, proc As Integer = panel.ProcIdNum, items() As SharedTypes.PanelObjType = PanelRecords(panel)
        LabelLayout.ReadPanelObjects(path, n, proc, items)
        ' The reader clears the name of a file that is not there or that it refuses.
        If path = "" Then Exit Sub
        For k As Integer = 1 To panel.NumFields
            panel.Field(k) = items(k)
        Next
        LabelLayout.UpdatePanelControls(items, n, panel)
        LabelLayout.AddRecentFile(path, proc)
    End Sub

End Module
