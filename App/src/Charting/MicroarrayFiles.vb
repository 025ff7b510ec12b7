Namespace Charting
''' <summary>The records of a microarray map file and of a list of spot ids mapped onto it.</summary>
Module MicroarrayFiles

    ''' <summary>
    ''' One spot of a map file: its id and values (X); as a row of a spot analysis
    ''' (RegressionModule.ReadSpotFiles), the worksheet row (obsIndex), its data file and the values
    ''' of the selected spots (predictedSums, 1-based).
    ''' </summary>
    Public Structure SpotRecord
        Public Id As String
        Public X() As Double
        Public obsIndex As Integer
        Public FileName As String
        Public predictedSums() As Double
    End Structure

    ''' <summary>A map file: its name and its spots (1-based).</summary>
    Public Structure MAFileType
        Public FileIn As String
        Public NumSpots As Integer
        Public Spot() As SpotRecord
    End Structure

    ''' <summary>
    ''' A named list of spot ids (spotIdTable, 1-based, NumSpots of them) and the map spots it
    ''' was resolved to (idx2, 1-based, numMapped of them).
    ''' </summary>
    Public Structure SpotSet
        Public Name As String
        Public NumSpots As Integer
        Public spotIdTable() As String
        Public numMapped As Integer
        Public idx2() As Integer
    End Structure

End Module
End Namespace
