Imports BRAVATRO.Enums

Namespace Charting
Partial Module ProbPlotConverter

    ''' <summary>
    ''' The distribution a probability plot of the subtype compares with: the subtypes that name one
    ''' (Normal to ChiSquare) their own; the others (many groups, data labels, from a procedure, none) the normal.
    ''' </summary>
    Public Function GetDistributionCode(ByVal subType As _ProbPlotSubType) As _ProbPlotSubType
        Select Case subType
            Case _ProbPlotSubType.Normal To _ProbPlotSubType.ChiSquare
                Return subType
            Case Else
                Return _ProbPlotSubType.Normal
        End Select
    End Function

    ''' <summary>
    ''' Makes and draws a probability plot of the observed values (X of plotData, rows 1 to settings.NumRows):
    ''' settings take the subtype and its distribution (GetDistributionCode), each row's Y becomes the quantile
    ''' of that distribution at the row's plotting position within its group ((i - 0.375) / (n + 0.25) for
    ''' the i-th smallest of n values; n is the group's CG(group).NumObs), and the plot is drawn as a scatter
    ''' plot of observed against expected values (AxisRangeCalculator.DrawScatterMatrix, layout inputText) into
    ''' a new metafile, whose name is added to metafileNames at fileNameCount + 1. The shape parameter
    ''' (settings.PPP.ShapeParm, 1 when not a positive number) is the Weibull and gamma shape and the
    ''' chi-square degrees of freedom.
    ''' </summary>
    Public Sub ExchangeParameters(ByRef settings As ChartStructures.SpInParmsType, ByRef plotData() As ChartStructures.PlotArrayType, ByRef fileNameCount As Integer, ByRef metafileNames() As String, ByVal inputText As String, ByVal subType As Integer, ByRef panel As Object)
        settings.PlotSubType = subType
        settings.PPP.Distribution = CInt(GetDistributionCode(CType(subType, _ProbPlotSubType)))
        Dim shape As Double = 1
        If IsNumeric(settings.PPP.ShapeParm) AndAlso CDbl(settings.PPP.ShapeParm) > 0 Then shape = CDbl(settings.PPP.ShapeParm)

        Dim rows As Integer = Math.Min(settings.NumRows, plotData.GetUpperBound(0))
        Dim done(rows) As Boolean
        If settings.CG Is Nothing Then
            ReDim settings.CG(settings.NumGroups)
        ElseIf settings.CG.GetUpperBound(0) < settings.NumGroups Then
            ReDim Preserve settings.CG(settings.NumGroups)
        End If
        For first As Integer = 1 To rows
            If done(first) Then Continue For
            ' The rows of this row's group, smallest value first.
            Dim members As New List(Of Integer)
            For i As Integer = first To rows
                If Not done(i) AndAlso plotData(i).Group = plotData(first).Group Then
                    done(i) = True
                    If plotData(i).X <> -1.7E+308 Then members.Add(i) Else plotData(i).Y = -1.7E+308
                End If
            Next i
            Dim data() As ChartStructures.PlotArrayType = plotData
            members.Sort(Function(a, b) data(a).X.CompareTo(data(b).X))
            Dim n As Integer = members.Count
            If plotData(first).Group >= 0 And plotData(first).Group <= settings.CG.GetUpperBound(0) Then settings.CG(plotData(first).Group).NumObs = n
            For rank As Integer = 1 To n
                plotData(members(rank - 1)).Y = Quantile(settings.PPP.Distribution, (rank - 0.375) / (n + 0.25), shape)
            Next rank
        Next first

        fileNameCount = fileNameCount + 1
        ReDim Preserve metafileNames(fileNameCount)
        metafileNames(fileNameCount) = FileHelpers.MakeMetaFileName(StringTable2.GetText(146738), StringTable2.GetText(531842))
        settings.MetaFileName = metafileNames(fileNameCount)
        AxisRangeCalculator.DrawScatterMatrix(settings, plotData, inputText)
    End Sub

    ''' <summary>The p quantile of the distribution (a _ProbPlotSubType code) with the shape parameter.</summary>
    Private Function Quantile(ByVal distribution As Integer, ByVal p As Double, ByVal shape As Double) As Double
        Select Case CType(distribution, _ProbPlotSubType)
            Case _ProbPlotSubType.Weibull
                Return MathHelper2.FindQuantileWeibull(p, shape)
            Case _ProbPlotSubType.LogNormal
                Return Math.Exp(MathHelper2.InverseNormal(p))
            Case _ProbPlotSubType.Exponential
                Return -Math.Log(1 - p)
            Case _ProbPlotSubType.Uniform
                Return p
            Case _ProbPlotSubType.HalfNormal
                Return MathHelper2.InverseNormal((1 + p) / 2)
            Case _ProbPlotSubType.Gamma
                Return MathHelper2.InverseChiSquare(p, 2 * shape) / 2
            Case _ProbPlotSubType.ChiSquare
                Return MathHelper2.InverseChiSquare(p, shape)
            Case Else
                Return MathHelper2.InverseNormal(p)
        End Select
    End Function

End Module
End Namespace
