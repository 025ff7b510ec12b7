Namespace Charting
Partial Module RegressionModule
    ''' <summary>
    ''' Asks only when the block of columnCount entries from firstColumn ends past
    ''' ReportSettings.SortColumnIndex (firstColumn = 5, columnCount = 3 ends at 7). declined is left
    ''' unchanged when nothing is asked.
    ''' </summary>
    Public Sub ConfirmContinue(ByRef firstColumn As Int32, ByRef columnCount As Int32, ByRef declined As Int32)
        Dim mb As Microsoft.VisualBasic.MsgBoxResult
        Dim Msg As String

        Msg = StringTable2.GetText(1020042)
        Msg = Msg + StringTable2.GetText(1020180)
        Msg = Msg + StringTable2.GetText(1020316)
        Msg = Msg + StringTable2.GetText(1020450)
        Msg = Msg + StringTable2.GetText(1020573)
        Msg = Msg + StringTable2.GetText(1020656)
        If firstColumn + columnCount - 1 > ReportSettings.SortColumnIndex Then
            mb = MsgBox(Msg, MsgBoxStyle.YesNo)
            If mb = vbNo Then
                declined = 1
            Else
                declined = 0
            End If
        End If
    End Sub
    Public Sub PromptOnMismatch(ByRef lastRow As Int32, ByRef firstColumn As Int32, ByRef columnCount As Int32, ByRef declined As Int32)
        Dim mb As Microsoft.VisualBasic.MsgBoxResult
        Dim Msg As String

        Msg = StringTable2.GetText(1020767)
        Msg = Msg + StringTable2.GetText(1020858)
        Msg = Msg + StringTable2.GetText(1020949)
        Dim column As Int32
        ' Columns past SortColumnIndex are never checked. At most one question is asked, at the
        ' first column with filled rows, and declined stays unchanged if none has any.
        For column = firstColumn To MathHelper.Min(firstColumn + columnCount - 1, ReportSettings.SortColumnIndex)
            If ExportHelpers.FindLastFilledRow(column, lastRow) > 0 Then
                mb = MsgBox(Msg, MsgBoxStyle.YesNo)
                If mb = vbNo Then
                    declined = 1
                Else
                    declined = 0
                End If
                Exit Sub
            End If
        Next column
    End Sub
End Module
End Namespace
