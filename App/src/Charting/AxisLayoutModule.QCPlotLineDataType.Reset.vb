Namespace Charting
Partial Module AxisLayoutModule

    Partial Friend Structure QCPlotLineDataType

        ''' <summary>
        ''' Empties the line for numGroups groups (1 to numGroups): each group starts with no points
        ''' and its ranges reset, ready for AddDataPoint.
        ''' </summary>
        Friend Sub Reset(ByVal numGroups As Integer)
            Me.NumGroups = numGroups
            ReDim Groups(numGroups)
            For i As Integer = 0 To numGroups
                Groups(i).ResetToDefaults()
            Next i
        End Sub

    End Structure

End Module
End Namespace
