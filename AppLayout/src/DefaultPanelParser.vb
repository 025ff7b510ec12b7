''' <summary>
''' The page loader that LabelLayout.BuildPanelObjects calls for pages 92 to 99, 119 to 123, 151 and 152. The files hold no
''' control lines for these pages, so the loader gives none: count is 0 and BuildPanelObjects
''' builds no items, as for a page that no loader serves.
''' </summary>
Module DefaultPanelParser

    Public Sub ParsePanel(ByRef pageId As Integer, ByRef title As String, ByRef count As Integer, ByRef items() As String, ByRef panel As LabelLayout.PanelState)
        count = 0
    End Sub

End Module
