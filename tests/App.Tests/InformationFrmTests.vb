Imports System.Windows.Forms

Public Class InformationFrmTests
    <Fact>
    Public Sub NoDataWarningShowsOnceAndHandsBackTheUntickedBox()
        Charting.ReportSettings.DialogOutcome = 0
        Charting.ReportSettings.NoDataWarningShown = False
        Dim shown As Integer = 0
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               Dim frm = Application.OpenForms.OfType(Of BRAVATRO.InformationFrm)().FirstOrDefault()
                               If frm Is Nothing OrElse Not frm.Visible Then Return
                               shown += 1
                               frm.CheckBox_NoMoreMessage.Checked = False
                               frm.OKBtn.PerformClick()
                           End Sub
        t.Start()
        Try
            Using frm As New BRAVATRO.InformationFrm()
                frm.ShowNoDataWarning(BRAVATRO.Enums._GraphicsInitType.PanelFrmNoData, Nothing)
            End Using
            Using frm As New BRAVATRO.InformationFrm()
                frm.ShowNoDataWarning(BRAVATRO.Enums._GraphicsInitType.PanelFrmNoData, Nothing)
            End Using
        Finally
            t.Dispose()
        End Try
        Assert.Equal(1, shown)
        Assert.True(Charting.ReportSettings.NoDataWarningShown)
        Assert.Equal(0, Charting.ReportSettings.DialogOutcome)
    End Sub
End Class
