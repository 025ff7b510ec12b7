Namespace Charting
Partial Module ChartStructures

    ''' <summary>
    ''' Where a bar of a group and subgroup ends, kept for the lines that connect the means: whether
    ''' it was drawn (Loaded), its colour groups (FillGrp 0 cell, 1 group, 2 subgroup), its centre
    ''' X and its top Y(3), in pixels.
    ''' </summary>
    Public Structure Connect0Structure
        Public Loaded As Boolean
        Public FillGrp() As Integer
        Public X As Integer
        Public Y() As Integer
    End Structure

End Module
End Namespace
