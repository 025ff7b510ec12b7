Imports System.Windows.Forms

Namespace Charting
Partial Module AppHelpers

    ''' <summary>Brings a minimized form back to its normal size (PositionForm leaves a maximized one as it is).</summary>
    Public Sub RestoreForm(ByVal form As Form)
        form.WindowState = FormWindowState.Normal
    End Sub

    ''' <summary>Readies an empty group record: Values and Codes sized to 5, as ClassifyColumns sizes each new group.</summary>
    Public Sub InitGroupRecord(ByRef record As PlotData.GroupRecord)
        ReDim record.Values(5)
        ReDim record.Codes(5)
    End Sub

End Module
End Namespace
