' Builds the break points that divide a heat map's data range into Plot.NumSteps bins. The sorted
' values are first reduced to distinct values with running counts. The first and last distinct
' values become Plot.X0 and Plot.X100. Plot.Scaling then picks equal-width, quantile or
' logarithmic edges.
#Region " Imports "

Imports System.Math

#End Region

Namespace Charting
Module HeatMapScaling
    Public Sub ComputeBreakPoints(ByRef N As Integer, ByRef Y() As Double, ByRef Plot As HeatMapTypes.HeatMapPlotType)

        Dim Freq() As Integer

        Dim R() As Double

        Dim SD As Double

        Dim I, J As Integer

        ReDim Freq(N)

        ReDim R(N)

        Call RankUtilities.SortValues2(N, Y)

        ' Sorting puts equal values next to each other, so one pass can collapse them into R(1..J)
        ' with counts. For example, Y = 2,2,5 gives R = 2,5 and Freq = 2,1.
        J = 1 : R(J) = Y(J) : Freq(J) = 1
        For I = 2 To N
            If Y(I) = R(J) Then
                Freq(J) += 1
            Else
                J += 1 : Freq(J) = 1 : R(J) = Y(I)
            End If
        Next I

        ' This turns the counts into running totals, so 2,1 becomes 2,3, before they are passed to
        ' the quantile routine.
        For I = 2 To J : Freq(I) += Freq(I - 1) : Next

        Plot.X0 = R(1)
        Plot.X100 = R(J)
        ReDim Plot.X(Plot.NumSteps)

        If Plot.NumSteps > 1 Then
            Select Case Plot.Scaling
                Case 0
                    SD = (Plot.X100 - Plot.X0) / Plot.NumSteps
                    ' Moving the outer edges out by a tiny fraction of a step keeps the minimum
                    ' and maximum inside the end bins despite rounding. With 0 to 10 and five
                    ' steps, the edges are about 0,2,4,6,8,10.
                    Plot.X(0) = Plot.X0 - SD / 10000000
                    For I = 1 To Plot.NumSteps : Plot.X(I) = Plot.X(I - 1) + SD : Next
                    Plot.LMin = Plot.X0
                    Plot.X(Plot.NumSteps) = Plot.X100 + SD / 10000000
                    Plot.LMax = Plot.X(Plot.NumSteps)
                Case 1
                    Plot.X(0) = Plot.X0
                    For I = 1 To Plot.NumSteps
                        ' Pe runs from 1/NumSteps up to 1, for example 0.25, 0.5, 0.75, 1 for four
                        ' steps.
                        Dim Pe As Double = CDbl(I) / CDbl(Plot.NumSteps)
                        Plot.X(I) = Percentiles2.ComputeRankedQuantile(1, Pe, J, R, Freq)
                    Next I
                    SD = (Plot.X100 - Plot.X0) / Plot.NumSteps
                    Plot.LMin = Plot.X0
                    Plot.LMax = Plot.X100
                Case 2
                    ' The log limits must be positive. A maximum that is not positive falls back
                    ' to 1. The minimum is the smallest positive value, or half of LMax if there
                    ' is none.
                    Plot.LMax = 1.0 : If Plot.X100 > 0 Then Plot.LMax = Plot.X100
                    Plot.LMin = Plot.LMax / 2.0
                    For I = 1 To J : If R(I) > 0 Then Plot.LMin = R(I) : Exit For
                    Next I
                    Plot.LMax = Log(Plot.LMax) : Plot.LMin = Log(Plot.LMin)
                    SD = (Plot.LMax - Plot.LMin) / Plot.NumSteps
                    Plot.X(0) = Plot.LMin - SD / 10000000
                    For I = 1 To Plot.NumSteps : Plot.X(I) = Plot.X(I - 1) + SD : Next
                    Plot.X(Plot.NumSteps) = Plot.LMax + SD / 10000000
                    ' The edges are evenly spaced in log space, so after Exp each one is a fixed
                    ' ratio of the previous edge.
                    For I = 0 To Plot.NumSteps : Plot.X(I) = Exp(Plot.X(I)) : Next
            End Select
        Else
            Plot.X(1) = R(J)
        End If

    End Sub
End Module
End Namespace
