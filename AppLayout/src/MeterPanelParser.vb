''' <summary>
''' The page loader that LabelLayout.BuildPanelObjects calls for pages 430 to 439. The files hold no
''' control lines for these pages, so the loader gives none: count is 0 and BuildPanelObjects
''' builds no items, as for a page that no loader serves.
''' </summary>
Module MeterPanelParser

    Public Sub ParsePanel(ByRef pageId As Integer, ByRef title As String, ByRef count As Integer, ByRef items() As String, ByRef panel As LabelLayout.PanelState)
        count = 0
    End Sub

End Module
