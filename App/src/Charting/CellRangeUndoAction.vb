' Records a change to one field of a variable's column on the variable information sheet so it can
' be undone. The constructor maps the field kind and one-based column number to a cell range.
' SaveUndoState copies that range's current contents into rangeValue as CSV text, and
' PerformAction rewrites the field. Undo selects the ranges and imports the saved CSV back. cr and
' rangeValue are indexed in step from 0 to numofRanges.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.UndoRedo

Namespace Charting
    Friend NotInheritable Class CellRangeUndoAction
        Inherits UndoAction
        ' Fields
        Private handleInsert As Boolean
        Private spreadsheet As SheetView
        Private cr() As CellRange
        Private rsave() As CellRange
        Private numofRanges As Integer
        Private rangeValue() As String
        Private varType As ImportSettings.VarInfoType
        Private varIndex As Integer
        Private vType As ImportSettings.VariableField

        ' Methods
        Friend Sub New(ByVal theType As ImportSettings.VariableField, ByVal col As Integer, ByVal type As ImportSettings.VarInfoType)
            Me.spreadsheet = AppContext.ChartFormFactory.ActiveForm().VarInfoSheet
            Dim Cr1(0) As CellRange
            Dim Cr2(0) As CellRange
            Me.cr = Cr1
            Me.rsave = Cr2
            Me.vType = theType
            Me.varType = type
            Me.varIndex = col
            Me.numofRanges = 0

            ' With numofRanges at 0, this replaces the array with a fresh one-element array whose
            ' entry is Nothing, so only the Select below sets cr(0).
            ReDim cr(Me.numofRanges)
            Select Case Me.vType
                Case ImportSettings.VariableField.Header2
                    Me.cr(0) = New CellRange(&H6, col - 1, 1, 1)
                    Exit Select

                Case ImportSettings.VariableField.Row2, ImportSettings.VariableField.Footer, ImportSettings.VariableField.Label3, ImportSettings.VariableField.Filter2
                    ' The field's enumeration value is used directly as the row index, giving a
                    ' single cell.
                    Me.cr(0) = New CellRange(CInt(Me.vType), col - 1, 1, 1)
                    Exit Select

                Case ImportSettings.VariableField.Column2, ImportSettings.VariableField.ColumnSpan
                    ' The range is two rows tall from the field's row, so both rows are saved and
                    ' restored together.
                    Me.cr(0) = New CellRange(CInt(Me.vType), col - 1, 2, 1)
                    Exit Select
            End Select

            ReDim Me.rangeValue(Me.numofRanges)

        End Sub

        ''' <summary>Writes the field of the variable information into the variable's column.</summary>
        Public Overrides Sub PerformAction(ByVal sender As Object)
            ExportHelpers.WriteVariableField(Me.vType, Me.varIndex, Me.varType)
        End Sub

        ''' <summary>
        ''' Returns False, and so keeps no undo state, when a range is invalid for the sheet or
        ''' exports to an empty string. With handleInsert set, nothing is saved and it returns True.
        ''' </summary>
        Protected Overrides Function SaveUndoState() As Boolean
            If Not Me.handleInsert Then
                Dim num As Integer = Me.numofRanges
                Dim i As Integer = 0
                Do While (i <= num)
                    If Not Me.cr(i) Is Nothing Then
                        If (Me.cr(i).IsValidRange(Me.spreadsheet, False) = False) Then
                            Return False
                        End If
                        ' Each range is exported under its own name: the same table text followed
                        ' by the index, so index 0 ends in 0.
                        Me.rangeValue(i) = SheetExportHelpers.ExportRangeToCsv(Me.spreadsheet, Me.cr(i), StringTable2.GetText(&H12EA09) & CStr(i))
                        If (Me.rangeValue(i) = "") Then
                            Return False
                        End If
                    End If
                    i += 1
                Loop
            End If
            Return True
        End Function

        Public Overrides Function Undo(ByVal sender As Object) As Boolean
            '   Variable Declarations
            Dim r As CellRange
            '    Cycle through the ranges to undo the undo action.
            If Me.cr(0) Is Nothing Then
                Return True
            End If
            ' Makes the first range's top-left cell active, then rebuilds the selection to cover
            ' exactly the saved ranges.
            Me.spreadsheet.SetActiveCell(Me.cr(0).Row, Me.cr(0).Column)
            Me.spreadsheet.Models.Selection.ClearSelection()
            Dim i As Integer = 0
            Do While i <= Me.numofRanges
                r = Me.cr(i)
                Me.spreadsheet.Models.Selection.AddSelection(r.Row, r.Column, r.RowCount, r.ColumnCount)
                i += 1
            Loop
            '   Cycle through and set the ranges to the values saved earlier.
            Dim l As Integer = 0
            Do While l <= Me.numofRanges
                r = Me.cr(l)
                If r.IsValidRange(Me.spreadsheet, False) = True Then
                    ' An empty saved value means nothing was captured, so that range is left
                    ' untouched.
                    If Me.rangeValue(l) <> "" Then
                        SheetExportHelpers.ImportRangeFromCsv(Me.spreadsheet, Me.cr(l), Me.rangeValue(l), False)
                    End If
                Else
                    ' An invalid range stops the restore, and ranges restored before it keep their
                    ' values.
                    Return False
                End If
                l += 1
            Loop
            '   Exit Function
            Return True
        End Function

        Public Overrides Function ToString() As String
            ' Every result is the same prefix text, then the column number, then a suffix chosen
            ' by field kind. Column2 and ColumnHeader2 share one suffix, ColumnSpan and Format2
            ' share another, and unlisted kinds get the default.
            Select Case Me.vType
                Case ImportSettings.VariableField.Column2, ImportSettings.VariableField.ColumnHeader2
                    Return StringTable2.GetText(&H12EA16) & CStr(Me.varIndex) & StringTable2.GetText(&H12EA39)

                Case ImportSettings.VariableField.ColumnSpan, ImportSettings.VariableField.Format2
                    Return StringTable2.GetText(&H12EA16) & CStr(Me.varIndex) & StringTable2.GetText(&H12EA5E)

                Case ImportSettings.VariableField.Header2
                    Return StringTable2.GetText(&H12EA16) & CStr(Me.varIndex) & StringTable2.GetText(&H12EA8F)

                Case ImportSettings.VariableField.Label3
                    Return StringTable2.GetText(&H12EA16) & CStr(Me.varIndex) & StringTable2.GetText(&H12EAAE)

                Case ImportSettings.VariableField.Filter2
                    Return StringTable2.GetText(&H12EA16) & CStr(Me.varIndex) & StringTable2.GetText(&H4030E)

                Case ImportSettings.VariableField.Row2
                    Return StringTable2.GetText(&H12EA16) & CStr(Me.varIndex) & StringTable2.GetText(&H12EAB9)

                Case ImportSettings.VariableField.Footer
                    Return StringTable2.GetText(&H12EA16) & CStr(Me.varIndex) & StringTable2.GetText(&H12EAD4)

                Case Else
                    Return StringTable2.GetText(&H12EA16) & CStr(Me.varIndex) & StringTable2.GetText(&H40C26)
            End Select
        End Function

    End Class
End Namespace
