Option Strict On
Option Explicit On

Imports System.Drawing.Printing
Imports FarPoint.Win.Spread
Imports FarPoint.Win
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.UndoRedo
Imports Charting

Namespace BRAVATRO
    Partial Public NotInheritable Class DataTypeFormatFrm
        Inherits System.Windows.Forms.Form

#Region "Fields"
#End Region

        Private Sub ApplyFormatChange()
            Dim NewVarInfo As New ImportSettings.VarInfoType
            Dim VarInfoChanged As Boolean

            'Get the data type
            If DataTypeRB_General.Checked Then
                NewVarInfo.DataType = ValueModule.DataKind.Ascending2
            ElseIf DataTypeRB_Text.Checked Then
                NewVarInfo.DataType = ValueModule.DataKind.Text2
            ElseIf DataTypeRB_Date.Checked Then
                NewVarInfo.DataType = ValueModule.DataKind.Date2
            End If

            'Set the variable info changed flag if applicable
            If NewVarInfo.DataType <> _varInfo.DataType Then VarInfoChanged = True

            'Get the format
            NewVarInfo.Format = Trim(FormatNewLabel.Text)

            ' A format equal to NotApplicable, in any letter case, is stored as an empty format,
            ' so it matches an empty stored format.
            If UCase(NewVarInfo.Format) = NotApplicable Then NewVarInfo.Format = ""

            'Set the variable information changed flag if applicable
            If NewVarInfo.Format <> _varInfo.Format Then
                VarInfoChanged = True
            End If

            ' An undo action is pushed only when the type or format differs from the stored info,
            ' so a dialog closed without changes adds no undo step.
            If VarInfoChanged Then

                'Create Command to Save New Info on Stack
                Dim VarInfoChangeCommand As New CellRangeUndoAction(ImportSettings.VariableField.ColumnSpan, _columnIndex, NewVarInfo)

                ' Going through the sheet's UndoManager applies the change and records it, so the
                ' user can undo it.
                Charting.AppContext.ChartFormFactory.GetMainForm().ActiveSpread().UndoManager.PerformUndoAction(VarInfoChangeCommand)

            End If 'VarInfoChanged
        End Sub

        Public Sub AddNegativePart(ByRef F As String)

            'Add the negative part of the format to F
            'based on the radio button selection

            'Red with and without Minus Sign supressed
            If FormatNegRB1.Checked Then
            ElseIf FormatNegRB3.Checked Then
                F = F & "" & F & ""
            ElseIf FormatNegRB2.Checked Then
                F = F & "(" & F
            ElseIf FormatNegRB4.Checked Then
                F = F & "" & F & ""
            End If
        End Sub

        Public Sub AddCurrencySym(ByRef F As String)
            Dim CurrSym, Space As String

            CurrSym = CStr(FormatCurrencySymBox.SelectedItem)
            Space = " "
            ' The "None" item drops both the symbol and the space, so the space checkbox then has
            ' no effect.
            If CurrSym = "None" Then
                CurrSym = ""
                Space = ""
            End If

            'Check location selection first
            If FormatCurrencyBeforeRB.Checked Then
                If FormatCurrencySpaceCB.Checked Then
                    ' With "$" and a format of "0.00" this gives "$ 0.00"; placed after, it gives
                    ' "0.00 $".
                    F = CurrSym & Space & F
                Else
                    F = CurrSym & F
                End If
            Else 'LeftAfter
                If FormatCurrencySpaceCB.Checked Then
                    F = F & Space & CurrSym
                Else
                    F = F & CurrSym
                End If
            End If

        End Sub

    End Class
End Namespace
