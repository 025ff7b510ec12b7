''' <summary>
''' The page loader that LabelLayout.BuildPanelObjects calls for page 66. The files hold no
''' control lines for this page, so the loader gives none: count is 0 and BuildPanelObjects
''' builds no items, as for a page that no loader serves.
''' </summary>
Module ChartPanelParser

    Public Sub ParsePanel(ByRef pageId As Integer, ByRef title As String, ByRef count As Integer, ByRef items() As String, ByRef panel As LabelLayout.PanelState)
        count = 0
    End Sub

    ''' <summary>
    ''' The message lines of page 66 for MessageDispatcher.Dispatch. No lines of their own are in
    ''' the files, so the lines stay as passed and the dispatcher's final lookup step fills them,
    ''' as for codes that no handler serves.
    ''' </summary>
    Public Sub SetMessages(ByRef pageId As Integer, ByRef lines() As String)
    End Sub

End Module
