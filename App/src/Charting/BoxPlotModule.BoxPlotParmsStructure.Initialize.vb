Imports BRAVATRO.Enums

Namespace Charting
Partial Module BoxPlotModule

    Partial Public Structure BoxPlotParmsStructure
        ''' <summary>
        ''' Box defaults: Tukey fences at 1.5 and 3 times the spread, a box 50% of the group width,
        ''' median line shown; both halves (Side 0 and 1) get whiskers, crossbars, borders, fills
        ''' and mild and severe outlier symbols. The Show flags of the plot kinds are set by the caller.
        ''' </summary>
        Friend Sub Initialize()
            Dim i As Integer
            Version = 0
            ShowBoxPlot = 0
            BoxWidth = 50
            PercentWidth = 50
            FenceType = 0
            MultInnerFence = 1.5
            MultOuterFence = 3.0
            PcntInnerFence = 10
            PcntOuterFence = 5
            Notched = 0
            NumSections = 4
            Jitter = 0
            PercentJitterWidth = 50
            ShowConnectBetween50 = 0
            ShowConnectWithin50 = 0
            ShowConnectBetweenMeans = 0
            ShowConnectWithinMeans = 0
            ShowDotPlot = 0
            ShowMedianExtension = 0
            ShowMedianLine = 1
            ShowMedianSymbol = 0
            SourceMedian = 0
            PercentileType = 0
            Space = 0
            LineRenderer.InitializeLine(_LineDirection.Horizontal, Color.Black, ConnectBetween50)
            LineRenderer.InitializeLine(_LineDirection.Horizontal, Color.Black, ConnectWithin50)
            LineRenderer.InitializeLine(_LineDirection.Horizontal, Color.Black, ConnectBetweenMeans)
            LineRenderer.InitializeLine(_LineDirection.Horizontal, Color.Black, ConnectWithinMeans)
            If Side Is Nothing OrElse Side.Length < 2 Then ReDim Side(1)
            For i = 0 To 1
                With Side(i)
                    .Version = 0
                    .ShowBoxExtensions = 0
                    .ShowBoxFill = 1
                    .ShowBoxBorder = 1
                    .ShowConnectWithin = 0
                    .ShowConnectBetween = 0
                    .ShowCrossbar = 1
                    .ShowMildOutliers = 1
                    .ShowSevereOutliers = 1
                    .ShowWhisker = 1
                    .SourceCrossbar = 0
                    .SourceWhisker = 0
                    .CrossbarTick = 0
                    .CrossbarPct = 50
                    LineRenderer.InitializeLine(_LineDirection.Vertical, Color.Black, .BorderLine)
                    .BoxFill.Initialize(_ObjectNumType.Group, _ObjectFormatSource.Group, Color.White, 0)
                    LineRenderer.InitializeLine(_LineDirection.Horizontal, Color.Black, .ConnectBetween)
                    LineRenderer.InitializeLine(_LineDirection.Horizontal, Color.Black, .ConnectWithin)
                    LineRenderer.InitializeLine(_LineDirection.Horizontal, Color.Black, .Crossbar)
                    LineRenderer.InitializeLine(_LineDirection.Vertical, Color.Black, .Whisker)
                    .OutlierMildSymbols.Initialize(1, _ObjectNumType.One, _ObjectFormatSource.One, 0, Color.White, 100, 1, 140, 80)
                    .OutlierSevereSymbols.Initialize(1, _ObjectNumType.One, _ObjectFormatSource.One, 0, Color.Black, 100, 1, 140, 80)
                End With
            Next i
        End Sub
    End Structure

End Module
End Namespace
