Namespace Charting
Partial Module AxisLayoutModule

    Partial Friend Structure QCPlotType

        ''' <summary>
        ''' Starts the symbol count of a new chart: no extra symbol is in use yet. The three legend
        ''' symbols (in control, out of control, raw data) are set by ApplyDefaults right after.
        ''' </summary>
        Friend Sub ResetSD3Symbols()
            NumSymRefs = 0
        End Sub

    End Structure

End Module
End Namespace
