Namespace Charting
Partial Module LabelHelpers

    ''' <summary>
    ''' The name offered for a new value label list: Labels1, Labels2 ... the first that no list of
    ''' the data window has yet.
    ''' </summary>
    Public Function NextValueLabelName() As String
        Dim number As Integer = AppContext.ChartFormFactory.ActiveForm().WorkbookState.LabelCount + 1
        Do While LabelNameExists(0, "Labels" & CStr(number))
            number += 1
        Loop
        Return "Labels" & CStr(number)
    End Function

End Module
End Namespace
