Namespace Charting

    Partial Friend NotInheritable Class DemingReportWriter

        ''' <summary>The residuals of a group that a residual plot or column shows.</summary>
        Friend Enum GroupEntry
            WeightedResid = 1
            YResid = 2
            RawYResid = 3
            XResid = 4
        End Enum

        ''' <summary>What the horizontal axis of a residual plot shows: fitted, data or their average.</summary>
        Friend Enum PlotAxisKind
            YHat = 1
            XHat = 2
            AverageHat = 3
            YData = 4
            XData = 5
            AverageData = 6
        End Enum

    End Class

End Namespace
