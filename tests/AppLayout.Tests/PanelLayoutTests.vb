Imports App.Layout

''' <summary>A page's control lines, from its layout builder, parsed into the panel's items.</summary>
Public Class PanelLayoutTests
    <Fact>
    Public Sub PageLayoutParsesIntoItsControls()
        Dim n As Integer, items() As SharedTypes.PanelObjType = Nothing, title As String = ""
        Dim state As New LabelLayout.PanelState()
        LabelLayout.BuildPanelObjects(134, n, items, title, state)
        Assert.Equal(45, n)
        ' Slot 1: a list box (control kind 0) on list 551, tag 1357, value 2.
        With items(1)
            Assert.Equal(1, .Type)
            Assert.Equal(1, .NumControls)
            Assert.Equal(0, .ControlType(1))
            Assert.Equal(551, .ComboList)
            Assert.StartsWith("1357", .Tag)
            Assert.Equal("2", CStr(.D(0)))
            Assert.Equal(ResourceStrings.Lookup(667302), .LblCaption)
        End With
        ' Slot 5: a text combo box (control kind 1) on list 1286, tag 2753.
        With items(5)
            Assert.Equal(4, .Type)
            Assert.Equal(1, .ControlType(1))
            Assert.Equal(1286, .ComboList)
            Assert.StartsWith("2753", .Tag)
            Assert.Equal(ResourceStrings.Lookup(559391), .LblCaption)
        End With
        ' A slot the page leaves empty becomes an unused entry.
        Assert.Equal(-1, items(19).Type)
        Assert.Equal(-1, items(19).Page)
    End Sub
End Class

Public Class PanelFileTests
    Private Shared Function Page() As SharedTypes.PanelObjType()
        Dim n As Integer, items() As SharedTypes.PanelObjType = Nothing, title As String = ""
        Dim state As New LabelLayout.PanelState()
        LabelLayout.BuildPanelObjects(134, n, items, title, state)
        Return items
    End Function

    <Fact>
    Public Sub PanelSavedToAFileReadsBackItsValues()
        ' A trial that has not run out: no item is held to its trial default.
        SharedState.Store = New ReportModule.ExportOptions()
        SharedState.Store.Status = ReportModule.StatusCode.Pending
        Dim items() As SharedTypes.PanelObjType = Page()
        For i As Integer = 1 To UBound(items)
            items(i).V(0) = items(i).D(0)
        Next
        items(1).V(0) = 1
        items(4).V(0) = "0.01 0.05"
        items(5).V(0) = "0.9"
        Dim path As String = IO.Path.GetTempFileName()
        Dim result As Integer, count As Integer = UBound(items), mode As Integer = 2, proc As Integer = 134
        LabelLayout.WritePanelObjects(result, mode, path, count, items, proc)
        Assert.Equal(1, result)

        Dim back() As SharedTypes.PanelObjType = Page()
        LabelLayout.ReadPanelObjects(path, count, proc, back)
        IO.File.Delete(path)
        Assert.Equal(1, CInt(back(1).V(0)))
        Assert.Equal("0.01 0.05", CStr(back(4).V(0)))
        Assert.Equal("0.9", CStr(back(5).V(0)))
        Assert.Equal(CStr(items(2).V(0)), CStr(back(2).V(0)))
    End Sub

    <Fact>
    Public Sub ValueOutsideItsRangeIsRefused()
        Dim field As New SharedTypes.PanelObjType
        field.Type = 80
        field.RangeMin = 0
        field.RangeMax = 1
        field.QuickListVals = New Object() {}
        Dim msg As String = ""
        Assert.True(LabelLayout.ValidateEntry("0.01 0.05", field, msg, 0))
        Assert.Equal("", msg)
        Assert.False(LabelLayout.ValidateEntry("2", field, msg, 0))
        Assert.Equal("2", msg)
    End Sub

    <Fact>
    Public Sub RestrictedTrialHoldsAlphaToItsTrialDefault()
        Dim field As New SharedTypes.PanelObjType
        field.RangeType = PASS_15.Enums._RangeType.Alpha
        ReDim field.V(0)
        field.V(0) = 0.05
        SharedState.Store = New ReportModule.ExportOptions()
        SharedState.Store.Status = ReportModule.StatusCode.None
        LabelLayout.UpdateTrialDisable(field, 0)
        Assert.True(field.TrialDisable)
        LabelLayout.ApplyTrialDefault(field, 0)
        Assert.Equal(0.15, CDbl(field.V(0)))
        ' The full trial (Pending) leaves the value as entered.
        field.V(0) = 0.05
        SharedState.Store.Status = ReportModule.StatusCode.Pending
        LabelLayout.UpdateTrialDisable(field, 0)
        LabelLayout.ApplyTrialDefault(field, 0)
        Assert.False(field.TrialDisable)
        Assert.Equal(0.05, CDbl(field.V(0)))
    End Sub
End Class
