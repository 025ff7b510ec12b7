Imports RENLEVO
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports Nevron.Chart.BarChart
Imports Nevron.Chart.Statistics
Imports Nevron.Chart.WinForm
Imports Nevron.Chart
Imports System.Drawing.Drawing2D
Imports Nevron.System

Namespace Charting
Partial Module BoxPlotModule

		Public Sub ScaleBoxExtents(ByRef RMin As Integer, ByRef RMax As Integer, ByRef RZMin As Integer, ByRef RZMax As Integer, ByVal Z As Integer)

			Dim AbsX, AbsY, CenX, CenY, CtOffs, ZOffs, CtrZ As Integer
			Dim Kount As Integer

			AbsX = Math.Abs(RMin - RMax)
			AbsY = Math.Abs(RZMin - RZMax)
			CenX = (RMin + RMax) / 2

			CenY = (RZMin + RZMax) / 2
			CtOffs = AbsX * Z / 100
			ZOffs = AbsY * Z / 100
			Kount = CtOffs / 2
			CtrZ = ZOffs / 2
			RMin = CenX - CtrZ
			RMax = CenX + CtrZ
			RZMin = CenY + CtrZ
			RZMax = CenY - CtrZ


		End Sub

		Public Sub ComputeBarSpan(ByVal Levls As Integer, ByVal I1 As Integer, ByVal I2 As Integer, ByVal L0Seps As Integer, ByVal Crit As Decimal, ByRef Xmin As Integer, ByRef Xmax As Integer)

			If L0Seps <= 1 Then
				Xmin = I1
				Xmax = I2
			Else
				Dim AbsX, AvDist, Spac, Mid As Double
				AbsX = Math.Abs(I1 - I2)
				AvDist = AbsX / 2
				Spac = CDbl(Crit)
				If AvDist - Spac <= 0 Then

					Do Until AbsX - Spac > 0 Or Spac <= 0

						Spac = Spac - 1

					Loop

					If Spac < 0 Then Spac = 0

				End If
				Mid = (I1 + I2) / 2
				AvDist = AvDist - Spac


				If I1 < I2 Then
					Xmin = CType(Mid - AvDist, Integer)
					Xmax = CType(Mid + AvDist, Integer)
					If Xmin < I1 Then Xmin = I1
					If Xmax > I2 Then Xmax = I2
				Else
					Xmax = CType(Mid - AvDist, Integer)
					Xmin = CType(Mid + AvDist, Integer)
					If Xmax < I2 Then
						Xmax = I2
					End If
					If Xmin > I1 Then
						Xmin = I1
					End If
				End If

			End If

		End Sub

		Public Sub ComputeClusterPositions(ByVal I1 As Integer, ByVal I2 As Integer, ByVal RLevel As Integer, ByVal L0Seps As Integer, ByVal BarsPerAxis As Integer, ByVal Spac As Integer,
		 ByVal Space As Integer, ByRef RX1 As Integer, ByRef RX2 As Integer, ByRef RCen As Integer)

			If RLevel = 0 And L0Seps > 1 Then

				Dim X1, X2, AbsX As Double

				AbsX = Math.Abs(I1 - I2)
				Dim TotSpace, BarWid, SlotWid As Double
				TotSpace = AbsX * Space / 100.0
				SlotWid = TotSpace / (L0Seps - 1)
				BarWid = (AbsX - TotSpace) / L0Seps
				Dim MdSlot As Double
				Dim R1, R2 As Integer
				MdSlot = (BarsPerAxis - 1) * BarWid
				If BarsPerAxis > 1 Then MdSlot += (BarsPerAxis - 1) * SlotWid
				If I1 < I2 Then
					R1 = CType((I1 + MdSlot), Integer)
					R2 = CType((I1 + MdSlot + BarWid), Integer)
				Else
					R2 = CType((I2 + MdSlot), Integer)
					R1 = CType((I2 + MdSlot + BarWid), Integer)
				End If
				X1 = (R1 + R2) / 2
				RCen = (R1 + R2) / 2
				X2 = (Math.Abs(R1 - R2) * Spac) / 200
				If I1 < I2 Then
					RX1 = CType(X1 - X2, Integer)
					RX2 = CType(X1 + X2, Integer)
				Else
					RX2 = CType((X1 + X2), Integer)
					RX1 = CType((X1 - X2), Integer)
				End If

			Else
				' Not Level 0 item or not more than 1 Level 0 values; don't reset item border
				Dim X1, X2 As Double
				X1 = (I1 + I2) / 2
				RCen = (I1 + I2) / 2
				X2 = (Math.Abs(I1 - I2) * Spac) / 200
				If I1 < I2 Then
					RX1 = CType(X1 - X2, Integer)
					RX2 = CType(X1 + X2, Integer)
				Else
					RX2 = CType(X1 + X2, Integer)
					RX1 = CType(X1 - X2, Integer)

				End If
			End If

		End Sub

		Public Sub ComputeAxisScale(ByVal Renamed As Integer, ByRef RxAxis As ChartStructures.AxisParmsType, ByVal Rfinp As ChartStructures.SpInParmsType, ByRef Rgr As Graphics, Optional ByVal DoGrp2 As Boolean = False)

			Dim NDx As Integer
			Dim lev1, lev2 As Single
			Dim Low, Hi As Double
			Dim Zpith, Zpitl As Double
			Dim AxPlot As Integer = 0
			Zpith = RxAxis.Ref.DataMaxNice
			Zpitl = RxAxis.Ref.DataMinNice
			RxAxis.Ref.NMajor = 0 : RxAxis.Ref.NMinor = 0

			If (RxAxis.Ref.MaxLine <> -1.7E+308) And (RxAxis.Ref.MaxLine <> ReportSettings.cConstDEFAULTSPLINTERSECT1) Then Zpith = MathHelper.Larger(RxAxis.Ref.DataMaxNice, RxAxis.Ref.MaxLine)
			If (RxAxis.Ref.MaxRefPt <> -1.7E+308) Then Zpith = MathHelper.Larger(Zpith, RxAxis.Ref.MaxRefPt)
			If (RxAxis.Ref.MinLine <> -1.7E+308) And (RxAxis.Ref.MinLine <> ReportSettings.cConstDEFAULTSPLINTERSECT1) Then Zpitl = MathHelper.Smaller(RxAxis.Ref.DataMinNice, RxAxis.Ref.MinLine)
			If (RxAxis.Ref.MinRefPt <> -1.7E+308) Then Zpitl = MathHelper.Smaller(Zpitl, RxAxis.Ref.MinRefPt)
			If (RxAxis.Ref.MajorType = 3) Then
				ListParser.ParseSortedNumbers(RxAxis.Ref.MajorList, RxAxis.Ref.NMajor, RxAxis.Ref.XMajor)
				ListParser.ParseSortedNumbers(RxAxis.Ref.MinorList, RxAxis.Ref.NMinor, RxAxis.Ref.XMinor)
				If (RxAxis.Ref.NMajor > 0) Then
					Zpith = MathHelper.Larger(Zpith, RxAxis.Ref.XMajor(RxAxis.Ref.NMajor))
					Zpitl = MathHelper.Smaller(Zpitl, RxAxis.Ref.XMajor(1))
				End If
				If (RxAxis.Ref.NMinor > 0) Then
					Zpith = MathHelper.Larger(Zpith, RxAxis.Ref.XMinor(RxAxis.Ref.NMinor))
					Zpitl = MathHelper.Smaller(Zpitl, RxAxis.Ref.XMinor(1))
				End If
			End If


			Select Case RxAxis.Scale

				Case AxesScaleType.ScaleTLinear

					'Admin section sets flags for next section

					If DoGrp2 Then
						RxAxis.Ref.NMajor = Rfinp.NumGrp2s
					Else
						RxAxis.Ref.NMajor = Rfinp.NumGrp1s
					End If
					RxAxis.Ref.MajorCount = RxAxis.Ref.NMajor
					RxAxis.Ref.MinorCount = 1

					'Values and references for major ticks

					ReDim RxAxis.Ref.XMajor(RxAxis.Ref.NMajor)
					ReDim RxAxis.Ref.RefValue(RxAxis.Ref.NMajor)
					ReDim RxAxis.Ref.RefLab(RxAxis.Ref.NMajor)
					RxAxis.Ref.LabHeight = 0 : RxAxis.Ref.LabWidth = 0
					Dim I As Integer
					For I = 1 To RxAxis.Ref.NMajor
						RxAxis.Ref.XMajor(I) = I : RxAxis.Ref.RefValue(I) = I
						If DoGrp2 Then RxAxis.Ref.RefLab(I) = Rfinp.Grp2Name(I)
						If Not DoGrp2 Then RxAxis.Ref.RefLab(I) = Rfinp.Grp1Name(I)
						RxAxis.Ref.Label.Text = RxAxis.Ref.RefLab(I)
						Call TextMeasurer.MeasureText(RxAxis.Ref.Label, lev1, lev2, Rgr)
						If RxAxis.Ref.LabWidth < lev1 Then RxAxis.Ref.LabWidth = lev1
						If RxAxis.Ref.LabHeight < lev2 Then RxAxis.Ref.LabHeight = lev2
					Next I

					If RxAxis.Ref.MinPlot = -1.7E+308 Then
						RxAxis.Ref.Minimum = 0.5
					Else
						RxAxis.Ref.Minimum = RxAxis.Ref.MinPlot
						AxPlot = 1
					End If
					If RxAxis.Ref.MaxPlot = -1.7E+308 Then
						RxAxis.Ref.Maximum = RxAxis.Ref.NMajor + 0.5
					Else
						RxAxis.Ref.Maximum = RxAxis.Ref.MaxPlot
						AxPlot += 2
					End If


				Case AxesScaleType.ScaleTLinLin

					'Admin section sets flags for next section

					' Calculations are for linear scale
					If RxAxis.Ref.MinPlot = -1.7E+308 Then
						RxAxis.Ref.Minimum = Zpitl
					Else
						RxAxis.Ref.Minimum = RxAxis.Ref.MinPlot
						AxPlot = 1
					End If
					If RxAxis.Ref.MaxPlot = -1.7E+308 Then
						RxAxis.Ref.Maximum = Zpith
					Else
						RxAxis.Ref.Maximum = RxAxis.Ref.MaxPlot
						AxPlot += 2
					End If

				Case AxesScaleType.ScaleTLinLog

					'Admin section sets flags for next section

					If RxAxis.Ref.MinPlot = -1.7E+308 Then
						RxAxis.Ref.Minimum = Zpitl
					Else
						RxAxis.Ref.Minimum = RxAxis.Ref.MinPlot
						AxPlot = 1
					End If
					If RxAxis.Ref.MaxPlot = -1.7E+308 Then
						RxAxis.Ref.Maximum = Zpith
					Else
						RxAxis.Ref.Maximum = RxAxis.Ref.MaxPlot
						AxPlot += 2
					End If
					'Calculations on Base and Nice

					Dim LogBase As Double
					LogBase = RxAxis.LogBaseId + 2
					If AxPlot > 0 Then
						Select Case AxPlot
							Case 1
								RxAxis.Ref.Maximum = LogBase ^ RxAxis.Ref.Maximum
							Case 2
								RxAxis.Ref.Minimum = LogBase ^ RxAxis.Ref.Minimum
						End Select
						'Prepare for low highs and highlows
						If RxAxis.Ref.Maximum <= 0 Then
							RxAxis.Ref.Maximum = 0
							RxAxis.Ref.Minimum = -3
						Else
							If RxAxis.Ref.Minimum <= 0 Then RxAxis.Ref.Minimum = RxAxis.Ref.Maximum / (LogBase ^ 3)
							Hi = MathHelper.Lgb(RxAxis.Ref.Maximum, LogBase)
							Low = MathHelper.Lgb(RxAxis.Ref.Minimum, LogBase)
							If Low < 0 Then
								NDx = Int(Low)
							ElseIf Low = 0 Then
								NDx = 0
							Else
								NDx = CInt(Int(Low))
							End If
							RxAxis.Ref.Minimum = NDx
							If Hi < 0 Then
								NDx = Fix(Hi)
							ElseIf Hi = 0 Then
								NDx = 0
							Else
								NDx = CInt(Math.Abs(Int(-Hi)))
							End If
							RxAxis.Ref.Maximum = NDx
						End If
					End If
			End Select


			Call PlotCalculations.ExpandAxisRange(RxAxis.Ref.Minimum, RxAxis.Ref.Maximum, AxPlot)

		End Sub

		Public Sub ComputeBoxPlotStatistics(ByVal RbpparmsS As BoxPlotParmsStructure, ByVal Rx() As Double, ByVal SortIndex() As Integer, ByVal Rgrp() As Integer, ByRef Rstats() As ChartStructures.FiveNumberSummaryType, ByRef Rptile As PTileStructure, ByRef Rerrb As ErrorBarStructure)

			Dim LI, U, Qn, LFence, UFence, PipN, Dif, XMean, Dev, SumxSumSqrs, XMax, XMin As Double
			Dim QHi, QHiSevere, QLo, QLoSevere As Double
			Dim SumX() As Double
			Dim N, SegQh, Start, MQ75, MUAdjN, MUAdjI, K, S, Idx As Integer
			Dim Idex() As Integer

			'For each active percentile segment, set its lower boundary to the upper boundary of the next active segment
			If Rptile.ShowPercentilePlot <> 0 Then
				For S = 1 To Rptile.NumSegments
					Qn = 0.0
					If Rptile.Segments(S).Active = 1 Then
						ReDim Rptile.Segments(S).UpperQ(RbpparmsS.NumGroupsActive)
						ReDim Rptile.Segments(S).LowerQ(RbpparmsS.NumGroupsActive)

						For K = S + 1 To Rptile.NumSegments
							If Rptile.Segments(K).Active = 1 Then
								Qn = Rptile.Segments(K).UpperBoundary : Exit For
							End If
						Next K
						Rptile.Segments(S).LowerBoundary = CInt(Qn)
					End If
				Next S
			End If
			N = RbpparmsS.N

			If N < 1 Then Exit Sub

			ReDim Idex(N), SumX(RbpparmsS.NumGroupsActive), Rerrb.Mean(RbpparmsS.NumGroupsActive), Rerrb.SD(RbpparmsS.NumGroupsActive), Rerrb.SE(RbpparmsS.NumGroupsActive), Rerrb.ErrLow(RbpparmsS.NumGroupsActive), Rerrb.ErrHigh(RbpparmsS.NumGroupsActive)

			For S = RbpparmsS.GroupStart To RbpparmsS.NumGroupsActive
				Start = 0 : SumX(S) = 0.0 : Rerrb.Mean(S) = 0.0 : Rerrb.SD(S) = 0.0 : Rerrb.SE(S) = 0.0 : Rerrb.ErrLow(S) = 0.0 : Rerrb.ErrHigh(S) = 0.0
				SumxSumSqrs = 0.0
				XMax = 0.0 : XMin = 0.0
				For K = 1 To N
					If Rgrp(K) = S Then
						Start += 1 : Idx = SortIndex(K) : Idex(Start) = Idx : SumX(S) += Rx(Idx)
						If Start = 1 Then XMin = Rx(Idx)
						XMax = Rx(Idx)
					End If
				Next K
				If Rerrb.ShowErrorBar > 0 Then
					If Start >= 1 Then

						' Calculate error bar limits for error bar, if requested

						ConvertToDec(Rerrb.Multiplier, Qn)
						ConvertToDec(Rerrb.CILevel, LI)
						If LI <= 0 Or LI >= 100 Then LI = 0
						LI = (1 - LI / 100) / 2
						ConvertToDec(Rerrb.PercentileLow, PipN)
						If PipN < 0 Or PipN > 100 Then PipN = 25
						ConvertToDec(Rerrb.PercentileHigh, Dif)
						If Dif < 0 Or Dif > 100 Then Dif = 75
						If PipN > Dif Then MathHelper.Swap(PipN, Dif)

						Select Case Rerrb.CenterType

							Case 0 'Mean
								U = Start : XMean = SumX(S) / U : Rerrb.Mean(S) = XMean : For K = 1 To Start : Dev = Rx(Idex(K)) - XMean : SumxSumSqrs += Dev * Dev : Next K
								If Start >= 2 Then SumxSumSqrs /= U - 1 : Rerrb.SE(S) = System.Math.Sqrt(System.Math.Abs(SumxSumSqrs / U)) : Rerrb.SD(S) = System.Math.Sqrt(System.Math.Abs(SumxSumSqrs))
								Select Case Rerrb.ErrorBarType
									Case 0 'StdDev
										Rerrb.ErrLow(S) = Rerrb.Mean(S) - Rerrb.SD(S) * Qn : Rerrb.ErrHigh(S) = Rerrb.Mean(S) + Rerrb.SD(S) * Qn
									Case 1 'StdErr
										Rerrb.ErrLow(S) = Rerrb.Mean(S) - Rerrb.SE(S) * Qn : Rerrb.ErrHigh(S) = Rerrb.Mean(S) + Rerrb.SE(S) * Qn
									Case 2 'CI
										Rerrb.ErrLow(S) = Rerrb.Mean(S) - Rerrb.SE(S) * MathHelper2.Tinv(1.0 - LI, U - 1) : Rerrb.ErrHigh(S) = Rerrb.Mean(S) + Rerrb.SE(S) * MathHelper2.Tinv(1.0 - LI, U - 1)
									Case 3 'Min-Max
										Rerrb.ErrLow(S) = XMin : Rerrb.ErrHigh(S) = XMax
									Case 4 'Custom Percentile

										Rerrb.ErrLow(S) = Percentiles2.ComputeQuantile(Rstats(S).Percentile, PipN / 100, Start, Rx, Idex) : Rerrb.ErrHigh(S) = Percentiles2.ComputeQuantile(Rstats(S).Percentile, Dif / 100, Start, Rx, Idex)
								End Select
							Case 1 'Median
								Rerrb.Mean(S) = Percentiles2.ComputeQuantile(Rstats(S).Percentile, 0.5, Start, Rx, Idex)
								Select Case Rerrb.ErrorBarTypeMedian
									Case 0 'Min-Max
										Rerrb.ErrLow(S) = XMin : Rerrb.ErrHigh(S) = XMax
									Case 1 'Custom Percentile limits
										Rerrb.ErrLow(S) = Percentiles2.ComputeQuantile(Rstats(S).Percentile, PipN / 100, Start, Rx, Idex) : Rerrb.ErrHigh(S) = Percentiles2.ComputeQuantile(Rstats(S).Percentile, Dif / 100, Start, Rx, Idex)
								End Select
						End Select


					End If
				End If

				' Calculate percentile plot values if requested and store in Rptile.Segments(sg).UpperQ and LowerQ

				If Rptile.ShowPercentilePlot <> 0 Then
					For K = 1 To Rptile.NumSegments
						With Rptile.Segments(K)
							If .Active = 1 Then
								.UpperQ(S) = Percentiles2.ComputeQuantile(Rstats(S).Percentile, .UpperBoundary / 100, Start, Rx, Idex)
								.LowerQ(S) = Percentiles2.ComputeQuantile(Rstats(S).Percentile, .LowerBoundary / 100, Start, Rx, Idex)
							End If
						End With
					Next K
				End If

				'Calculate five number summary and fences

				With Rstats(S)
					.N = Start
					If Start > 0 Then .Mean = SumX(S) / Start Else .Mean = -1.7E+308
					.Q75 = Percentiles2.ComputeQuantile(.Percentile, 0.75, Start, Rx, Idex)
					.Q50 = Percentiles2.ComputeQuantile(.Percentile, 0.5, Start, Rx, Idex)
					.Q25 = Percentiles2.ComputeQuantile(.Percentile, 0.25, Start, Rx, Idex)

					Select Case .FenceType

						Case 0 'For Tukey fences
							Qn = .Q75 - .Q25 : LFence = .Q75 + .InnerFence * Qn : .UpperSevere = .Q75 + .OuterFence * Qn : UFence = .Q25 - .InnerFence * Qn : .LowerSevere = .Q25 - .OuterFence * Qn
							SegQh = MathHelper.Larger(Start / 2, 1.0) : MQ75 = MathHelper.Larger(SegQh / 2, 1.0) : MUAdjN = MathHelper.Larger(SegQh + MQ75 - 2, 1)
							.UpperAdjacent = Rx(Idex(Start))
							For K = MUAdjN To Start - 1
								If K Mod 5000 = 0 Then AppHelpers.Tick()
								If Rx(Idex(K)) <= LFence AndAlso LFence < Rx(Idex(K + 1)) Then .UpperAdjacent = Rx(Idex(K)) : Exit For

							Next K

							If .UpperAdjacent < .Q75 Then .UpperAdjacent = .Q75

							MUAdjI = MathHelper.Smaller(MathHelper.Larger(SegQh - MQ75 + 2, 1), Start)
							.LowerAdjacent = Rx(Idex(1))
							For K = MUAdjI To 2 Step -1
								If Rx(Idex(K)) >= UFence AndAlso UFence > Rx(Idex(K - 1)) Then .LowerAdjacent = Rx(Idex(K)) : Exit For
							Next K
							If .LowerAdjacent > .Q25 Then .LowerAdjacent = .Q25

						Case 1 'Custom percentile fences
							QHi = MathHelper.Smaller(0.75 + .InnerFencePcnt / 100.0, 1.0)
							QHiSevere = MathHelper.Smaller(QHi + .OuterFencePcnt / 100.0, 1.0)
							QLo = MathHelper.Larger(0.25 - .InnerFencePcnt / 100.0, 0.0)
							QLoSevere = MathHelper.Larger(QLo - .OuterFencePcnt / 100.0, 0.0)
							If QHiSevere >= 1 Then .Q95 = XMax Else .Q95 = Percentiles2.ComputeQuantile(.Percentile, QHiSevere, Start, Rx, Idex)
							.Q90 = Percentiles2.ComputeQuantile(.Percentile, QHi, Start, Rx, Idex)
							.Q10 = Percentiles2.ComputeQuantile(.Percentile, QLo, Start, Rx, Idex)
							If QLoSevere <= 0 Then .Q5 = XMin Else .Q5 = Percentiles2.ComputeQuantile(.Percentile, QLoSevere, Start, Rx, Idex)
							.UpperSevere = .Q95 : .UpperAdjacent = .Q90 : .LowerAdjacent = .Q10 : .LowerSevere = .Q5

					End Select
				End With
			Next S

		End Sub

		Public Sub ApplySummaryStatistics(ByVal RbpparmsS As BoxPlotParmsStructure, ByVal RosX() As Double, ByVal RosHigh() As Double, ByVal RosLow() As Double, ByVal Idx() As Integer, ByVal Rgrp() As Integer, ByRef RerrB As ErrorBarStructure, ByRef Rstats() As ChartStructures.FiveNumberSummaryType)
			'====================================================================================================================================================================================================
			' Summary for no raw data; this sub sets up a five number summary from the supplied mean, high and low values
			'====================================================================================================================================================================================================
			Dim K, G, N As Integer

			N = RbpparmsS.N
			If N < 1 Then Exit Sub
			ReDim RerrB.Mean(RbpparmsS.NumGroupsActive), RerrB.ErrLow(RbpparmsS.NumGroupsActive), RerrB.ErrHigh(RbpparmsS.NumGroupsActive)

			'Use the first row of each group
			For G = RbpparmsS.GroupStart To RbpparmsS.NumGroupsActive
				For K = 1 To N
					If Rgrp(K) = G Then

						RerrB.Mean(G) = RosX(Idx(K)) : RerrB.ErrHigh(G) = RosHigh(Idx(K)) : RerrB.ErrLow(G) = RosLow(Idx(K))
						If RerrB.ErrHigh(G) = -1.7E+308 Then RerrB.ErrHigh(G) = RerrB.Mean(G)
						If RerrB.ErrLow(G) = -1.7E+308 Then RerrB.ErrLow(G) = RerrB.Mean(G)
						With Rstats(G)
							.N = 1.0 : .Mean = RerrB.Mean(G) : .Q75 = RerrB.ErrHigh(G) : .Q50 = RerrB.Mean(G) : .Q25 = RerrB.ErrLow(G)

						End With
						Exit For

					End If
				Next K
			Next G

		End Sub

		Public Sub AssignObjectOrder(ByRef RbpSasr As BoxPlotStructure)

			Dim ii As Integer
			Dim j As Integer

			Dim TechIndex() As Integer

			Const NumActiveTechniques As Integer = 6
			Dim ActiveTechnique() As Integer
			Dim ik As Integer

			RbpSasr.NumObjects = 0 : ii = 0 : ReDim RbpSasr.ObjOrder(RbpSasr.NumOrder)

			ReDim ActiveTechnique(6)
			ActiveTechnique(0) = 0

			ActiveTechnique(1) = RbpSasr.Box.ShowBoxPlot
			ActiveTechnique(2) = RbpSasr.Box.ShowDotPlot
			ActiveTechnique(3) = RbpSasr.ErrBar.ShowErrorBar
			ActiveTechnique(4) = RbpSasr.PTile.ShowPercentilePlot
			ActiveTechnique(5) = RbpSasr.Density.ShowDensity
			ActiveTechnique(6) = RbpSasr.HP.Active

			ReDim TechIndex(6)
			TechIndex(0) = 0
			TechIndex(1) = 11
			TechIndex(2) = 13
			TechIndex(3) = 14
			TechIndex(4) = 10
			TechIndex(5) = 12
			TechIndex(6) = 15

			'Set up object order

			For ik = 1 To NumActiveTechniques
				For ii = 0 To RbpSasr.NumOrder
					For j = 1 To NumActiveTechniques
						If ActiveTechnique(j) <> 0 Then
							If RbpSasr.Order(ii) = TechIndex(j) Then
								RbpSasr.NumObjects += 1
								RbpSasr.ObjOrder(RbpSasr.Order(ii)) = RbpSasr.NumObjects
								ActiveTechnique(j) = 0
								Exit For
							End If
						End If
					Next j
				Next ii
			Next ik

		End Sub


	End Module
End Namespace
