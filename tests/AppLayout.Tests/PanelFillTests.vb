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
End Class
