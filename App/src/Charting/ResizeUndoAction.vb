' Auto-sizes rows and columns of the active form and snapshots every column width and row height
' beforehand so undo can restore them. PerformAction runs ResizeRowsColsAuto with the mode given
' to the constructor, and SaveUndoState fills the width and height arrays unless the undo flag is
' set. Undo writes the widths to both the data sheet and the variable info sheet, but the heights
' to the data sheet only.
Imports FarPoint.Win.Spread.UndoRedo
Namespace Charting
''' <summary>
''' ColumnWidth UndoAction
''' </summary>
Friend NotInheritable Class ResizeUndoAction
    Inherits UndoAction
#Region "Private Variables"
    ''' <summary>
    ''' Indexed directly by column or row number, from 0 up to iColumnCount or iRowCount.
    ''' </summary>
    Private arrWidth(), arrHeight() As Integer 'ColumnWidth array for all the columns 
    Private bUndo As Boolean 'Flag to check the Undo
    Private iCount As Integer
    ''' <summary>
    ''' These hold the last index, not the count: a sheet of 8 columns stores 7, and the loops run 0
    ''' to 7.
    ''' </summary>
    Private iColumnCount, iRowCount As Integer
    ''' <summary>What the resize does: 0 defaults, 1 data and titles, 2 data only.</summary>
    Friend Sub New(ByVal doWhat As Integer)
        ' The mode is stored and passed unchanged to ResizeRowsColsAuto.
        iCount = doWhat
    End Sub

    Public Overrides Sub PerformAction(ByVal sender As Object)
        AppContext.ActiveForm.ActiveForm().ResizeRowsColsAuto(iCount, True)
    End Sub
#End Region
#Region "UndoSaveState"
    'UndoSaveState
    Protected Overrides Function SaveUndoState() As Boolean
        If Not bUndo Then
            iColumnCount = AppContext.ActiveForm.ActiveForm().DataSheet.ColumnCount - 1
            iRowCount = AppContext.ActiveForm.ActiveForm().DataSheet.RowCount - 1
            ReDim arrWidth(iColumnCount), arrHeight(iRowCount)
            For iIncrem As Integer = 0 To iColumnCount
                arrWidth(iIncrem) = AppContext.ActiveForm.ActiveForm().DataSheet.Columns(iIncrem).Width
            Next
            For iIncrem As Integer = 0 To iRowCount
                arrHeight(iIncrem) = AppContext.ActiveForm.ActiveForm().DataSheet.Rows(iIncrem).Height
            Next
        End If
        Return True
    End Function
#End Region
#Region "Undo"
    'Undo
    Public Overrides Function Undo(ByVal sender As Object) As Boolean
        For j As Integer = 0 To iColumnCount
            AppContext.ActiveForm.ActiveForm().DataSheet.SetColumnWidth(j, arrWidth(j))
            ' The variable info sheet's column at the same index gets the same width as the data
            ' sheet's.
            AppContext.ActiveForm.ActiveForm().VarInfoSheet().SetColumnWidth(j, arrWidth(j))
        Next
        For l As Integer = 0 To iRowCount
            AppContext.ActiveForm.ActiveForm().DataSheet.SetRowHeight(l, arrHeight(l))
        Next
        Return True
    End Function
#End Region
End Class
End Namespace
