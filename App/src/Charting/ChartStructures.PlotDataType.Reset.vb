Namespace Charting
Partial Module ChartStructures

    Partial Public Structure PlotDataType

        ''' <summary>
        ''' Clears what a drawing works out for itself before it starts: the data ranges of X, Y and
        ''' Z and whether each axis range has been set. The stored settings stay.
        ''' </summary>
        Friend Sub Reset()
            XMin = 0 : XMax = 0 : YMin = 0 : YMax = 0 : ZMin = 0 : ZMax = 0
            XAxisSet = 0 : YAxisSet = 0 : ZAxisSet = 0
        End Sub

    End Structure

End Module
End Namespace
