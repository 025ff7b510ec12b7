Imports System.Windows.Forms

Public Class ValuesFrmTests
    <Fact>
    Public Sub SettingAllGroupsTakesTheValueEnteredInTheSpinDialog()
        ' Pie slice sizes for three groups, all 100; the preset "set all" asks for one value (35),
        ' which OK writes to every group.
        Dim groups As Charting.ChartStructures.ValueGroupsStructure
        Charting.ValueGroupDefaults.Erase_ValueGroupsStructure(1, 100, 100, 100, groups)
        Dim asked As Boolean = False
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               Dim spin = Application.OpenForms.OfType(Of BRAVATRO.SpinValueFrm)().FirstOrDefault(Function(f) f.Visible)
                               If spin IsNot Nothing Then
                                   spin.NumericUpDown1.Value = 35
                                   spin.AcceptButton.PerformClick()
                                   Return
                               End If
                               Dim frm = Application.OpenForms.OfType(Of BRAVATRO.ValuesFrm)().FirstOrDefault(Function(f) f.Visible)
                               If frm Is Nothing Then Return
                               If asked Then t.Stop() : frm.AcceptButton.PerformClick() : Return
                               asked = True
                               ' The first preset button; the spin dialog that it opens waits, so it runs after this tick.
                               frm.BeginInvoke(Sub()
                                                   frm.ChooseValueCB.ShowDropDown()
                                                   Dim host = CType(frm.ChooseValueCB.popupHelper.Items(0), ToolStripControlHost)
                                                   CType(host.Control.Controls("DDWT_B1"), Button).PerformClick()
                                               End Sub)
                           End Sub
        t.Start()
        Charting.ChartHelpers.EditValueGroups("Slice size", "Preset", groups, 3, 2)
        t.Dispose()
        Assert.True(asked)
        Assert.Equal({35, 35, 35}, {groups.Group(1).Value, groups.Group(2).Value, groups.Group(3).Value})
    End Sub
End Class
