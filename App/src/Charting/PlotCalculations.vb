' Prepares numbers for charts: it collects scatter-plot rows, widens or rounds axis ranges, finds
' log-decade bounds and tick sizes, builds numeric format strings, smooths data with LOESS and
' running trimmed means, and fits cubic-spline and least-squares polynomial curves. Point arrays
' are read from index 1, and the value -1.7E+308 marks a missing input or a point that could not
' be computed. BuildLoessIntervals calls ComputeLoessValue, which calls FitWeightedLine;
' SmoothData calls RunningMeanSmooth; SolveSplineSystem uses ComputeSplineCoefficients for end
' slopes; FitSplineKnots calls InterpolateCubicSegment; ComputeAxisScale falls back to
' ComputeAxisRange, which uses NiceTickInterval. Routines that take an errorCode argument report
' failure through it instead of raising exceptions.
Imports Microsoft.VisualBasic.CompilerServices

Namespace Charting
	Partial Module PlotCalculations
		''' <summary>
		''' Copies the chart settings from makeInfo and varInfo into one parameter block. It then
		''' keeps only the rows where both x and y are present, packing them into plotArray, and
		''' passes the block and array to ChartHelpers.ShowScatterPlot. If makeInfo.NumRows is below
		''' 1, it returns before building anything.
		''' </summary>
		Public Sub BuildScatterPlotInput(ByRef makeInfo As PlotData.ScatPlotMakeType, ByRef plotNumber As Integer, ByRef outputNames As String(), ByRef varInfo As PlotData.VariableInfo, ByRef editInteractive As Integer, ByRef xValues As Object(), ByRef yValues As Object(), ByRef radiusValues As Double(), ByRef groupValues As Integer(), ByRef textValues As String(), ByRef xLabel As String, ByRef yLabel As String, ByRef groupLabel As String, ByRef groupNames As String(), ByRef plotPanel As BRAVATRO.PanelFrm)
			If makeInfo.NumRows < 1 Then Return

			Dim validCount As Integer
			Dim radiusValue As Object
			Dim plotParms As ChartStructures.SpInParmsType ' Input parameters for plots
			With plotParms
				.Formtype = BRAVATRO.Enums._FormType.ScatPlotFrm1
				.EditInteractive = editInteractive
				.Overlay = 0
				.NumGroups = makeInfo.NumGroups
				.NumRows = makeInfo.NumRows
				' These flags are set only when a radius variable is active, but the assignment
				' from varInfo.ShowRadiusPct further down overwrites ShowRadiusPct in every case.
				If makeInfo.RadiusActive Then
					.RadiusVar = 1
					.ShowRadiusPct = 1
				End If
				' GroupName is filled from index 1, so groupNames must hold entries 1 through
				' NumGroups.
				ReDim .GroupName(.NumGroups)
				For groupIndex As Integer = 1 To makeInfo.NumGroups
					.GroupName(groupIndex) = groupNames(groupIndex)
				Next
				.Labels.X = xLabel
				.Labels.Y = yLabel
				.Labels.Z = makeInfo.ZLab
				.Labels.G = groupLabel
				' The title is the Y label, then a string-table separator, then the X label. The
				' same text is reused below as OutMsg.
				.Labels.T = .Labels.Y & StringTable2.GetText(531230) & .Labels.X
				.Labels.T1 = ""
				.Labels.T2 = makeInfo.Title2
				.Labels.S = makeInfo.SLab
				.Labels.M = makeInfo.MLab
				.Labels.YVar = .Labels.Y
				.Labels.XVar = .Labels.X
				.Labels.XVarDataType = ExportHelpers.GetVarType(makeInfo.XVarNo)
				.Labels.YVarDataType = ExportHelpers.GetVarType(makeInfo.YVarNo)
				.DataLabelVar = 0
				.OutMsg = .Labels.T
				.PlotSubType = varInfo.PlotSubType
				.ShowRadiusPct = varInfo.ShowRadiusPct
				.ShowAlpha = varInfo.ShowAlpha
				.ShowNoInt = varInfo.ShowNoInt
			End With

			Dim plotArray() As ChartStructures.PlotArrayType
			' The array is sized for every input row, because validCount can never exceed NumRows.
			' Only slots 1 through validCount are filled.
			ReDim plotArray(plotParms.NumRows)
			validCount = 0
			For rowIndex As Integer = 1 To plotParms.NumRows
				Dim xMissing As Integer = 0
				Dim yMissing As Integer = 0
				' A y value counts as missing when it is an empty string or the -1.7E+308
				' sentinel. The x check below follows the same rule.
				If VarType(yValues(rowIndex)) = VariantType.String Then
					If Len(yValues(rowIndex)) = 0 Then yMissing = 1
				ElseIf yValues(rowIndex) = -1.7E+308 Then
					yMissing = 1
				End If
				If VarType(xValues(rowIndex)) = VariantType.String Then
					If Len(xValues(rowIndex)) = 0 Then xMissing = 1
				ElseIf xValues(rowIndex) = -1.7E+308 Then
					xMissing = 1
				End If
				' Valid rows are packed with no gaps while keeping their original row numbers as
				' the default text. For example, if row 2 of 4 is missing, plotArray(1..3) hold
				' rows 1, 3 and 4, labelled "1", "3" and "4".
				If yMissing = 0 AndAlso xMissing = 0 Then
					validCount = validCount + 1
					With plotArray(validCount)
						.X = xValues(rowIndex)
						.Y = yValues(rowIndex)
						.Group = 1
						' GroupsActive is compared with -1, which is the integer value of True in
						' Visual Basic. Any other value puts every row in group 1.
						If makeInfo.GroupsActive = -1 Then
							.Group = groupValues(rowIndex)
						Else
							.Group = 1
						End If
						If makeInfo.RadiusActive Then
							radiusValue = radiusValues(rowIndex)
							.Z = radiusValue
						End If
						If makeInfo.RowLabelsActive Then
							.Text = textValues(rowIndex)
						Else
							.Text = rowIndex.ToString
						End If
						.W = 1.0#
						.F = 1.0#
					End With
				End If
			Next rowIndex
			' NumRows is reduced to the packed count before the hand-off, so the plot sees only
			' valid rows. When every row is missing, nothing is shown.
			If validCount > 0 Then
				plotParms.NumRows = validCount
				ChartHelpers.ShowScatterPlot(plotParms, plotArray, plotNumber, outputNames, varInfo.Options(0), plotPanel)
			End If
		End Sub

		''' <summary>
		''' Repairs an axis whose low end is not below its high end, according to expandMode. Modes
		''' 1 and 2 move only the high end or only the low end. Mode 3 swaps a reversed pair and
		''' treats equal ends like mode 1. Any other mode swaps a reversed pair and turns equal ends
		''' into a band one unit wide.
		''' </summary>
		Public Sub ExpandAxisRange(ByRef lowValue As Double, ByRef highValue As Double, expandMode As Integer)
			' A, B must be > -1.7E+308
			Select Case expandMode
				Case 1
					' Example: low 3 and high 3 give high 6, and low -3 and high -5 give high 0.
					' When low is zero, high comes from MathHelper.Larger of 1 and the absolute
					' value of high.
					Select Case lowValue >= highValue
						Case True
							Select Case lowValue = 0.0#
								Case True
									highValue = MathHelper.Larger(1.0#, Math.Abs(highValue))
								Case False
									highValue = lowValue + Math.Abs(lowValue)
							End Select
						Case False
					End Select

				Case 2
					' This mirrors mode 1 on the low end. For example, high 4 and low 9 give low
					' 0, because 4 minus 4 is 0. A zero high end takes MathHelper.ScaleValueLow of
					' -1 and the negated absolute value of high.
					Select Case highValue <= lowValue
						Case True
							Select Case highValue = 0.0#
								Case True
									lowValue = MathHelper.ScaleValueLow(-1.0#, -Math.Abs(highValue))
								Case False
									lowValue = highValue - Math.Abs(highValue)
							End Select
						Case False
					End Select

				Case 3
					' Unlike modes 1 and 2, a strictly reversed pair is swapped here and not
					' expanded. Only exactly equal ends are widened.
					Select Case lowValue > highValue
						Case True
							MathHelper.Swap(lowValue, highValue)
						Case Else
							If lowValue = highValue Then
								Select Case lowValue = 0.0#
									Case True
										highValue = MathHelper.Larger(1.0#, Math.Abs(highValue))
									Case False
										highValue = lowValue + Math.Abs(lowValue)
								End Select
							End If
					End Select

				Case Else
					' Changes the axis when all values are equal.  12/16/04
					Select Case lowValue > highValue
						Case True
							MathHelper.Swap(lowValue, highValue)
						Case Else
							If lowValue = highValue Then
								lowValue = lowValue - 0.5
								highValue = lowValue + 1.0#
							End If
					End Select
			End Select
		End Sub

		''' <summary>
		''' Evaluates the cubic that matches leftY and leftSlope at leftX, and rightY and rightSlope
		''' at rightX. It writes the value and the slope for pointCount points, starting at
		''' startIndex in xValues. outsideCounts(1) and outsideCounts(2) count the points lying
		''' before and beyond the interval. errorCode is -1 when there are no points, -2 when the
		''' interval has zero width, and 0 otherwise.
		''' </summary>
		Public Sub InterpolateCubicSegment(ByRef leftX As Double, ByRef rightX As Double, ByRef leftY As Double, ByRef rightY As Double, ByRef leftSlope As Double, ByRef rightSlope As Double, ByRef pointCount As Integer, ByRef startIndex As Integer, ByRef xValues As Double(), ByRef yValues As Double(), ByRef slopes As Double(), ByRef outsideCounts() As Integer, ByRef errorCode As Integer)
			Dim offset As Double

			If pointCount < 1 Then
				errorCode = -1
				Return
			End If

			Dim width As Double = rightX - leftX ' Fix division by zero  3/27/04
			If width = 0 Then
				errorCode = -2
				Return
			End If

			errorCode = 0
			outsideCounts(1) = 0
			outsideCounts(2) = 0
			Dim highLimit As Double
			Dim lowLimit As Double
			' With these limits the outside test works even when rightX is less than leftX.
			' Offsets are then compared against the range from width to 0, instead of 0 to width.
			If width < 0.0# Then
				lowLimit = width
			Else
				lowLimit = 0.0#
			End If

			If width > 0.0# Then
				highLimit = width
			Else
				highLimit = 0.0#
			End If

			' The cubic is written in powers of the offset from leftX, with coefficients
			' leftSlope, quadTerm and cubicTerm. Example: an interval from 0 to 2, with y going
			' from 0 to 4 and slopes 0 and 4, gives secant 2, leftDiff -1, rightDiff 1, quadTerm 1
			' and cubicTerm 0. That is y = t squared, so at x = 1 the value is 1 and the slope is
			' 2.
			Dim secant As Double = (rightY - leftY) / width

			Dim leftDiff As Double = (leftSlope - secant) / width

			Dim rightDiff As Double = (rightSlope - secant) / width

			Dim quadTerm As Double = -(leftDiff + leftDiff + rightDiff)

			Dim quadSlope As Double = quadTerm + quadTerm
			Dim cubicTerm As Double = (leftDiff + rightDiff) / width

			Dim cubicSlope As Double = cubicTerm + cubicTerm + cubicTerm

			' Both the value and the slope are computed by nested multiplication. The outside
			' counts are informational only: points outside the interval are still evaluated by
			' extrapolation.
			For pointIndex As Integer = startIndex To pointCount + startIndex - 1
				offset = xValues(pointIndex) - leftX
				yValues(pointIndex) = leftY + offset * (leftSlope + offset * (quadTerm + offset * cubicTerm))
				slopes(pointIndex) = leftSlope + offset * (quadSlope + offset * cubicSlope)
				If offset < lowLimit Then outsideCounts(1) = outsideCounts(1) + 1
				If offset > highLimit Then outsideCounts(2) = outsideCounts(2) + 1
			Next pointIndex
		End Sub

		''' <summary>
		''' Fits a weighted line or quadratic to the loess.Q entries taken first from sortIndex, the
		''' distance ordering around loess.X. Weights start from distance and may be refined by
		''' loess.NumIters robustness passes, and the fit is evaluated at loess.X. It returns
		''' -1.7E+308 when N is below 3, when Q is below 1, or when loess.X does not lie within the
		''' range of xValues.
		''' </summary>
		Public Function ComputeLoessValue(ByRef loess As RulerReport2.LoessType, ByRef xValues As Double(), ByRef yValues As Double()) As Double
			' Returns the locally weighted regression value at loess.X.
			Dim intercept As Double
			Dim slope As Double
			Dim quadratic As Double
			Dim sortIndex() As Integer = Nothing
			Dim residualIndex() As Integer = Nothing

			' When loess.N is zero or negative, none of the branches assigns the result, so the
			' function returns 0 and not the sentinel.
			If loess.N > 0 Then
				Dim distances() As Double
				ReDim distances(loess.N)
				Dim maxDistance As Double
				Dim minDistance As Double
				Dim xValue As Double
				Dim weight As Double
				Dim robustScale As Double
				Dim robustWeight As Double
				Dim weights() As Double
				Dim residuals() As Double
				ReDim weights(loess.Q)
				ReDim residuals(loess.Q)
				If loess.N < 3 Or loess.Q < 1 Then
					ComputeLoessValue = -1.7E+308
				Else
					Dim foundBelow As Integer = 0
					Dim foundAbove As Integer = 0
					' foundBelow and foundAbove show whether some data point lies at or below
					' loess.X and some point lies at or above it. Both are needed, so the function
					' interpolates and never extrapolates beyond the data.
					For pointIndex As Integer = 1 To loess.N
						distances(pointIndex) = System.Math.Abs(loess.X - xValues(pointIndex))
						If loess.X >= xValues(pointIndex) Then foundBelow = 1
						If loess.X <= xValues(pointIndex) Then foundAbove = 1
					Next
					If foundBelow = 0 Or foundAbove = 0 Then
						ComputeLoessValue = -1.7E+308
					Else
						' maxDistance is the distance of the loess.Q-th entry in sortIndex, and it
						' sets the neighbourhood radius used to scale the weights.
						RankUtilities.SortIndices2(loess.N, distances, sortIndex)
						maxDistance = distances(sortIndex(loess.Q))
						minDistance = distances(sortIndex(1))

						For pointIndex As Integer = 1 To loess.Q
							' When every neighbour is equally far, or the radius is zero, the
							' tricube formula would divide by zero or give all-zero weights. Equal
							' weights are used instead.
							If maxDistance = 0.0# Or maxDistance = minDistance Then
								' To fix the division by zero problem in LOWESS  3/21/2007
								weight = 1.0#  ' 4/23/01
							Else
								' This is the tricube weight, the cube of one minus the cubed
								' scaled distance. Example: a point at half the radius gets (1 -
								' 0.125) cubed, about 0.67, and a point at the radius gets 0.
								weight = distances(sortIndex(pointIndex)) / maxDistance
								weight = 1.0# - weight * weight * weight
								weight = weight * weight * weight
							End If
							weights(pointIndex) = weight
						Next
						FitWeightedLine(loess.Q, loess.P, xValues, yValues, weights, sortIndex, intercept, slope, quadratic)
						If loess.NumIters > 0 Then
							For iteration As Integer = 1 To loess.NumIters
								' Residuals are stored by position 1 to Q, the same order as
								' weights. So the robustness factor at a position applies to the
								' same data point.
								ReDim residuals(loess.Q)
								For pointIndex As Integer = 1 To loess.Q
									Dim dataIndex As Integer = sortIndex(pointIndex)
									xValue = xValues(dataIndex)
									If quadratic <> 0 Then
										residuals(pointIndex) = System.Math.Abs(yValues(dataIndex) - intercept - slope * xValue - quadratic * xValue * xValue)
									Else
										residuals(pointIndex) = System.Math.Abs(yValues(dataIndex) - intercept - slope * xValue)
									End If
								Next
								RankUtilities.SortIndices2(loess.Q, residuals, residualIndex)
								' The scale is six times the residual at the middle rank. CInt
								' rounds halves to the nearest even number, so Q = 4 uses rank 2
								' and Q = 6 uses rank 4.
								robustScale = residuals(residualIndex(CInt((loess.Q + 1) / 2))) * 6.0#
								If robustScale > 0.0# Then
									For pointIndex As Integer = 1 To loess.Q
										' This is a bisquare factor. Example: residual 0.3 with
										' scale 1.2 gives u = 0.25 and a factor of (1 - 0.0625)
										' squared, about 0.88. Residuals at or beyond the scale
										' get weight 0. The factors multiply into weights
										' cumulatively, because weights are not reset between
										' iterations.
										robustWeight = residuals(pointIndex) / robustScale
										If robustWeight < 1.0# Then
											robustWeight = 1.0# - robustWeight * robustWeight
											robustWeight = robustWeight * robustWeight
										Else
											robustWeight = 0.0#
										End If
										weights(pointIndex) = weights(pointIndex) * robustWeight
									Next
								End If
								FitWeightedLine(loess.Q, loess.P, xValues, yValues, weights, sortIndex, intercept, slope, quadratic)
							Next
						End If
						' FitWeightedLine sets quadratic to 0 for a linear fit, so the squared
						' term is added only when the fit produced one.
						If quadratic <> 0.0# Then
							ComputeLoessValue = intercept + slope * loess.X + quadratic * loess.X * loess.X
						Else
							ComputeLoessValue = intercept + slope * loess.X
						End If
					End If
				End If
			End If
		End Function

		''' <summary>
		''' Solves a weighted least-squares fit of a line, or of a quadratic when degree is 2, using
		''' the first pointCount entries of sortIndex. Data values are taken through sortIndex,
		''' while weights are read by position. Each degenerate case falls back to a simpler fit,
		''' down to the weighted mean of y, and all three outputs are 0 when the total weight is
		''' negligible.
		''' </summary>
		Public Sub FitWeightedLine(ByRef pointCount As Integer, ByRef degree As Integer, ByRef xValues As Double(), ByRef yValues As Double(), ByRef weights As Double(), ByRef sortIndex As Integer(), ByRef intercept As Double, ByRef slope As Double, ByRef quadratic As Double)
			Dim tolerance As Double = ReportSettings.Tolerance
			' The tolerance from ReportSettings is floored at 1e-20, so the comparisons below
			' never use zero or a negative threshold.
			If tolerance < 1.0E-20 Then tolerance = 1.0E-20

			Dim determinant As Double
			Dim dataIndex As Integer
			Dim weightSum As Double
			Dim weight As Double
			Dim weightedX As Double
			Dim xTerm As Double
			Dim yTerm As Double
			Dim quadTerm As Double
			Dim meanX As Double
			Dim meanXX As Double
			Dim meanY As Double
			Dim sumXX As Double
			Dim sumXQ As Double
			Dim sumQQ As Double
			Dim sumXY As Double
			Dim sumQY As Double

			Select Case degree
				Case 2 ' Quadratic fit
					meanX = 0.0#
					meanXX = 0.0#
					meanY = 0.0#
					weightSum = 0.0#

					For pointIndex As Integer = 1 To pointCount
						dataIndex = sortIndex(pointIndex)
						weight = weights(pointIndex)
						xTerm = xValues(dataIndex)
						yTerm = yValues(dataIndex)
						weightedX = weight * xTerm
						meanX = meanX + weightedX
						meanXX = meanXX + weightedX * xTerm
						meanY = meanY + weight * yTerm
						weightSum = weightSum + weight
					Next

					' The sums are centred on the weighted means of x, x squared and y. This keeps
					' the 2 by 2 system better conditioned than solving on raw powers would.
					If weightSum > tolerance Then
						meanY = meanY / weightSum
						meanX = meanX / weightSum
						meanXX = meanXX / weightSum
						sumXX = 0.0#
						sumXQ = 0.0#
						sumQQ = 0.0#
						sumXY = 0.0#
						sumQY = 0.0#

						For pointIndex As Integer = 1 To pointCount
							dataIndex = sortIndex(pointIndex)
							weight = weights(pointIndex)
							xTerm = xValues(dataIndex) - meanX
							quadTerm = xValues(dataIndex) * xValues(dataIndex) - meanXX
							yTerm = yValues(dataIndex) - meanY
							sumXX = sumXX + weight * xTerm * xTerm
							sumXQ = sumXQ + weight * xTerm * quadTerm
							sumQQ = sumQQ + weight * quadTerm * quadTerm
							sumXY = sumXY + weight * xTerm * yTerm
							sumQY = sumQY + weight * quadTerm * yTerm
						Next

						' Cramer's rule solves the centred 2 by 2 normal equations. The intercept
						' then follows from the means, because the fitted curve passes through the
						' weighted mean point.
						determinant = sumXX * sumQQ - sumXQ * sumXQ
						If determinant > tolerance Then
							slope = (sumQQ * sumXY - sumXQ * sumQY) / determinant
							quadratic = (sumXX * sumQY - sumXQ * sumXY) / determinant
							intercept = meanY - slope * meanX - quadratic * meanXX
						ElseIf sumXX > tolerance Then
							quadratic = 0.0#
							If Math.Abs(sumXX) > tolerance Then
								slope = sumXY / sumXX
								intercept = meanY - slope * meanX
							Else
								intercept = meanY
								slope = 0.0#
							End If
						Else
							intercept = meanY
							slope = 0.0#
							quadratic = 0.0#
						End If
					Else
						' Zero or negligible total weight leaves nothing to fit, for example when
						' every robustness factor became 0.
						intercept = 0.0#
						slope = 0.0#
						quadratic = 0.0#
					End If

				Case Else ' Linear fit

					quadratic = 0.0#
					meanX = 0.0#
					meanY = 0.0#
					weightSum = 0.0#
					' Example with equal weights and the points (0,1), (1,3) and (2,5): mean x is
					' 1, mean y is 3, sumXX is 2 and sumXY is 4. That gives slope 2 and intercept
					' 1.
					For pointIndex As Integer = 1 To pointCount
						dataIndex = sortIndex(pointIndex)
						weight = weights(pointIndex)
						xTerm = xValues(dataIndex)
						yTerm = yValues(dataIndex)
						meanX = meanX + weight * xTerm
						meanY = meanY + weight * yTerm
						weightSum = weightSum + weight
					Next

					If weightSum > tolerance Then
						meanY = meanY / weightSum
						meanX = meanX / weightSum
						sumXX = 0.0#
						sumXY = 0.0#
						For pointIndex As Integer = 1 To pointCount
							dataIndex = sortIndex(pointIndex)
							weight = weights(pointIndex)
							xTerm = xValues(dataIndex) - meanX
							yTerm = yValues(dataIndex) - meanY
							weightedX = weight * xTerm
							sumXX = sumXX + weightedX * xTerm
							sumXY = sumXY + weightedX * yTerm
						Next
						' When all weighted x values coincide, the slope is undefined, so a flat
						' line at the mean of y is returned.
						If sumXX > tolerance Then
							slope = sumXY / sumXX
							intercept = meanY - slope * meanX
						Else
							intercept = meanY
							slope = 0.0#
						End If
					Else
						intercept = 0.0#
						slope = 0.0#
					End If
			End Select
		End Sub

		''' <summary>
		''' Chooses the neighbourhood size from loess.Frac and evaluates ComputeLoessValue at
		''' loess.NumIntervals evenly spaced x positions from XMin to XMax. It returns the
		''' successful evaluations packed at the start of curveX and curveY, and it pads the
		''' remaining slots with the last good point. errorCode is always 0.
		''' </summary>
		Public Sub BuildLoessIntervals(loess As RulerReport2.LoessType, xValues As Double(), yValues As Double(), ByRef curveX As Double(), ByRef curveY As Double(), ByRef errorCode As Integer)
			' Example: Frac 0.3 with N = 20 gives Int(6) + 1 = 7 neighbours. The result is kept
			' between 3 and N, so an N below 3 leaves Q = N, and ComputeLoessValue then rejects
			' every position.
			loess.Q = CInt(Int(loess.Frac * loess.N) + 1.0#)
			If loess.Q < 3 Then loess.Q = 3
			If loess.Q > loess.N Then loess.Q = loess.N

			errorCode = 0
			' At least two positions are needed so that the step below never divides by zero.
			If loess.NumIntervals < 2 Then loess.NumIntervals = 2
			ReDim curveX(loess.NumIntervals)
			ReDim curveY(loess.NumIntervals)
			If loess.NumIntervals < 2 Then loess.NumIntervals = 2

			Dim xMax As Double = loess.XMax
			Dim xMin As Double = loess.XMin

			Dim stepSize As Double = (xMax - xMin) / (loess.NumIntervals - 1)
			Dim pointCount As Integer = 0
			' The first and last positions are set exactly to XMin and XMax. Positions in between
			' add stepSize to the previous one, so rounding cannot move the final point.
			For intervalIndex As Integer = 1 To loess.NumIntervals
				If intervalIndex = 1 Then
					loess.X = xMin
				ElseIf intervalIndex = loess.NumIntervals Then
					loess.X = xMax
				Else
					loess.X = loess.X + stepSize
				End If
				Dim y As Double = ComputeLoessValue(loess, xValues, yValues)
				' The sentinel marks positions where the neighbourhood does not bracket loess.X.
				' These positions are skipped, not stored.
				If y <> -1.7E+308 Then
					pointCount = pointCount + 1
					curveX(pointCount) = loess.X
					curveY(pointCount) = y
				End If
			Next
			' Padding repeats the last good point, so callers always receive NumIntervals points.
			' With no good points, every slot copies slot 0, which ReDim left at zero.
			If pointCount < loess.NumIntervals Then
				For fillIndex As Integer = pointCount + 1 To loess.NumIntervals
					curveX(fillIndex) = curveX(pointCount)
					curveY(fillIndex) = curveY(pointCount)
				Next
			End If
		End Sub

		''' <summary>
		''' Sorts the points by x and applies RunningMeanSmooth twice to y. It then applies a 1/4,
		''' 1/2, 1/4 weighted average to the interior points, and returns the sorted x values with
		''' the smoothed y values. spanCode sets the largest running window, and errorCode is 1 when
		''' there are too few points for that window.
		''' </summary>
		Public Sub SmoothData(ByRef pointCount As Integer, ByRef spanCode As Integer, xValues As Double(), yValues As Double(), ByRef sortedX As Double(), ByRef smoothedY As Double(), ByRef errorCode As Integer)
			Dim sortIndex() As Integer
			Dim workY() As Double
			Dim span As Integer = spanCode
			' A spanCode above 10000 is read as holding the span in its higher digits. For
			' example, 50007 gives Int(5.0007) = 5.
			Do Until span <= 10000
				span = CInt(Int(spanCode / 10000))
			Loop
			If span < 2 Then span = 2
			' At least span + 1 points are needed; otherwise the routine returns before sortedX
			' and smoothedY are resized.
			If pointCount < span + 1 Then
				errorCode = 1
				Return
			End If
			ReDim sortedX(pointCount)
			ReDim smoothedY(pointCount)

			ReDim sortIndex(pointCount)
			ReDim workY(pointCount)
			RankUtilities.SortIndices2(pointCount, xValues, sortIndex)
			For pointIndex As Integer = 1 To pointCount
				sortedX(pointIndex) = xValues(sortIndex(pointIndex))
				workY(pointIndex) = yValues(sortIndex(pointIndex))
				smoothedY(pointIndex) = workY(pointIndex)
			Next
			' Each pass reads smoothedY and writes workY, and the copy-back feeds the first pass's
			' output into the second pass.
			RunningMeanSmooth(pointCount, span, smoothedY, workY)
			For pointIndex As Integer = 1 To pointCount
				smoothedY(pointIndex) = workY(pointIndex)
			Next
			RunningMeanSmooth(pointCount, span, smoothedY, workY)

			For pointIndex As Integer = 1 To pointCount
				smoothedY(pointIndex) = workY(pointIndex)
			Next
			' The end points keep the second pass's value, because their three-point average would
			' need neighbours beyond the array.
			For pointIndex As Integer = 2 To pointCount - 1
				smoothedY(pointIndex) = 0.25 * workY(pointIndex - 1) + 0.5 * workY(pointIndex) + 0.25 * workY(pointIndex + 1)
			Next
		End Sub

		''' <summary>
		''' Smooths values into smoothed with a moving window that starts at three points and widens
		''' by one per step up to maxSpan. The window narrows again once it reaches the last point.
		''' Each output is the mean of its window after dropping the single smallest and single
		''' largest values, which makes three-point windows a median.
		''' </summary>
		Public Sub RunningMeanSmooth(pointCount As Integer, maxSpan As Integer, ByRef values As Double(), ByRef smoothed As Double())
			Dim firstIndex As Integer = 1
			Dim windowSize As Integer
			Dim lastIndex As Integer
			Dim usedCount As Integer
			' Trace with maxSpan 5: point 1 uses window 1 to 3, point 2 uses 1 to 4, and point 3
			' uses 1 to 5. From point 4 the window slides forward one place per point.
			Dim span As Integer = 3
			lastIndex = span
			For pointIndex As Integer = 1 To pointCount
				Dim total As Double = 0.0#
				Dim minValue As Double = 1.7E+308
				Dim maxValue As Double = -1.7E+308
				usedCount = 0
				For valueIndex As Integer = firstIndex To lastIndex
					usedCount = usedCount + 1
					Dim currentValue As Double = values(valueIndex)
					total = total + currentValue
					If minValue > currentValue Then minValue = currentValue
					If maxValue < currentValue Then maxValue = currentValue
				Next

				windowSize = lastIndex - firstIndex + 1
				' Windows of one or two values are too small to trim, so they use the plain value
				' or the plain average.
				If windowSize > 2 Then
					smoothed(pointIndex) = (total - minValue - maxValue) / (usedCount - 2)
				ElseIf windowSize = 2 Then
					smoothed(pointIndex) = total / 2
				Else
					smoothed(pointIndex) = total
				End If

				' The window grows only while its end is before the last point. Once it reaches
				' the end, it shrinks by one per step, but never below one value.
				If lastIndex < pointCount Then
					If span < maxSpan Then
						span = span + 1
					End If
				Else
					span = span - 1
					If span < 1 Then span = 1
				End If

				' The start index advances only after the output position passes half the current
				' span, rounded up. Near the start, the window therefore stays anchored at index
				' 1.
				If pointIndex > Int(span / 2 + 0.5) Then firstIndex = firstIndex + 1
				lastIndex = firstIndex + span - 1
				If lastIndex > pointCount Then lastIndex = pointCount
				span = lastIndex - firstIndex + 1
			Next
		End Sub

		''' <summary>
		''' For scaleType 2 and above, returns the decade exponents that bound a log axis: the floor
		''' of log10 of the low value and the ceiling of log10 of the high value. Lower scale types
		''' defer to the linear ComputeAxisRange. Either end equal to plus or minus 1.7E+308 gives
		''' the range 0 to 1.
		''' </summary>
		Public Sub ComputeAxisScale(ByVal lowValue As Double, ByVal highValue As Double, ByRef scaleLow As Double, ByRef scaleHigh As Double, ByVal scaleType As Integer)
			If (Math.Abs(lowValue) = Math.Abs(-1.7E+308)) Or (Math.Abs(highValue) = Math.Abs(-1.7E+308)) Then
				scaleLow = 0 : scaleHigh = 1 : Return
			End If

			If scaleType <= 1 Then
				ComputeAxisRange(lowValue, highValue, scaleLow, scaleHigh)
				Return
			End If

			Dim power As Integer
			Dim lowLog As Double
			Dim highLog As Double
			' Values that are not positive cannot be logged. A non-positive low end is placed five
			' decades below a high end of 1 or less, or at decade 0 when the high end is above 1.
			' A non-positive high end gives decades -5 to 0.
			If highValue > 0 Then ' Just work with log of B for this ' 5-19-2000
				highLog = MathHelper.Log10(highValue)
				If lowValue > 0 Then ' Same for A > 0
					lowLog = MathHelper.Log10(lowValue)
				ElseIf highLog <= 0 Then
					lowLog = highLog - 5
				Else ' B > 1 > A
					lowLog = 0
				End If
			Else
				highLog = 0
				lowLog = -5
			End If
			' Int rounds down, so the low exponent is the floor of lowLog. For example, 0.03 gives
			' a log of about -1.52 and exponent -2.
			If lowLog < 0 Then
				power = CInt(Int(lowLog))
			ElseIf lowLog = 0 Then
				power = 0
			Else
				power = CInt(Int(lowLog))
			End If
			scaleLow = power
			' Both branches give the ceiling of highLog: Fix truncates negative logs upwards, and
			' the absolute value of Int(-x) rounds positive logs up. For example, 250 gives a log
			' of about 2.40, so Int(-2.40) is -3 and the exponent is 3.
			If highLog < 0 Then
				power = CInt(Fix(highLog))
			ElseIf highLog = 0 Then
				power = 0
			Else
				power = CInt(Math.Abs(Int(-highLog)))
			End If
			scaleHigh = power
		End Sub

		''' <summary>
		''' Same as the overload above, but it takes logs through MathHelper.Log10Precise, which
		''' receives precision + 2.
		''' </summary>
		Public Sub ComputeAxisScale(ByVal lowValue As Double, ByVal highValue As Double, ByRef scaleLow As Double, ByRef scaleHigh As Double, ByVal scaleType As Integer, ByVal precision As Integer)
			If (Math.Abs(lowValue) = Math.Abs(-1.7E+308)) Or (Math.Abs(highValue) = Math.Abs(-1.7E+308)) Then
				scaleLow = 0 : scaleHigh = 1 : Return
			End If

			If scaleType <= 1 Then
				ComputeAxisRange(lowValue, highValue, scaleLow, scaleHigh)
				Return
			End If
			Dim power As Integer
			Dim lowLog As Double
			Dim highLog As Double
			Dim precisionDigits As Double = precision + 2
			If highValue > 0 Then ' Just work with log of B for this
				highLog = MathHelper.Log10Precise(highValue, precisionDigits)
				If lowValue > 0 Then ' Same for A > 0
					lowLog = MathHelper.Log10Precise(lowValue, precisionDigits)
				ElseIf highLog <= 0 Then
					lowLog = highLog - 5
				Else ' B > 1 > A
					lowLog = 0
				End If
			Else
				highLog = 0
				lowLog = -5
			End If
			If lowLog < 0 Then
				power = CInt(Int(lowLog))
			ElseIf lowLog = 0 Then
				power = 0
			Else
				power = CInt(Int(lowLog))
			End If
			scaleLow = power

			If highLog < 0 Then
				power = CInt(Fix(highLog)) ' 4/20/99
			ElseIf highLog = 0 Then
				power = 0
			Else
				power = CInt(Math.Abs(Int(-highLog)))
			End If
			scaleHigh = power
		End Sub

		''' <summary>
		''' Widens a low and high value to round tick boundaries, aiming for about four intervals.
		''' Equal or reversed ends are repaired first, and the sentinel gives 0 to 1.
		''' </summary>
		Public Sub ComputeAxisRange(ByVal lowValue As Double, ByVal highValue As Double, ByRef scaleLow As Double, ByRef scaleHigh As Double)
			' Generates pleasing graph co-ordinates.

			If (Math.Abs(lowValue) = Math.Abs(-1.7E+308)) Or (Math.Abs(highValue) = Math.Abs(-1.7E+308)) Then
				scaleLow = 0 : scaleHigh = 1 : Return
			End If

			Dim inUnitRange As Boolean = False
			' A single value is widened to 0 to 1 if it lies in that interval, and to one unit on
			' either side otherwise. For example, 7 becomes 6 to 8.
			If lowValue = highValue Then
				If (lowValue >= 0 And lowValue <= 1) AndAlso (highValue >= 0 And highValue <= 1) Then inUnitRange = True
				If inUnitRange Then
					scaleLow = 0
					scaleHigh = 1
				Else
					scaleLow = lowValue - 1
					scaleHigh = lowValue + 1
				End If

			Else
				' Every branch copies the value unchanged except the zero case, which stores 0.0.
				If lowValue > 0.0# Then
					scaleLow = lowValue
				ElseIf lowValue < 0.0# Then
					scaleLow = lowValue
				Else
					scaleLow = 0.0#
				End If

				If highValue > 0.0# Then
					scaleHigh = highValue
				ElseIf highValue < 0.0# Then
					scaleHigh = highValue
				Else
					scaleHigh = 0.0#
				End If
			End If
			' The ends can still be equal when adding or subtracting 1 is lost to rounding on a
			' very large value. The ends are then spread by one percent. For a negative value this
			' produces a reversed pair, which the swap below corrects.
			If scaleHigh = scaleLow Then
				If scaleHigh = 0 Then
					scaleHigh = 0.5 : scaleLow = -0.5
				Else
					scaleHigh = 1.01 * scaleLow : scaleLow = 0.99 * scaleLow
				End If
			End If
			If scaleHigh < scaleLow Then
				MathHelper.Swap(scaleLow, scaleHigh)
			End If
			Dim divisions As Integer = 5

			' Example: 3 to 47 has a span of 44, which rounds up to 50, and 50 divided by 4 is
			' 12.5, which rounds to a tick of 10. The axis becomes 0 to 50. The span's own
			' rounding only feeds the tick size; the ends are snapped to multiples of the tick.
			Dim range As Double = NiceTickInterval(scaleHigh - scaleLow, 0)
			Dim tickSize As Double = NiceTickInterval(range / (divisions - 1), 1)
			scaleLow = Math.Floor(scaleLow / tickSize) * tickSize
			scaleHigh = Math.Ceiling(scaleHigh / tickSize) * tickSize
		End Sub

		''' <summary>
		''' Rounds a positive value to 1, 2, 5 or 10 times a power of ten. Mode 1 rounds to the
		''' nearest of these using cut points at 1.5, 3 and 7, and any other mode rounds up.
		''' Example: 2.5 gives 2 in mode 1 and 5 otherwise. The value must be positive for its
		''' logarithm to exist.
		''' </summary>
		Public Function NiceTickInterval(ByVal value As Double, ByVal roundMode As Integer) As Double
			' Returns nice values.

			Dim exponent As Integer = CInt(Math.Floor(MathHelper.Log10(value)))
			Dim mantissa As Double = value / 10.0# ^ (exponent)

			Dim niceValue As Double
			If roundMode = 1 Then
				If mantissa < 1.5 Then
					niceValue = 1.0#
				ElseIf mantissa < 3.0# Then
					niceValue = 2.0#
				ElseIf mantissa < 7.0# Then
					niceValue = 5.0#
				Else
					niceValue = 10.0#
				End If
			ElseIf mantissa <= 1.0# Then
				niceValue = 1.0#
			ElseIf mantissa <= 2.0# Then
				niceValue = 2.0#
			ElseIf mantissa <= 5.0# Then
				niceValue = 5.0#
			Else
				niceValue = 10.0#
			End If

			NiceTickInterval = niceValue * 10.0# ^ (exponent)
		End Function

		''' <summary>
		''' Builds a format string 13 characters wide. With digits 0 the number of decimals comes
		''' from the size of value; otherwise it is digits minus 1. The integer, decimal or overflow
		''' pattern is then assembled from string-table pieces.
		''' </summary>
		Public Function BuildNumberFormat(ByVal value As Double, ByVal digits As Integer, ByVal decimalStyle As Integer) As String
			Dim stringWidth As Integer = 13 ' StringWidth
			Dim decimals As Integer

			Select Case digits
				' Examples: 7.3 gets 2 decimals, 0.042 gets 5, and 25 gets 0. Magnitudes below
				' 1e-7, including 0, match no branch and keep decimals at 0.
				Case 0
					value = Math.Abs(value)
					If value >= 20.0# Then
						decimals = 0
					ElseIf value >= 10.0# Then
						decimals = 1
					ElseIf value > 5.0# Then
						decimals = 2
					ElseIf value >= 1.0# Then
						decimals = 3
					ElseIf value >= 0.1 Then
						decimals = 4
					ElseIf value >= 0.01 Then
						decimals = 5
					ElseIf value >= 0.001 Then
						decimals = 6
					ElseIf value >= 0.0001 Then
						decimals = 7
					ElseIf value >= 0.00001 Then
						decimals = 8
					ElseIf value >= 0.000001 Then
						decimals = 9
					ElseIf value >= 0.0000001 Then
						decimals = 10
					End If
				Case Else
					decimals = digits - 1
			End Select

			Dim formatText As String
			' For decimals between 1 and 11, the pattern is 11 minus decimals "#" characters, then
			' a separator piece chosen by decimalStyle, then decimals zeros. For example, 2
			' decimals give 9 "#", the piece, and "00". Twelve decimals use a fixed leading piece,
			' and more than twelve fill the width with "#".
			If decimals >= 0 Then
				If decimals = 0 Then
					If stringWidth > 1 Then
						formatText = New String("#"c, stringWidth - 1) & StringTable2.GetText(5584)
					Else
						formatText = StringTable2.GetText(5584)
					End If

				ElseIf decimals + 1 < stringWidth Then
					If decimalStyle = -1 Then
						formatText = New String("#"c, stringWidth - decimals - 2) & StringTable2.GetText(381671)
					Else
						formatText = New String("#"c, stringWidth - decimals - 2) & StringTable2.GetText(533634)
					End If
					formatText = formatText & New String("0"c, decimals)

				ElseIf decimals + 1 = stringWidth Then
					formatText = StringTable2.GetText(172067) & New String("0"c, decimals)
				Else
					formatText = New String("#"c, stringWidth)
				End If
			Else
				formatText = StringTable2.GetText(533639)
				formatText = StringTable2.GetText(533660)
				formatText = StringTable2.GetText(533681)
			End If

			BuildNumberFormat = formatText
		End Function

		''' <summary>An axis reference value as label text in the format BuildNumberFormat made.</summary>
		Public Function FormatLabel(ByVal value As Double, ByVal formatText As String) As String
			Return Microsoft.VisualBasic.Format(value, formatText)
		End Function

		''' <summary>
		''' Assembles the same patterns as BuildNumberFormat from an explicit decimal count and
		''' width. leadingDecimal True selects the same separator piece as decimalStyle -1. Example:
		''' width 10 with 3 decimals gives 5 "#", the piece, and "000".
		''' </summary>
		Public Function BuildNumberFormatFromDigits(ByVal decimals As Integer, ByVal stringWidth As Integer, ByVal leadingDecimal As Boolean) As String
			Dim formatText As String
			If decimals >= 0 Then
				If decimals = 0 Then
					If stringWidth > 1 Then
						formatText = New String("#"c, stringWidth - 1) & StringTable2.GetText(5584)
					Else
						formatText = StringTable2.GetText(5584)
					End If

				ElseIf decimals + 1 < stringWidth Then
					If leadingDecimal = True Then
						formatText = New String("#"c, stringWidth - decimals - 2) & StringTable2.GetText(381671)
					Else
						formatText = New String("#"c, stringWidth - decimals - 2) & StringTable2.GetText(533634)
					End If
					formatText += New String("0"c, decimals)

				ElseIf decimals + 1 = stringWidth Then
					formatText = StringTable2.GetText(172067) & New String("0"c, decimals)
				Else
					formatText = New String("#"c, stringWidth)
				End If
			Else
				formatText = StringTable2.GetText(533639)
				formatText = StringTable2.GetText(533660)
				formatText = StringTable2.GetText(533681)
			End If
			Dim result As String = formatText
			formatText = ""
			Return result
		End Function

		''' <summary>
		''' Expects differences(1 to pointCount - 1) to hold the first-order divided differences of
		''' consecutive points, and overwrites them in place with higher orders. It then evaluates
		''' nested products to give the derivative of the interpolating polynomial at
		''' xValues(pointCount). Fewer than three points give errorCode -1 and derivative 0.
		''' </summary>
		Public Sub ComputeSplineCoefficients(ByRef pointCount As Integer, ByRef xValues As Double(), ByRef differences As Double(), ByRef errorCode As Integer, ByRef endDerivative As Double)
			' Builds divided differences and returns the end-point derivative of
			' the interpolating polynomial.

			Dim position
			Dim order As Integer

			If pointCount < 3 Then
				errorCode = -1
				endDerivative = 0.0#
				Return
			End If
			' Each pass lifts the entries by one order. After the last pass, differences(1) holds
			' the highest order, and each later entry p holds a lower order over the points from p
			' to the end.
			For order = 2 To pointCount - 1
				For position = 1 To pointCount - order
					differences(position) = (differences(position + 1) - differences(position)) / (xValues(position + order) - xValues(position))
				Next position
			Next order

			' The nested loop works like Horner's scheme: each stored difference is added to the
			' running value scaled by the distance from point p to the last point. This is why
			' callers put the end point of interest last in xValues.
			endDerivative = differences(1)
			For position = 2 To pointCount - 1
				endDerivative = differences(position) + endDerivative * (xValues(pointCount) - xValues(position))
			Next position
			errorCode = 0
		End Sub

		''' <summary>
		''' Walks the points with an advancing knot interval, evaluating the cubic for each interval
		''' on the run of points before the interval's right knot. Points beyond the last knot
		''' belong to the final interval. A positive errorCode counts points extrapolated past
		''' either end, and -5 means a segment failed or the points could not be placed in an
		''' interval.
		''' </summary>
		Public Sub FitSplineKnots(ByRef knotCount As Integer, ByRef knotX As Double(), ByRef knotY As Double(), ByRef knotSlopes As Double(), ByRef knotOption As Integer, ByRef pointCount As Integer, ByRef xValues As Double(), ByRef yValues As Double(), ByRef slopes As Double(), ByRef errorCode As Integer)
			' Evaluates the piecewise cubic between successive knots at the sorted points.
			Dim knotIndex As Integer
			Dim startIndex As Integer
			Dim pointIndex As Integer
			Dim searchIndex As Integer
			Dim segmentCount As Integer
			Dim segmentError As Integer
			Dim outsideCounts(2) As Integer

			errorCode = 0
			startIndex = 1
			knotIndex = 2
			Do
				If startIndex > pointCount Then Exit Do
				' Finds the first point at or beyond the interval's right knot. The points before
				' it, starting at startIndex, form this interval's run.
				For pointIndex = startIndex To pointCount
					If xValues(pointIndex) >= knotX(knotIndex) Then Exit For
				Next
				If pointIndex > pointCount Then pointIndex = pointCount + 1
				' Points beyond the last knot belong to the last interval
				If knotIndex = knotCount Then pointIndex = pointCount + 1
				segmentCount = pointIndex - startIndex
				If segmentCount <> 0 Then
					Call InterpolateCubicSegment(knotX(knotIndex - 1), knotX(knotIndex), knotY(knotIndex - 1), knotY(knotIndex), knotSlopes(knotIndex - 1), knotSlopes(knotIndex), segmentCount, startIndex, xValues, yValues, slopes, outsideCounts, segmentError)
					If segmentError < 0 Then
						errorCode = -5
						Return
					End If
					' Points beyond the right end are expected only in the last interval. Anywhere
					' else they show that the sort order and the knots disagree.
					If outsideCounts(2) <> 0 Then
						If knotIndex < knotCount Then
							errorCode = -5
							Return
						End If
						errorCode = errorCode + outsideCounts(2)
					End If
					' Points left of the first interval are counted as extrapolated. In a later
					' interval, the walk backs up: it finds the first such point, looks for the
					' knot interval that contains it, and restarts from that point. The increment
					' below then moves to the correct interval.
					If outsideCounts(1) <> 0 Then
						If knotIndex <= 2 Then
							errorCode = errorCode + outsideCounts(1)
						Else
							For searchIndex = startIndex To pointIndex - 1
								If xValues(searchIndex) < knotX(knotIndex - 1) Then Exit For
							Next
							If searchIndex > pointIndex - 1 Then
								errorCode = -5
								Return
							End If
							pointIndex = searchIndex
							For searchIndex = 1 To knotIndex - 1
								If xValues(pointIndex) < knotX(searchIndex) Then Exit For
							Next
							If searchIndex - 1 > 1 Then
								knotIndex = searchIndex - 1
							Else
								knotIndex = 1
							End If
						End If
					End If
					startIndex = pointIndex
				End If
				' The loop ends after the last knot, and the top-of-loop check also stops it once
				' every point has been evaluated.
				knotIndex = knotIndex + 1
			Loop While knotIndex <= knotCount
		End Sub

		''' <summary>
		''' Solves for the derivative at each of pointCount strictly increasing x values so that the
		''' piecewise cubic through yValues has continuous second derivatives. It uses a tridiagonal
		''' system whose end rows come from endConditions. The code treats condition 0 as free, 1 as
		''' a derivative given in endDerivatives, 2 as a second-derivative-style condition using
		''' that value, and 3 or 4 as a slope taken from a polynomial through that many end points.
		''' </summary>
		Public Sub SolveSplineSystem(ByRef endConditions() As Integer, ByRef endDerivatives() As Double, ByRef pointCount As Integer, ByRef xValues() As Double, ByRef yValues() As Double, ByRef derivatives() As Double, ByRef knotLimit As Integer, ByRef arraySize As Integer, ByRef errorCode As Integer)
			Dim endDerivative As Double
			Dim factor As Double

			Dim leftCondition As Integer
			Dim rightCondition As Integer
			Dim pointIndex As Integer
			Dim sourceIndex As Integer
			Dim lastInner As Integer

			Dim endSecants As Double()
			Dim spacing As Object()
			Dim secants As Object()
			Dim endX As Double()

			' form divided differences
			ReDim spacing(arraySize)
			ReDim secants(arraySize)
			ReDim endSecants(3)
			ReDim endX(4)

			' x values that repeat or decrease are rejected with -3 before anything is written,
			' because spacing would be zero or negative.
			For pointIndex = 2 To pointCount
				If xValues(pointIndex) <= xValues(pointIndex - 1) Then
					errorCode = -3
					Return
				End If
			Next
			leftCondition = endConditions(1)
			rightCondition = endConditions(2)
			errorCode = 0

			' Slots 2 to n hold interval widths and slopes. Further down, spacing and secants are
			' reused to hold the off-diagonal and diagonal of the elimination, while derivatives
			' holds the right-hand side and then the solution.
			For pointIndex = 2 To pointCount
				spacing(pointIndex) = xValues(pointIndex) - xValues(pointIndex - 1)
				secants(pointIndex) = (yValues(pointIndex) - yValues(pointIndex - 1)) / spacing(pointIndex)
			Next
			If leftCondition > pointCount Then leftCondition = 0
			If rightCondition > pointCount Then rightCondition = 0

			' Conditions 1 and 2 both seed derivatives(1) with the supplied value. Condition 2
			' later rewrites it into the right-hand side of a row with diagonal 2 and off-diagonal
			' 1.
			If leftCondition = 1 Or leftCondition = 2 Then
				derivatives(1) = endDerivatives(1)
				' polynomial extrapolation at the left end
			ElseIf (leftCondition > 2) Then
				' The first leftCondition points are copied in reverse, so that x(1) becomes the
				' last abscissa, the place where ComputeSplineCoefficients evaluates its
				' derivative. endX holds at most four points and endSecants at most three.
				For pointIndex = 1 To leftCondition

					sourceIndex = leftCondition - pointIndex + 1
					endX(pointIndex) = xValues(sourceIndex)
					If pointIndex < leftCondition Then
						endSecants(pointIndex) = secants(sourceIndex)
					End If
				Next
				' The extrapolated slope turns this end into a known-derivative end, which is why
				' leftCondition becomes 1.
				Call ComputeSplineCoefficients(leftCondition, endX, endSecants, errorCode, endDerivative)
				derivatives(1) = endDerivative
				If errorCode <> 0 Then
					errorCode = -9  ' Can't be solved.
					Return
				End If
				leftCondition = 1
			End If

			If rightCondition = 1 Or rightCondition = 2 Then
				derivatives(pointCount) = endDerivatives(2)

				' polynomial extrapolation at the right end
			ElseIf (rightCondition > 2) Then
				' The right end needs no reversal, because its last point is already
				' xValues(pointCount). Each secant is shifted by one so that it lies between
				' endX(p) and endX(p + 1).
				For pointIndex = 1 To rightCondition
					sourceIndex = pointCount - rightCondition + pointIndex

					endX(pointIndex) = xValues(sourceIndex)
					If pointIndex < rightCondition Then
						endSecants(pointIndex) = secants(sourceIndex + 1)
					End If
				Next
				Call ComputeSplineCoefficients(rightCondition, endX, endSecants, errorCode, endDerivative)
				derivatives(pointCount) = endDerivative
				If errorCode <> 0 Then
					errorCode = -9 ' Can't be solved.
					Return
				End If
				rightCondition = 1
			End If

			' This sets the first row: diagonal in secants(1), off-diagonal in spacing(1),
			' right-hand side in derivatives(1). A known derivative gives the row 1, 0, so that
			' value passes through the elimination unchanged.
			If leftCondition = 0 Then
				If pointCount = 2 Then
					secants(1) = 1
					spacing(1) = 1
					derivatives(1) = 2 * secants(2)
				Else
					secants(1) = spacing(3)
					spacing(1) = spacing(2) + spacing(3)
					derivatives(1) = ((spacing(2) + 2 * spacing(1)) * secants(2) * spacing(3) + spacing(2) * spacing(2) * secants(3)) / spacing(1)
				End If
			ElseIf leftCondition = 1 Then
				secants(1) = 1
				spacing(1) = 0
			Else
				secants(1) = 2
				spacing(1) = 1

				derivatives(1) = 3 * secants(2) - 0.5 * spacing(2) * derivatives(1)
			End If

			' Forward elimination for the interior rows. The right-hand side line must run before
			' the diagonal line, because it still reads the original secant that the diagonal
			' overwrites.
			lastInner = pointCount - 1
			If lastInner > 1 Then
				For pointIndex = 2 To lastInner
					' zero denominator
					If secants(pointIndex - 1) = 0 Then
						errorCode = -8
						Return
					End If
					' A zero pivot would divide by zero, so the solve stops with -8.
					factor = -spacing(pointIndex + 1) / secants(pointIndex - 1)
					derivatives(pointIndex) = factor * derivatives(pointIndex - 1) + 3 * (spacing(pointIndex) * secants(pointIndex + 1) + spacing(pointIndex + 1) * secants(pointIndex))
					secants(pointIndex) = factor * spacing(pointIndex - 1) + 2 * (spacing(pointIndex) + spacing(pointIndex + 1))
				Next
			End If

			' With a known right derivative, derivatives(pointCount) is already final, and only
			' the back substitution remains.
			If rightCondition <> 1 Then
				' With two points and both ends free, the trace gives both derivatives equal to
				' the single secant, which is a straight line.
				If rightCondition = 0 And pointCount = 2 And leftCondition = 0 Then
					derivatives(2) = secants(2)
				Else
					If rightCondition = 0 Then
						If pointCount = 2 Or pointCount = 3 And leftCondition = 0 Then
							derivatives(pointCount) = 2 * secants(pointCount)
							secants(pointCount) = 1
							If secants(pointCount - 1) = 0 Then
								errorCode = -8      ' Can't be solved.
								Return
							End If
							factor = -1 / secants(pointCount - 1)
						Else
							factor = spacing(pointCount - 1) + spacing(pointCount)
							derivatives(pointCount) = ((spacing(pointCount) + 2 * factor) * secants(pointCount) * spacing(pointCount - 1) + spacing(pointCount) ^ 2 * (yValues(pointCount - 1) - yValues(pointCount - 2)) / spacing(pointCount - 1)) / factor
							If secants(pointCount - 1) = 0 Then
								errorCode = -8      ' Can't be solved.
								Return
							End If
							factor = -factor / secants(pointCount - 1)
							secants(pointCount) = spacing(pointCount - 1)
						End If
					Else
						derivatives(pointCount) = 3 * secants(pointCount) + 0.5 * spacing(pointCount) * derivatives(pointCount)
						secants(pointCount) = 2
						If secants(pointCount - 1) = 0 Then
							errorCode = -8      ' Can't be solved.
							Return
						End If
						factor = -1 / secants(pointCount - 1)
					End If
					secants(pointCount) = factor * spacing(pointCount - 1) + secants(pointCount)

					If secants(pointCount) = 0 Then
						errorCode = -8     ' Can't be solved.
						Return
					End If
					derivatives(pointCount) = (factor * derivatives(pointCount - 1) + derivatives(pointCount)) / secants(pointCount)
				End If
			End If
			' complete the tri-diagonal solve
			For pointIndex = lastInner To 1 Step -1
				' Back substitution from the last interior row down to the first, each row using
				' the already solved derivative to its right.
				If secants(pointIndex) = 0 Then
					errorCode = -8     ' Can't be solved.
					Return
				End If
				derivatives(pointIndex) = (derivatives(pointIndex) - spacing(pointIndex) * derivatives(pointIndex + 1)) / secants(pointIndex)
			Next
		End Sub

		''' <summary>
		''' Fits a least-squares polynomial of degree lineSettings.Option1 to the points that are
		''' not missing. The degree is capped at one less than the point count. The routine then
		''' evaluates the curve at curvePoints evenly spaced x values from xMin to xMax. Fewer than
		''' three points give errorCode -1 with no curve.
		''' </summary>
		Public Sub FitPolynomialCurve(ByRef pointCount As Integer, ByVal curvePoints As Integer, ByRef lineSettings As ChartStructures.LineType, ByRef xMin As Double, ByRef xMax As Double, ByRef xValues() As Double, ByRef yValues() As Double, ByRef curveX() As Double, ByRef curveY() As Double, ByRef errorCode As Integer)
			Dim diagIndex As Integer
			Dim packedIndex As Integer
			Dim pairIndex As Integer
			Dim targetIndex As Integer
			Dim pivotIndex As Integer
			Dim lastIndex As Integer
			errorCode = 0
			Dim ratio As Double
			Dim workMatrix() As Double
			Dim crossProducts() As Double
			Dim coefficients() As Object
			Dim tempColumn As Integer
			Dim column As Integer
			Dim nextColumn As Integer
			Dim row As Integer
			Dim previousRow As Integer
			Dim pivotRow As Integer
			Dim pointIndex As Integer
			Dim termCount As Integer
			Dim means() As Double
			Dim matrixSize As Integer
			Dim validCount As Integer
			Dim degree As Integer = lineSettings.Option1
			If pointCount < 3 Then
				errorCode = -1
				Exit Sub
			End If
			If degree > pointCount - 1 Then degree = pointCount - 1
			ReDim coefficients(degree)
			termCount = degree + 1
			' The lower triangle of a symmetric matrix over termCount terms is stored packed,
			' using positions from GetPackedIndex. For degree 2, termCount is 3 and the size is 6.
			matrixSize = CInt(termCount * (termCount - 1) / 2 + termCount)
			ReDim crossProducts(matrixSize)
			ReDim means(termCount)
			ReDim workMatrix(matrixSize)
			Dim curveValue As Double
			Dim scaledDelta As Double
			Dim term As Double
			Dim delta As Double
			Dim stepSize As Double
			Dim powers(termCount) As Double
			powers(0) = 1.0#
			validCount = 0
			Dim xValue As Double

			' Accumulate means and centred cross products of the powers of x and y
			For pointIndex = 1 To pointCount
				' Points where either coordinate is the sentinel are skipped, and validCount
				' counts the points used.
				If Not (xValues(pointIndex) = -1.7E+308) And Not (yValues(pointIndex) = -1.7E+308) Then
					validCount = validCount + 1
					xValue = xValues(pointIndex)
					For column = 1 To degree
						powers(column) = powers(column - 1) * xValue
					Next
					powers(termCount) = yValues(pointIndex)
					For column = 1 To termCount
						term = powers(column)
						' Means and centred cross products are updated one point at a time. Each
						' row reads means(row) before it is updated for this point, and
						' means(column) is updated only after its row loop. This ordering makes
						' each product scale by (k - 1) / k, which is what a running co-moment
						' needs.
						If validCount > 1 Then
							delta = (term - means(column)) / validCount
							scaledDelta = (validCount - 1.0#) * delta
							For row = column To termCount
								GetPackedIndex(row, column, packedIndex)
								crossProducts(packedIndex) = crossProducts(packedIndex) + scaledDelta * (powers(row) - means(row))
							Next
						Else
							delta = (term - means(column)) / validCount
						End If
						means(column) = means(column) + delta
					Next
				End If
			Next

			' With fewer valid points than the degree, all coefficients are 0, and the curve is
			' flat at zero.
			If validCount < degree Then
				For column = 0 To degree
					coefficients(column) = 0
				Next
			Else
				tempColumn = termCount
				GetPackedIndex(termCount, tempColumn, lastIndex)
				Dim singular As Boolean = False
				For column = 1 To termCount
					tempColumn = column
					GetPackedIndex(column, tempColumn, packedIndex)
					' If any term has near-zero variance, the fit collapses to a constant at the
					' mean of y.
					If crossProducts(packedIndex) < ReportSettings.Tolerance Then
						For row = 1 To degree
							coefficients(row) = 0
						Next
						coefficients(0) = means(termCount)
						singular = True
						Exit For
					End If
				Next
				If Not singular Then
					For column = 0 To lastIndex
						workMatrix(column) = crossProducts(column)
					Next
					' Gaussian elimination runs on the packed matrix, with y as the last term.
					' Pivots at or below the tolerance are set to zero and skipped, so no row
					' divides by them.
					For row = 2 To termCount
						previousRow = row - 1
						For pivotRow = 1 To previousRow
							tempColumn = pivotRow
							GetPackedIndex(pivotRow, tempColumn, pivotIndex)
							If workMatrix(pivotIndex) <= ReportSettings.Tolerance Then
								workMatrix(pivotIndex) = 0.0#
								ratio = 0.0#
							Else
								GetPackedIndex(row, pivotRow, targetIndex)
								ratio = workMatrix(targetIndex) / workMatrix(pivotIndex)
							End If
							For column = row To termCount
								GetPackedIndex(column, row, packedIndex)
								GetPackedIndex(column, pivotRow, pairIndex)
								workMatrix(packedIndex) = workMatrix(packedIndex) - workMatrix(pairIndex) * ratio
							Next
						Next
					Next
					' Back substitution for coefficients from degree down to 1. Coefficients whose
					' diagonal fell below the tolerance stay at 0.
					For column = degree To 1 Step -1
						tempColumn = column
						GetPackedIndex(column, tempColumn, diagIndex)
						coefficients(column) = 0
						If workMatrix(diagIndex) <= ReportSettings.Tolerance Then
							workMatrix(diagIndex) = 0.0#
						Else
							GetPackedIndex(termCount, column, packedIndex)
							coefficients(column) = workMatrix(packedIndex) / workMatrix(diagIndex)
							If column <> degree Then
								nextColumn = column + 1
								For row = nextColumn To degree
									GetPackedIndex(row, column, packedIndex)
									coefficients(column) = coefficients(column) - coefficients(row) * workMatrix(packedIndex) / workMatrix(diagIndex)
								Next
							End If
						End If
					Next
					' The fit was done on centred values, so the intercept is rebuilt from the
					' mean of y minus each mean power times its coefficient.
					coefficients(0) = means(termCount)
					For column = 1 To degree
						Dim lateArgs As Object() = New Object() {coefficients(column)}
						Dim copyBack As Boolean() = New Boolean() {True}
						' A value is fetched by late binding from a System.Math member whose name
						' comes from the string table, and the coefficient is compared with the
						' tolerance through it. Coefficients below the tolerance are zeroed before
						' they adjust the intercept.
						Dim magnitude As Object = NewLateBinding.LateGet(Nothing, GetType(Math), StringTable2.GetText(166521), lateArgs, Nothing, Nothing, copyBack)
						If copyBack(0) Then coefficients(column) = lateArgs(0)
						If magnitude < ReportSettings.Tolerance Then
							coefficients(column) = 0
						End If
						coefficients(0) = coefficients(0) - means(column) * coefficients(column)
					Next
					ReDim crossProducts(0)
					ReDim means(0)
					ReDim workMatrix(0)
					ReDim powers(0)
				End If
			End If

			ReDim curveX(curvePoints)
			ReDim curveY(curvePoints)
			' The x values start one step before xMin, so the first increment lands exactly on
			' xMin. Example: 5 points from 0 to 4 give 0, 1, 2, 3, 4. Each y is computed by Horner
			' evaluation from the highest coefficient down.
			stepSize = (xMax - xMin) / (curvePoints - 1)
			xValue = xMin - stepSize
			For pointIndex = 1 To curvePoints
				xValue = xValue + stepSize
				curveX(pointIndex) = xValue
				curveValue = coefficients(degree)
				For column = degree - 1 To 0 Step -1
					curveValue = coefficients(column) + xValue * curveValue
				Next
				curveY(pointIndex) = curveValue
			Next
			ReDim coefficients(0)
		End Sub

		''' <summary>
		''' Averages y over tied x values, requires at least three distinct x values, and lays out
		''' curvePoints evenly spaced x positions across the data. The smoothing spline itself comes
		''' from ComputeSmoothingSpline and EvaluateSmoothingSpline with the given smoothness.
		''' errorCode is 1 for fewer than three points and -1 for fewer than three distinct x
		''' values.
		''' </summary>
		Public Sub FitSmoothCurve(pointCount As Integer, curvePoints As Integer, smoothness As Integer, xValues As Double(), yValues As Double(), ByRef curveX As Double(), ByRef curveY As Double(), ByRef errorCode As Integer)
			errorCode = 0
			Dim tieCount As Double
			Dim splineCoefficients() As Double
			Dim curveSlopes() As Double
			Dim fitError As Integer
			Dim fitCode As Integer
			Dim curveIndex As Integer
			Dim rankIndex As Integer
			Dim dataIndex As Integer
			Dim workSize As Integer
			Dim groupCount As Integer
			Dim uniqueCount As Integer = pointCount
			If uniqueCount < 3 Then
				errorCode = 1
				Return
			End If
			Dim sortIndex(uniqueCount) As Integer
			Dim uniqueX(uniqueCount) As Double
			Dim stepSize As Double
			Dim previousX As Double
			Dim lastX As Double
			Dim firstX As Double
			Dim xPosition As Double
			Dim uniqueY(uniqueCount) As Double
			RankUtilities.SortIndices2(uniqueCount, xValues, sortIndex)
			groupCount = 1
			tieCount = 0.0#
			' Average the y values of tied x values
			For rankIndex = 1 To uniqueCount
				' Ties must be adjacent in sortIndex. Sums build up per group and are divided when
				' the next x starts. Example: x 1, 1, 2, 3 with y 4, 6, 5, 7 gives groups (1, 5),
				' (2, 5) and (3, 7). The last group is divided only when it has ties, because a
				' single value is already its own mean.
				dataIndex = sortIndex(rankIndex)
				If rankIndex > 1 Then
					If xValues(dataIndex) = previousX Then
						uniqueX(groupCount) = uniqueX(groupCount) + xValues(dataIndex)
						uniqueY(groupCount) = uniqueY(groupCount) + yValues(dataIndex)
						tieCount += 1
						If rankIndex = uniqueCount Then
							If tieCount > 1.0# Then
								uniqueX(groupCount) = uniqueX(groupCount) / tieCount
								uniqueY(groupCount) = uniqueY(groupCount) / tieCount
							End If
						End If
					Else
						uniqueX(groupCount) = uniqueX(groupCount) / tieCount
						uniqueY(groupCount) = uniqueY(groupCount) / tieCount
						tieCount = 1.0#
						groupCount = groupCount + 1
						uniqueX(groupCount) = xValues(dataIndex)
						uniqueY(groupCount) = yValues(dataIndex)
					End If
				Else
					tieCount = 1.0#
					uniqueX(groupCount) = xValues(dataIndex)
					uniqueY(groupCount) = yValues(dataIndex)
				End If
				previousX = xValues(dataIndex)
			Next
			' The counts are checked after tie merging, so five points with only two distinct x
			' values still fail.
			If groupCount < 3 Then
				errorCode = -1
				Return
			End If
			uniqueCount = groupCount
			ReDim curveX(curvePoints)
			ReDim curveY(curvePoints)
			ReDim curveSlopes(curvePoints)
			ReDim splineCoefficients(uniqueCount)
			lastX = uniqueX(groupCount)
			firstX = uniqueX(1)
			If lastX = firstX Then
				errorCode = -1
				Return
			End If
			' The curve runs from the smallest to the largest distinct x. As in the polynomial
			' fit, it starts one step early so that the first point equals firstX.
			stepSize = (lastX - firstX) / (curvePoints - 1)
			xPosition = firstX - stepSize
			For curveIndex = 1 To curvePoints
				xPosition = xPosition + stepSize
				curveX(curveIndex) = xPosition
			Next
			workSize = 2 * uniqueCount + 10
			ComputeSmoothingSpline(uniqueCount, uniqueX, uniqueY, splineCoefficients, smoothness, workSize, fitCode, fitError)
			EvaluateSmoothingSpline(fitCode, uniqueCount, uniqueX, uniqueY, splineCoefficients, curvePoints, curveX, curveY, curveSlopes, fitError)
		End Sub

		''' <summary>
		''' Adds a button to buttonPanel and a submenu at the end of parentMenu, preceded by a
		''' separator. Exceptions are swallowed, so a failure partway leaves whatever was already
		''' added. The button and the first menu item share HelpVideo1_Click.
		''' </summary>
		Friend Sub BuildHelpVideoMenu(ByRef buttonPanel As System.Windows.Forms.Panel,
								 ByRef templateButton As RENLEVO1.ButtonOrange, ByRef parentMenu As System.Windows.Forms.ToolStripMenuItem)
			Dim menuSeparator As System.Windows.Forms.ToolStripSeparator
			Dim helpVideoMenu As System.Windows.Forms.ToolStripMenuItem
			Dim videoItem7 As System.Windows.Forms.ToolStripMenuItem
			Dim videoItem1 As System.Windows.Forms.ToolStripMenuItem
			Dim videoItem3 As System.Windows.Forms.ToolStripMenuItem
			Dim videoItem2 As System.Windows.Forms.ToolStripMenuItem
			Dim videoItem4 As System.Windows.Forms.ToolStripMenuItem
			Dim videoItem5 As System.Windows.Forms.ToolStripMenuItem
			Dim videoItem6 As System.Windows.Forms.ToolStripMenuItem

			Dim firstSeparator As System.Windows.Forms.ToolStripSeparator
			Dim secondSeparator As System.Windows.Forms.ToolStripSeparator
			Dim helpVideoButton As RENLEVO1.ButtonOrange
			Dim menuError As System.Exception
			Try
				' Only Dock and Width are taken from templateButton; the image and the other
				' settings are set here.
				helpVideoButton = New RENLEVO1.ButtonOrange()
				With helpVideoButton
					.Image = ImageResources.Video_Small
					.Dock = templateButton.Dock
					.Width = templateButton.Width
					.TabStop = False
					buttonPanel.Controls.Add(helpVideoButton)
					' The panel is set to grow and shrink with its controls, so the added button
					' changes its size.
					buttonPanel.AutoSize = True
					buttonPanel.AutoSizeMode = AutoSizeMode.GrowAndShrink
					.BringToFront()
					AddHandler .Click, AddressOf HelpVideo1_Click
				End With

				' The submenu text and every item text come from the string table. All items share
				' the small video image and have their own click handler, except that the first
				' item shares its handler with the button.
				helpVideoMenu = New System.Windows.Forms.ToolStripMenuItem(StringTable2.GetText(255236))
				videoItem1 = New System.Windows.Forms.ToolStripMenuItem(StringTable2.GetText(398141), ImageResources.Video_Small)
				AddHandler videoItem1.Click, AddressOf HelpVideo1_Click
				helpVideoMenu.DropDownItems.Add(videoItem1)
				firstSeparator = New System.Windows.Forms.ToolStripSeparator
				helpVideoMenu.DropDownItems.Add(firstSeparator)

				videoItem2 = New System.Windows.Forms.ToolStripMenuItem(StringTable2.GetText(398275), ImageResources.Video_Small)
				AddHandler videoItem2.Click, AddressOf HelpVideo2_Click
				helpVideoMenu.DropDownItems.Add(videoItem2)

				videoItem3 = New System.Windows.Forms.ToolStripMenuItem(StringTable2.GetText(398413), ImageResources.Video_Small)
				AddHandler videoItem3.Click, AddressOf HelpVideo3_Click
				helpVideoMenu.DropDownItems.Add(videoItem3)

				videoItem4 = New System.Windows.Forms.ToolStripMenuItem(StringTable2.GetText(398533), ImageResources.Video_Small)
				AddHandler videoItem4.Click, AddressOf HelpVideo4_Click
				helpVideoMenu.DropDownItems.Add(videoItem4)

				videoItem5 = New System.Windows.Forms.ToolStripMenuItem(StringTable2.GetText(398639), ImageResources.Video_Small)
				AddHandler videoItem5.Click, AddressOf HelpVideo5_Click
				helpVideoMenu.DropDownItems.Add(videoItem5)

				videoItem6 = New System.Windows.Forms.ToolStripMenuItem(StringTable2.GetText(398733), ImageResources.Video_Small)
				AddHandler videoItem6.Click, AddressOf HelpVideo6_Click
				helpVideoMenu.DropDownItems.Add(videoItem6)

				secondSeparator = New System.Windows.Forms.ToolStripSeparator
				helpVideoMenu.DropDownItems.Add(secondSeparator)

				videoItem7 = New System.Windows.Forms.ToolStripMenuItem(StringTable2.GetText(256190), ImageResources.Video_Small)
				AddHandler videoItem7.Click, AddressOf HelpVideo7_Click
				helpVideoMenu.DropDownItems.Add(videoItem7)

				menuSeparator = New System.Windows.Forms.ToolStripSeparator
				parentMenu.DropDownItems.Add(menuSeparator)
				' helpVideoMenu is attached only after all its items are in place.
				parentMenu.DropDownItems.Add(helpVideoMenu)

			Catch menuError
			End Try
		End Sub

	End Module

End Namespace
