Imports App.Layout
Imports System.Windows.Forms

''' <summary>A procedure's panel from its layout: field captions, and a layout that gives no items.</summary>
Public Class PanelFillTests
    Private Shared Function OpenPanel(ByVal procId As Integer) As BRAVATRO.PanelFrm
        IniFile.Open(IO.Path.GetTempFileName())
        SharedState.Store = New ReportModule.ExportOptions()
        SharedState.Store.Status = ReportModule.StatusCode.Pending
        CatalogBuilder.Build()
        Dim main As New PASSFrm()
        ' The panel's Load reaches App's data window for the tab font; what it raises is kept here.
        Dim handler As Threading.ThreadExceptionEventHandler = Sub(s, e) Return
        AddHandler Application.ThreadException, handler
        Try
            main.OpenProcedure(procId)
        Finally
            RemoveHandler Application.ThreadException, handler
        End Try
        main.Dispose()
        Return SharedState.PanelForms(procId)
    End Function

    <Fact>
    Public Sub FieldsShowTheirCaptions()
        Dim panel As BRAVATRO.PanelFrm = OpenPanel(134)
        ' Item 5 (a combo box) and item 1 (a list) have their layout captions beside them.
        Assert.Equal(ResourceStrings.Lookup(559391), panel.Label1(5).Text)
        Assert.Equal(ResourceStrings.Lookup(667302), panel.Label1(1).Text)
        panel.Dispose()
    End Sub

    <Fact>
    Public Sub LayoutWithoutItemsOpensAnEmptyPanel()
        ' Id 118 is dispatched to LayoutBuilder7, which has no branch for it.
        Dim panel As BRAVATRO.PanelFrm = OpenPanel(118)
        Assert.Equal(0, panel.NumFields)
        Assert.Equal(1, panel.NumTabs)
        Assert.True(panel.Visible)
        panel.Dispose()
    End Sub
    <Fact>
    Public Sub PanelSavedThroughItsSaveCommandReadsBackFromItsRecentEntry()
        Dim panel As BRAVATRO.PanelFrm = OpenPanel(134)
        panel.Textbox1(21).Text = "3"
        Dim path As String = IO.Path.GetTempFileName()
        PanelFiles.SaveFile(panel, path)
        Assert.True(panel.FileItems(1).Available)
        Assert.Equal(path, panel.FileItems(1).ToolTipText)

        ' The entry changed, then the saved file read back by a click on its recent entry.
        panel.Textbox1(21).Text = "1"
        panel.ValidateChildren(ValidationConstraints.None)
        panel.FileItems(1).PerformClick()
        Dim cutOff As String = IO.Path.GetTempFileName()
        IO.File.WriteAllLines(cutOff, IO.File.ReadAllLines(path).Take(16))
        IO.File.Delete(path)
        Assert.Equal("3", panel.Textbox1(21).Text)
        Assert.Equal("3", CType(panel.Field(21), SharedTypes.PanelObjType).V(0))

        ' A file that is not a panel file, or a panel file cut off, is refused (its message closed
        ' here): the panel keeps its entries and the file does not join the recent list.
        Dim other As String = IO.Path.GetTempFileName()
        IO.File.WriteAllText(other, "not a panel file")
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               Dim box As Form = Application.OpenForms.OfType(Of Form)().FirstOrDefault(Function(f) f.Modal)
                               If box IsNot Nothing Then box.Close()
                           End Sub
        t.Start()
        For Each refused As String In {other, cutOff}
            PanelFiles.ReadFile(panel, refused)
            IO.File.Delete(refused)
            Assert.Equal("3", panel.Textbox1(21).Text)
            Assert.Equal(path, panel.FileItems(1).ToolTipText)
            Assert.False(panel.FileItems(2).Available)
        Next
        t.Dispose()
        panel.Dispose()
    End Sub
    <Fact>
    Public Sub PanelScriptHighlightsEachFieldInTurnAndGoesBack()
        Dim panel As BRAVATRO.PanelFrm = OpenPanel(134)
        Dim n As Integer = panel.NumFields, items(n) As SharedTypes.PanelObjType
        For k As Integer = 1 To n
            items(k) = CType(panel.Field(k), SharedTypes.PanelObjType)
        Next
        ' Focus item 21 (a value box), then item 5 (a combo box), then halt.
        Dim scheme As SharedTypes.ColorSchemeType
        ReDim scheme.Steps(3)
        scheme.Steps(1).StepType = 1 : scheme.Steps(1).Target = 21
        scheme.Steps(2).StepType = 1 : scheme.Steps(2).Target = 5
        scheme.Steps(3).StepType = 4
        scheme.StepCount = 3
        scheme.HighlightColor = Drawing.Color.Yellow
        Dim original As Drawing.Color = panel.Textbox1(21).BackColor
        Dim forward As Integer = 1, back As Integer = 2
        ScriptRunner.RunPanelScript(forward, scheme, items, panel)
        Assert.Equal(Drawing.Color.Yellow, panel.Textbox1(21).BackColor)
        ScriptRunner.RunPanelScript(forward, scheme, items, panel)
        Assert.Equal(original, panel.Textbox1(21).BackColor)
        Assert.Equal(Drawing.Color.Yellow, panel.Combobox1(5).BackColor)
        ScriptRunner.RunPanelScript(forward, scheme, items, panel)
        Assert.Equal(1, scheme.Halted)
        ' Back from the halt returns to the last field shown; back again to the one before it.
        ScriptRunner.RunPanelScript(back, scheme, items, panel)
        Assert.Equal(2, scheme.CurrentStep)
        ScriptRunner.RunPanelScript(back, scheme, items, panel)
        Assert.Equal(1, scheme.CurrentStep)
        Assert.Equal(Drawing.Color.Yellow, panel.Textbox1(21).BackColor)
        panel.Dispose()
    End Sub
End Class
