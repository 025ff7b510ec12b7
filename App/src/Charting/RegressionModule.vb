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
    Public Sub PromptOnMismatch(ByRef Yes As Int32, ByRef Mi_Le As Int32, ByRef Ei_Ge As Int32, ByRef No As Int32)
        Dim mb As Microsoft.VisualBasic.MsgBoxResult
        Dim Msg As String

        Msg = StringTable2.GetText(1020767)
        Msg = Msg + StringTable2.GetText(1020858)
        Msg = Msg + StringTable2.GetText(1020949)
        Dim Ei As Int32
        ' Columns past SortColumnIndex are never checked. At most one question is asked, at the
        ' first column with filled rows, and No stays unchanged if none has any.
        For Ei = Mi_Le To MathHelper.Min(Mi_Le + Ei_Ge - 1, ReportSettings.SortColumnIndex)
            If ExportHelpers.FindLastFilledRow(Ei, Yes) > 0 Then
                mb = MsgBox(Msg, MsgBoxStyle.YesNo)
                If mb = vbNo Then
                    No = 1
                Else
                    No = 0
                End If
                Exit Sub
            End If
        Next Ei
    End Sub
End Module
End Namespace
