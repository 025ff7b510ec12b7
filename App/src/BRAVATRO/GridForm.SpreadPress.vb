Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class GridForm

    ''' <summary>
    ''' A press on one of the window's spreads, before the spread takes it: its pane becomes the
    ''' target of the edit commands (the data grid, or the variable information), its cells their
    ''' source, and it takes the focus.
    ''' </summary>
    Private Sub spr_PreviewMouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles FpSpread1.MouseDown, FpSpread2.MouseDown
        If sender Is FpSpread2 Then
            ActivePane = ImportSettings.EditTarget.VarInfo
        Else
            ActivePane = ImportSettings.EditTarget.Grid
        End If
        _cellSourceKind = ImportSettings.EditMode.SelectWholeCols
        If e.Button = MouseButtons.Left Then CType(sender, Control).Focus()
    End Sub

End Class
End Namespace
