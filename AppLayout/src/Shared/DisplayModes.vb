''' <summary>How the main window shows the procedure catalogue, and the report note calls of the power report.</summary>
Public Module DisplayModes

    Public Enum DisplayMode
        [Default] = 0
    End Enum

    Public Enum DisplayOption
        [Default] = 0
    End Enum

    ''' <summary>Repaints every open window, so they show the settings just loaded.</summary>
    Public Sub Refresh()
        For Each form As Form In Application.OpenForms
            form.Refresh()
        Next
    End Sub

    Public Sub NewSection(ByVal layout As Object)
        ReportWriter.NewParagraph(layout)
    End Sub

    Public Sub WriteText(ByVal text As String, ByVal indent As Integer, ByVal layout As Object)
        ReportWriter.AddLine(text, indent, layout)
    End Sub

End Module
