Namespace Charting
Partial Module ChartHelpers

    ''' <summary>
    ''' The picture of one entry of LoadMenuButtons' menu: the line with arrow type arrowType, drawn as
    ''' CreateSizedArrowIcon draws it, on a picture of the menu's button size (150 by 22).
    ''' </summary>
    Public Sub RenderMenuText(ByVal arrowType As Integer, ByRef image As Image)
        CreateSizedArrowIcon(arrowType, False, 150, 22, image)
    End Sub

End Module
End Namespace
