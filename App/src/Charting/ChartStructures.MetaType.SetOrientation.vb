Namespace Charting
Partial Module ChartStructures

    Partial Structure MetaType

        ''' <summary>
        ''' Sets the sides of a scatter plot's page: X across (index iX = 0 of Min, Max, Slope and
        ''' Intercept, axes 2 top and 3 bottom) and Y up (iY = 1, axes 0 left and 1 right), as the box
        ''' plot lays out a portrait page; the scatter plot keeps these sides in either orientation.
        ''' </summary>
        Friend Sub SetOrientation(ByVal orientation As Integer)
            iX = 0
            iY = 1
            HiHort = 2
            LoHort = 3
            HiVert = 1
            LoVert = 0
            HortDirection = 3
            VertDirection = 5
            Rotated = False
        End Sub

    End Structure

End Module
End Namespace
