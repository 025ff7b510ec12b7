Namespace Charting
Partial Module BoxPlotModule

    Partial Public Structure BoxPlotParmsStructure

        ''' <summary>
        ''' The stored box settings and the flags of both sides (Side 0 and 1), in the order ReadPrivate
        ''' reads them; the lines, fills and symbols are written on their own, and the working values
        ''' (counts, ranges) are not written.
        ''' </summary>
        Friend Function Serialize() As String
            Dim D As String = Tolerances.RecordSeparator
            Dim S As String
            S = Version.ToString
            S = S & D & ShowBoxPlot.ToString
            S = S & D & BoxWidth.ToString
            S = S & D & FenceType.ToString
            S = S & D & Jitter.ToString
            S = S & D & PercentJitterWidth.ToString
            S = S & D & PercentWidth.ToString
            S = S & D & MultInnerFence.ToString
            S = S & D & MultOuterFence.ToString
            S = S & D & Notched.ToString
            S = S & D & NumSections.ToString
            S = S & D & PcntInnerFence.ToString
            S = S & D & PcntOuterFence.ToString
            S = S & D & ShowConnectBetween50.ToString
            S = S & D & ShowConnectWithin50.ToString
            S = S & D & ShowConnectBetweenMeans.ToString
            S = S & D & ShowConnectWithinMeans.ToString
            S = S & D & ShowDotPlot.ToString
            S = S & D & ShowMedianExtension.ToString
            S = S & D & ShowMedianLine.ToString
            S = S & D & ShowMedianSymbol.ToString
            S = S & D & SourceMedian.ToString
            S = S & D & PercentileType.ToString
            S = S & D & Space.ToString
            S = S & D & Side(0).ShowBoxExtensions.ToString
            S = S & D & Side(0).ShowBoxFill.ToString
            S = S & D & Side(0).ShowBoxBorder.ToString
            S = S & D & Side(0).ShowConnectWithin.ToString
            S = S & D & Side(0).ShowConnectBetween.ToString
            S = S & D & Side(0).ShowCrossbar.ToString
            S = S & D & Side(0).ShowMildOutliers.ToString
            S = S & D & Side(0).ShowSevereOutliers.ToString
            S = S & D & Side(0).ShowWhisker.ToString
            S = S & D & Side(0).SourceCrossbar.ToString
            S = S & D & Side(0).SourceWhisker.ToString
            S = S & D & Side(0).CrossbarTick.ToString
            S = S & D & Side(0).CrossbarPct.ToString
            S = S & D & Side(1).ShowBoxExtensions.ToString
            S = S & D & Side(1).ShowBoxFill.ToString
            S = S & D & Side(1).ShowBoxBorder.ToString
            S = S & D & Side(1).ShowConnectWithin.ToString
            S = S & D & Side(1).ShowConnectBetween.ToString
            S = S & D & Side(1).ShowCrossbar.ToString
            S = S & D & Side(1).ShowMildOutliers.ToString
            S = S & D & Side(1).ShowSevereOutliers.ToString
            S = S & D & Side(1).ShowWhisker.ToString
            S = S & D & Side(1).SourceCrossbar.ToString
            S = S & D & Side(1).SourceWhisker.ToString
            S = S & D & Side(1).CrossbarTick.ToString
            S = S & D & Side(1).CrossbarPct.ToString
            Return S
        End Function

        ''' <summary>Reads what Serialize wrote; a shorter record leaves the settings as they are.</summary>
        Friend Sub ReadPrivate(ByVal Text As String)
            Dim F() As String = Split(Text, Tolerances.RecordSeparator)
            If F.Length < 50 Then Exit Sub
            If Side Is Nothing OrElse Side.GetUpperBound(0) < 1 Then ReDim Preserve Side(1)
            Dim J As Integer = -1
            J += 1 : Version = CInt(ColorConversion.ToDouble2(F(J)))
            J += 1 : ShowBoxPlot = CInt(ColorConversion.ToDouble2(F(J)))
            J += 1 : BoxWidth = CInt(ColorConversion.ToDouble2(F(J)))
            J += 1 : FenceType = CInt(ColorConversion.ToDouble2(F(J)))
            J += 1 : Jitter = CInt(ColorConversion.ToDouble2(F(J)))
            J += 1 : PercentJitterWidth = CInt(ColorConversion.ToDouble2(F(J)))
            J += 1 : PercentWidth = CInt(ColorConversion.ToDouble2(F(J)))
            J += 1 : MultInnerFence = CDbl(ColorConversion.ToDouble2(F(J)))
            J += 1 : MultOuterFence = CDbl(ColorConversion.ToDouble2(F(J)))
            J += 1 : Notched = CInt(ColorConversion.ToDouble2(F(J)))
            J += 1 : NumSections = CInt(ColorConversion.ToDouble2(F(J)))
            J += 1 : PcntInnerFence = CDbl(ColorConversion.ToDouble2(F(J)))
            J += 1 : PcntOuterFence = CDbl(ColorConversion.ToDouble2(F(J)))
            J += 1 : ShowConnectBetween50 = CInt(ColorConversion.ToDouble2(F(J)))
            J += 1 : ShowConnectWithin50 = CInt(ColorConversion.ToDouble2(F(J)))
            J += 1 : ShowConnectBetweenMeans = CInt(ColorConversion.ToDouble2(F(J)))
            J += 1 : ShowConnectWithinMeans = CInt(ColorConversion.ToDouble2(F(J)))
            J += 1 : ShowDotPlot = CInt(ColorConversion.ToDouble2(F(J)))
            J += 1 : ShowMedianExtension = CInt(ColorConversion.ToDouble2(F(J)))
            J += 1 : ShowMedianLine = CInt(ColorConversion.ToDouble2(F(J)))
            J += 1 : ShowMedianSymbol = CInt(ColorConversion.ToDouble2(F(J)))
            J += 1 : SourceMedian = CInt(ColorConversion.ToDouble2(F(J)))
            J += 1 : PercentileType = CInt(ColorConversion.ToDouble2(F(J)))
            J += 1 : Space = CInt(ColorConversion.ToDouble2(F(J)))
            J += 1 : Side(0).ShowBoxExtensions = CInt(ColorConversion.ToDouble2(F(J)))
            J += 1 : Side(0).ShowBoxFill = CInt(ColorConversion.ToDouble2(F(J)))
            J += 1 : Side(0).ShowBoxBorder = CInt(ColorConversion.ToDouble2(F(J)))
            J += 1 : Side(0).ShowConnectWithin = CInt(ColorConversion.ToDouble2(F(J)))
            J += 1 : Side(0).ShowConnectBetween = CInt(ColorConversion.ToDouble2(F(J)))
            J += 1 : Side(0).ShowCrossbar = CInt(ColorConversion.ToDouble2(F(J)))
            J += 1 : Side(0).ShowMildOutliers = CInt(ColorConversion.ToDouble2(F(J)))
            J += 1 : Side(0).ShowSevereOutliers = CInt(ColorConversion.ToDouble2(F(J)))
            J += 1 : Side(0).ShowWhisker = CInt(ColorConversion.ToDouble2(F(J)))
            J += 1 : Side(0).SourceCrossbar = CInt(ColorConversion.ToDouble2(F(J)))
            J += 1 : Side(0).SourceWhisker = CInt(ColorConversion.ToDouble2(F(J)))
            J += 1 : Side(0).CrossbarTick = CInt(ColorConversion.ToDouble2(F(J)))
            J += 1 : Side(0).CrossbarPct = CInt(ColorConversion.ToDouble2(F(J)))
            J += 1 : Side(1).ShowBoxExtensions = CInt(ColorConversion.ToDouble2(F(J)))
            J += 1 : Side(1).ShowBoxFill = CInt(ColorConversion.ToDouble2(F(J)))
            J += 1 : Side(1).ShowBoxBorder = CInt(ColorConversion.ToDouble2(F(J)))
            J += 1 : Side(1).ShowConnectWithin = CInt(ColorConversion.ToDouble2(F(J)))
            J += 1 : Side(1).ShowConnectBetween = CInt(ColorConversion.ToDouble2(F(J)))
            J += 1 : Side(1).ShowCrossbar = CInt(ColorConversion.ToDouble2(F(J)))
            J += 1 : Side(1).ShowMildOutliers = CInt(ColorConversion.ToDouble2(F(J)))
            J += 1 : Side(1).ShowSevereOutliers = CInt(ColorConversion.ToDouble2(F(J)))
            J += 1 : Side(1).ShowWhisker = CInt(ColorConversion.ToDouble2(F(J)))
            J += 1 : Side(1).SourceCrossbar = CInt(ColorConversion.ToDouble2(F(J)))
            J += 1 : Side(1).SourceWhisker = CInt(ColorConversion.ToDouble2(F(J)))
            J += 1 : Side(1).CrossbarTick = CInt(ColorConversion.ToDouble2(F(J)))
            J += 1 : Side(1).CrossbarPct = CInt(ColorConversion.ToDouble2(F(J)))
        End Sub

    End Structure

End Module
End Namespace
