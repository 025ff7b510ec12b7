Namespace Charting
Partial Module AxisLayoutModule

    Partial Friend Structure QCPlotLineDataType

        ''' <summary>
        ''' Readies a chart line for NumGroups point groups (1 to NumGroups, slot 0 unused), each
        ''' empty with its defaults, as the control-chart procedures do before adding points.
        ''' </summary>
        Friend Sub Initialize(ByVal NumGroups As Integer)
            Me.NumGroups = NumGroups
            ReDim Groups(NumGroups)
            For i As Integer = 0 To NumGroups
                Groups(i).ResetToDefaults()
            Next
        End Sub

    End Structure

End Module
End Namespace
