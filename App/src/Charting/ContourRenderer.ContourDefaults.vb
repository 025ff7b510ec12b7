Namespace Charting
Partial Module ContourRenderer

    Partial Public Structure ContourPlotDataType

        ''' <summary>The page defaults: the arrays LoadFromString writes by index, then the values it sets for an empty record.</summary>
        Friend Sub Initialize()
            ReDim Margin(3), LogScale(3), iGridLine1(1), iGridLine2(1), GroupVars(0)
            LoadFromString("")
        End Sub

    End Structure

    Partial Structure ContourDataLimitsType

        ''' <summary>No data limits yet: every range and point count zero, no axis limited to whole numbers.</summary>
        Friend Sub SetDefaults()
            Version = 0
            NumPoints = 0
            XMin = 0 : XMax = 0 : YMin = 0 : YMax = 0 : ZMin = 0 : ZMax = 0
            XIntsOnly = 0 : YIntsOnly = 0 : ZIntsOnly = 0
        End Sub

    End Structure

End Module
End Namespace
