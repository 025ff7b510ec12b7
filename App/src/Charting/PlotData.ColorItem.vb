Namespace Charting
Partial Module PlotData
    ''' <summary>
    ''' One stored color link record: ten variable numbers, the ten colors (picture numbers) they
    ''' are drawn with, the source of the link and the style number.
    ''' </summary>
    Public Structure ColorItem
        Public VariableNumbers() As Integer
        Public ItemColors() As ColorType
        Public LinkSource As Integer
        Public StyleNumber As Integer
        ''' <summary>The caption shown beside each of the ten colors.</summary>
        Public Labels() As String
    End Structure
End Module
End Namespace
