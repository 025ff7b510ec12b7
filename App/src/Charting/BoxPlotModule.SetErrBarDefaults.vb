Imports BRAVATRO.Enums

Namespace Charting
Partial Module BoxPlotModule

    ''' <summary>
    ''' Error-bar defaults of a box-plot chart, as ChartHelpers.ResetErrorBarDefaults gives the
    ''' scatter plot's: standard deviation about the mean, multiplier 1, 95% CI, the 25th to 75th
    ''' percentiles, with crossbars. One factor formats every part from one base, two factors per group.
    ''' </summary>
    Friend Sub SetErrBarDefaults(ByVal NumFactors As Integer, ByRef ErrBar As ErrorBarStructure)
        Dim iFormat As _ObjectFormatSource = CType(StorageHelper.SelectByFactorCount(NumFactors, 0, 2), _ObjectFormatSource)
        With ErrBar
            .FileVersion = ErrorBarStructure.CurrentVersion
            .Active = 1
            .LineDirection = _LineDirection.Vertical
            .Multiplier = "1"
            .ErrorBarType = 1
            .ErrorBarTypeMedian = 1
            .CenterType = 0
            .CILevel = "95"
            .PercentileLow = "25"
            .PercentileHigh = "75"
            .PercentWidth = 50
            .CrossbarPercentWidth = 100
            .ShowBorder = 1
            .ShowCrossBar = 1
            .ShowErrorBar = 0
            .ShowFill = 1
            .ShowLine = 1
            .ShowSymbol = 1
            .ShowRawSymbol = 0
            .JitterRawData = 0
            .RawDataPercentJitter = 50
            .LineSource = _ParentCustom.Parent
            LineRenderer.InitializeLine(_LineDirection.Vertical, Color.Black, .Border)
            LineRenderer.InitializeLine(_LineDirection.Vertical, iFormat, Color.Black, .Line)
            .Fill.Initialize(_ObjectNumType.Group, iFormat, Color.White, 0)
            .Sym.Initialize(1, _ObjectNumType.Group, iFormat, 0, Color.White, 100, 1, 140, 80)
            .RawSym.Initialize(0, _ObjectNumType.Group, _ObjectFormatSource.Group, 0, Color.White, 100, 1, 140, 80)
        End With
    End Sub

    ''' <summary>Density-trace defaults: 100 points, a symmetric trace half the group's width, filled and bordered.</summary>
    Friend Sub SetDensityDefaults(ByVal NumFactors As Integer, ByRef Density As DensityParmsStructure)
        Dim iFormat As _ObjectFormatSource = CType(StorageHelper.SelectByFactorCount(NumFactors, 0, 2), _ObjectFormatSource)
        With Density
            .Version = 0
            .Active = 1
            .NumCalcPoints = 100
            .IntWidthMethod = 0
            .IntWidthPctRange = 10
            .SmoothMethod = 0
            .Shape = 0
            .PercentWidth = 50
            .ShowDensity = 0
            .ShowFill = 1
            .ShowBorder = 1
            LineRenderer.InitializeLine(_LineDirection.Vertical, Color.Black, .Border)
            .Fill.Initialize(_ObjectNumType.Group, iFormat, Color.White, 0)
        End With
    End Sub

    ''' <summary>High-density plot defaults: off, at most 50 distinct values, bars filled per group.</summary>
    Friend Sub SetHpDefaults(ByVal NumFactors As Integer, ByRef HP As HistoParmsType)
        Dim iFormat As _ObjectFormatSource = CType(StorageHelper.SelectByFactorCount(NumFactors, 0, 2), _ObjectFormatSource)
        HP.Version = 0
        HP.Active = 0
        HP.MaxUniques = 50
        HP.Histo.FillG.Initialize(_ObjectNumType.Group, iFormat, Color.White, 0)
    End Sub

End Module
End Namespace
