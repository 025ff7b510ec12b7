Namespace Charting

''' <summary>The program's exit from its File menu.</summary>
Module ExitHelpers

    ''' <summary>Offers to save the data first (the data window's SaveMaybe); unless cancelled, ends the program.</summary>
    Public Sub SaveFileOrPrompt()
        If AppContext.ChartFormFactory.ActiveForm().SaveMaybe() = 0 Then
            FormManager.ExitFrms()
        End If
    End Sub

End Module
End Namespace
