Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.UndoRedo

Namespace Charting
    Partial Friend NotInheritable Class ColumnWidthUndoAction
        Inherits UndoAction
        ' Fields
        Private handleInsert As Boolean
        Private spreadsheet As SheetView
        Private colWidths As ValueModule.ColumnWidthState

        ''' <summary>Undoes the width change kept in state on sheet.</summary>
        Friend Sub New(ByVal sheet As SheetView, ByVal state As ValueModule.ColumnWidthState)
            Me.spreadsheet = sheet
            Me.colWidths = state
        End Sub

        ''' <summary>The data sheet and its mirror (the variable sheet above it) keep the same column widths.</summary>
        Private Sub resizeColumnLock(ByVal column As Integer, ByVal width As Integer)
            If Me.spreadsheet Is AppContext.ChartFormFactory.ActiveForm().DataSheet Then
                AppContext.ChartFormFactory.ActiveForm().VarInfoSheet().SetColumnWidth(column, width)
            ElseIf Me.spreadsheet Is AppContext.ChartFormFactory.ActiveForm().VarInfoSheet() Then
                AppContext.ChartFormFactory.ActiveForm().DataSheet.SetColumnWidth(column, width)
            End If
        End Sub


        ' Methods
        Public Overrides Function PerformUndoAction(ByVal sender As Object) As Boolean
            ' With handleInsert set, the inserted column is removed before the widths are applied.
            If handleInsert = True Then
                Me.unInsertColumn()
            End If

            Dim subCtr As Integer = 1
            ' Entries are one-based, from 1 to RangeCount. Every column in every entry gets the
            ' single NewWidth.
            Do While subCtr <= Me.colWidths.RangeCount
                Dim i As Integer
                With colWidths.Entries(subCtr)
                    For i = .FirstColumn To .LastColumn
                        Me.spreadsheet.SetColumnWidth(i, Me.colWidths.NewWidth)
                        Me.resizeColumnLock(i, Me.colWidths.NewWidth)
                    Next
                    subCtr = (subCtr + 1)
                End With
            Loop
            Return True
        End Function

        Public Overrides Function Undo(ByVal sender As Object) As Boolean
            ' With handleInsert set, this delete runs before the old widths are put back, so
            ' FirstColumn and LastColumn apply to the sheet as it is after the delete.
            If handleInsert = True Then
                Me.unInsertColumn()
            End If
            Dim ctr1, ctr2 As Integer
            For ctr1 = 1 To Me.colWidths.RangeCount
                ctr2 = 0
                With colWidths.Entries(ctr1)
                    Dim i As Integer
                    ' Widths is zero-based within each entry, so columns 4 to 6 read
                    ' Widths(0) to Widths(2).
                    For i = .FirstColumn To .LastColumn
                        Me.spreadsheet.SetColumnWidth(i, .Widths(ctr2))
                        Me.resizeColumnLock(i, .Widths(ctr2))
                        ctr2 = ctr2 + 1
                    Next
                End With
            Next
            Return True
        End Function

        Private Sub unInsertColumn()
            Dim COLVAR_HEADER As ImportSettings.FocusTarget
            ' On the main sheet, variable info is shown and the Primary view is left before
            ' deleting. Each sheet maps to its own focus target.
            If Me.spreadsheet Is AppContext.ChartFormFactory.ActiveForm().DataSheet Then
                If Not AppContext.ChartFormFactory.ActiveForm().VarInfoShowingFlag Then
                    AppContext.ChartFormFactory.ActiveForm().ShowVarInfo()
                End If
                If AppContext.ChartFormFactory.ActiveForm().ViewMode = ImportSettings.ViewMode2.Primary Then
                    AppContext.ChartFormFactory.ActiveForm().SwitchSheet(ImportSettings.ViewMode2.Hidden)
                End If
                COLVAR_HEADER = ImportSettings.FocusTarget.MainSheet
            ElseIf Me.spreadsheet Is AppContext.ChartFormFactory.ActiveForm().VarInfoSheet Then
                COLVAR_HEADER = ImportSettings.FocusTarget.SecondarySheet
            ElseIf Me.spreadsheet Is AppContext.ChartFormFactory.ActiveForm().PreviewSheetView Then
                COLVAR_HEADER = ImportSettings.FocusTarget.PreviewSheet
            End If

            ' set ActiveCell and Selection
            Me.spreadsheet.SetActiveCell(0, colWidths.Entries(1).FirstColumn)
            ' Clearing first drops any earlier selection, so only one cell in the first entry's
            ' first column is selected when DeleteSelectedColumns runs.
            Me.spreadsheet.Models.Selection.ClearSelection()
            Me.spreadsheet.Models.Selection.SetSelection(0, colWidths.Entries(1).FirstColumn, 1, 1)

            AppContext.ChartFormFactory.ActiveForm().DeleteSelectedColumns(COLVAR_HEADER)
        End Sub 'unInsertColumn
    End Class
End Namespace
