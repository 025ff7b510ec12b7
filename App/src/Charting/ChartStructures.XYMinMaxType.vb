Namespace Charting
Partial Module ChartStructures
    ''' <summary>Pixel extent (smallest and largest X and Y) of the points of a drawn line or polygon.</summary>
    Public Structure XYMinMaxType
        Public XMin As Integer
        Public XMax As Integer
        Public YMin As Integer
        Public YMax As Integer
    End Structure
End Module
End Namespace
