Imports System.Windows.Forms

Namespace Charting
Partial Module AxisRangeCalculator

    ''' <summary>
    ''' The ghost graph: the format being edited in an open format dialog (the symbol, or the fill),
    ''' with the type of the chart form it is for, shown by the chart windows until the dialog closes.
    ''' </summary>
    Public GhostFormType As BRAVATRO.Enums._FormType
    Public GhostSymbol As ChartStructures.SymbolStructure
    Public GhostFill As ChartStructures.FillFormatStructure

    ''' <summary>
    ''' Makes the edited symbol the ghost graph's symbol for charts of formType and repaints the other
    ''' open windows. Nothing changes while the dialog is still loading (loaded False).
    ''' </summary>
    Public Sub UpdateGhostGraph(ByVal loaded As Boolean, ByVal formType As BRAVATRO.Enums._FormType, ByVal symbol As ChartStructures.SymbolStructure)
        If Not loaded Then Exit Sub
        GhostFormType = formType
        GhostSymbol = CType(symbol.Clone, ChartStructures.SymbolStructure)
        RepaintGhostGraph()
    End Sub

    ''' <summary>The same as UpdateGhostGraph for the fill edited in the fill dialog.</summary>
    Public Sub MakeDefaultLabel(ByVal loaded As Boolean, ByVal formType As BRAVATRO.Enums._FormType, ByVal fill As ChartStructures.FillFormatStructure)
        If Not loaded Then Exit Sub
        GhostFormType = formType
        GhostFill = CType(fill.Clone, ChartStructures.FillFormatStructure)
        RepaintGhostGraph()
    End Sub

    Private Sub RepaintGhostGraph()
        Dim dialog As Form = Form.ActiveForm
        For Each openForm As Form In Application.OpenForms
            If openForm IsNot dialog Then openForm.Invalidate(True)
        Next
    End Sub

End Module
End Namespace
