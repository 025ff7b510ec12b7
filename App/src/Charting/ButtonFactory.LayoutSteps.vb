Namespace Charting
Partial Module ButtonFactory
    ''' <summary>
    ''' Layout steps that some layout modules call and that no other builder holds under another
    ''' name: the column count of the rows that follow, the height of the lists that follow, a
    ''' spacer gap, and an option (a combo of choices) control.
    ''' </summary>
    Partial Public Structure LayoutState
        ''' <summary>The rows that follow hold count controls side by side: each takes that share of the level's width.</summary>
        Sub SetColumnCount(count As Integer)
            If count > 0 Then DefaultSpacing = LevelSpacing() \ count
        End Sub

        Sub SetListHeight(height As Integer)
            ListHeight = height
        End Sub

        ''' <summary>A blank gap above the controls that follow, the gap a control takes after nothing (10).</summary>
        Sub AddSpacer()
            Position += 10
        End Sub

        ''' <summary>An option: a combo whose choices are secondText, for the setting firstValue.</summary>
        Function BuildOption(text As String, secondText As String, firstValue As Integer, Optional width As Integer = 0, Optional top As Integer = 0, Optional indent As Integer = 0, Optional tag As String = "", Optional height As Integer = 0, Optional level As Integer = 0, Optional sizeHint As Integer = 0) As String
            Return BuildControlCommand(BRAVATRO.Enums._ButtonType.Combo_4, text, secondText, firstValue, 0, tag, width, top, indent, height, level, sizeHint)
        End Function
    End Structure
End Module
End Namespace
