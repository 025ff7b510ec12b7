Partial Public Class PASSFrm
    ''' <summary>
    ''' Shows the procedure panel of procId, building it from its layout (its items laid out as the
    ''' panel's fields and filled with their values) on the first visit or after it was closed
    ''' (Mode 1 marks a slot that has a panel, for CloseAllWindows) and reusing it otherwise.
    ''' </summary>
    Private Sub ShowPanel(ByVal procId As Integer)
        If SharedState.PanelForms Is Nothing Then ReDim SharedState.PanelForms(UBound(SharedState.RecordTable))
        If SharedState.PanelForms(procId) Is Nothing OrElse SharedState.PanelForms(procId).IsDisposed Then
            Dim n As Integer, items() As SharedTypes.PanelObjType = Nothing, tabCaptions As String = ""
            Dim state As New LabelLayout.PanelState()
            LabelLayout.BuildPanelObjects(procId, n, items, tabCaptions, state)
            SharedState.PanelForms(procId) = New BRAVATRO.PanelFrm
            SharedState.PanelForms(procId).ProcIdNum = procId
            SharedState.PanelForms(procId).Text = ProcedureName(procId)
            SharedState.PanelForms(procId).InitFromFields(items, n, tabCaptions)
            SharedState.PanelForms(procId).Panel_Init()
            SharedState.RecordTable(procId).Mode = 1
            LabelLayout.CopyPanelValues(items, n, SharedState.PanelForms(procId), procId)
            LabelLayout.UpdatePanelControls(items, n, SharedState.PanelForms(procId))
            PowerCalculate.Attach(SharedState.PanelForms(procId))
            PanelFiles.Attach(SharedState.PanelForms(procId))
        End If
        SharedState.PanelForms(procId).Show()
        SharedState.PanelForms(procId).Activate()
    End Sub

    Private Sub MainOutputMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MainOutputMenuItem.Click
        If SharedState.MainOutputForm IsNot Nothing Then SharedState.MainOutputForm.Show()
    End Sub

    Private Sub SecondaryOutputMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SecondaryOutputMenuItem.Click
        If SharedState.SecondaryOutputForm IsNot Nothing Then SharedState.SecondaryOutputForm.Show()
    End Sub

    ''' <summary>An output window entry (4 to 8, filled by SyncFormTexts) brings up the output window of that caption.</summary>
    Private Sub OutputWindowMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OutputWindow4MenuItem.Click, OutputWindow5MenuItem.Click, OutputWindow6MenuItem.Click, OutputWindow7MenuItem.Click, OutputWindow8MenuItem.Click
        For i As Integer = 1 To SharedState.OutputFormCount
            If SharedState.OutputForms(i) IsNot Nothing AndAlso SharedState.OutputForms(i).Text = DirectCast(sender, ToolStripItem).Text Then
                SharedState.OutputForms(i).Show()
                SharedState.OutputForms(i).Activate()
                Exit For
            End If
        Next
    End Sub
End Class
