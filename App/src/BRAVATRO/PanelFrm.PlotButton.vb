' Handles a click on any button in the Button1 array by reopening the plot dialog saved for that
' button's slot in Records, preloaded with the settings stored last time. The button's position in
' Button1 picks the record, and the record's ProcId picks which dialog form opens and which of its
' input structures receives the saved column string (InString), the plot subtype and the display
' flags. Each branch follows the same pattern: set GraphicsInitType to 1, copy the saved values
' in, show the form modally, and only if the form reports it was not cancelled, copy InString back
' into the record and update a linked checkbox. ReportSettings carries the linked-record flag and
' value between this handler and the dialog, and the form is disposed after it closes. Option
' Strict Off lets assignments between differing types compile, with the conversion made at run
' time.
Option Strict Off
Option Explicit On

Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class PanelFrm
	Inherits Form

#Region "Open Last File in Specific PlotType"
	''' <summary>
	''' Shared Click handler for the Button1 controls. xHandler is the sender, and its position in
	''' Button1 is used directly as the index into Records, so Button1 and Records must be kept in
	''' the same order. Nothing happens unless ReportSettings.Mode is 0, or when the record's ProcId
	''' matches none of the cases below.
	''' </summary>
	Private Sub OnPlotButtonClick(ByVal xHandler As Object, ByVal xEventArgs As EventArgs)
		
		Dim index As Integer
		Dim PlotType As Integer
		Dim ScatterDialog As ScatterPlotFrm1
		Dim ScatterErrorDialog As ScatterPlotErrorFrm
		Dim Scatter3DDialog As ScatterPlot3DFrm
		Dim Surface3DDialog As SurfacePlot3DFrm
		Dim HistogramDialog As HistogramFrm
		Dim ContourDialog As ContourPlotFrm
		Dim MosaicDialog As MosaicPlotFrm
		
		'  Set variables
		index = Array.IndexOf(Button1, xHandler)
		
		' Only mode 0 reopens dialogs; in any other mode the click does nothing.
		If ReportSettings.Mode = 0 Then
			
			'  Get Plottype
			PlotType = Records(index).ProcId
			
			'  Select Case PlotType
			Select Case PlotType
				
				' ProcId 46 opens ScatterPlotFrm1 and restores PlotSubType and the ShowRadiusPct,
				' ShowAlpha and ShowNoInt flags from the record.
				Case 46 ' Scatter
					' The wait cursor is set before the form is first touched on the next line, so
					' it is already showing while that instance is obtained and set up.
					Cursor.Current = Cursors.WaitCursor
					' ScatterPlotFrm1 used as a value is the form's default instance, so ScatterDialog
					' and ScatterPlotFrm1 below refer to the same form. Everything the dialog
					' needs at load has to be assigned before ShowDialog.
					ScatterDialog = ScatterPlotFrm1
					ScatterDialog.Frm.SPL.GraphicsInitType = 1
					' InString is loaded from FilespecArray(0), the same slot that is written back
					' after OK, so the record always holds the last accepted value.
					ScatterDialog.Frm.InString = Records(index).FilespecArray(0)
					' The empty Catch discards any exception raised inside this block. Steps
					' already completed stay done, the rest of the block is skipped, and the
					' Dispose after End Try still runs. Assignments made before Try, in this and
					' every other branch, are not covered by it.
					Try
						With Records(index)
							ScatterPlotFrm1.Frm.SPL.PlotSubType = .PlotSubType
							ScatterPlotFrm1.Frm.SPL.ShowRadiusPct = .ShowRadiusPct
							ScatterPlotFrm1.Frm.SPL.ShowAlpha = .ShowAlpha
							ScatterPlotFrm1.Frm.SPL.ShowNoInt = .ShowNoInt
							' Records(index).InputOK holds the position of another record, and
							' zero or less means there is no link. For example, InputOK = 12 makes
							' ReportSettings.InputOK True, loads CheckListboxVal from
							' Records(12).FilespecArray(0), and after OK writes that value to
							' Checkbox1(12).Checked.
							ReportSettings.InputOK = Records(index).InputOK > 0
							If ReportSettings.InputOK Then
								ReportSettings.CheckListboxVal = Records(.InputOK).FilespecArray(0)
							Else
								' The comparison above already yields False on this path, so this
								' assignment leaves the value unchanged.
								ReportSettings.InputOK = False
							End If
							' Open dialog
							' ShowDialog blocks until the form closes. Whether to save is decided
							' by the form's CancelClick flag, not by the returned DialogResult.
							ScatterPlotFrm1.ShowDialog
							' If user clicked OK, Save Cancel setting
							If Not (ScatterPlotFrm1.Cancelled) Then
								' This method doesn't change CheckListboxVal between loading it
								' and writing it here, so any difference comes from code that ran
								' while the dialog was open. Checkbox1 is indexed by the linked
								' record's position, not by index.
								If ReportSettings.InputOK Then CType(Checkbox1(Records(index).InputOK), CheckBox).Checked = ReportSettings.CheckListboxVal
								' Get the name of the column
								Records(index).FilespecArray(0) = ScatterPlotFrm1.Frm.InString
							End If
						End With
					Catch
					End Try
					' Disposing the default instance means the next access to ScatterPlotFrm1
					' builds a new form, so no setting carries over from this click to the next.
					' Every value the dialog needs is therefore reassigned on each click.
					ScatterPlotFrm1.Dispose()
					
				' ProcId 54 opens ScatterPlotErrorFrm. Its input types depend on ProcIdNum, which
				' this method does not take from the record.
				Case 54
					
					Cursor.Current = Cursors.WaitCursor
					ScatterErrorDialog = ScatterPlotErrorFrm
					ScatterErrorDialog.Frm.SPL.GraphicsInitType = 1
					ScatterErrorDialog.Frm.InString = Records(index).FilespecArray(0)
					
					Try
						
						With Records(index)
							' With ProcIdNum 387, ProcDataInputType comes from
							' Records(23).FilespecArray(0), and the Y and X error types are not
							' assigned here. With 388, ProcDataInputType is fixed at 4 and the Y
							' and X error types come from Records(20) and Records(22). Every other
							' value uses 4, 1 and 1. These fixed record positions are read
							' regardless of which button was clicked.
							If ProcIdNum = 387 Then
								ScatterPlotErrorFrm.Frm.SPL.ProcDataInputType = Records(23).FilespecArray(0)
							ElseIf ProcIdNum = 388 Then
								ScatterPlotErrorFrm.Frm.SPL.ProcDataInputType = 4
								ScatterPlotErrorFrm.Frm.SPL.YErrorInputType = Records(20).FilespecArray(0)
								ScatterPlotErrorFrm.Frm.SPL.XErrorInputType = Records(22).FilespecArray(0)
							Else
								ScatterPlotErrorFrm.Frm.SPL.ProcDataInputType = 4
								ScatterPlotErrorFrm.Frm.SPL.YErrorInputType = 1
								ScatterPlotErrorFrm.Frm.SPL.XErrorInputType = 1
							End If
							
							' After the input types are chosen, the same four values as in the
							' plain scatter branch are restored.
							ScatterPlotErrorFrm.Frm.SPL.PlotSubType = .PlotSubType
							ScatterPlotErrorFrm.Frm.SPL.ShowRadiusPct = .ShowRadiusPct
							ScatterPlotErrorFrm.Frm.SPL.ShowAlpha = .ShowAlpha
							ScatterPlotErrorFrm.Frm.SPL.ShowNoInt = .ShowNoInt
							
							ReportSettings.InputOK = Records(index).InputOK > 0
							
							If ReportSettings.InputOK Then
								ReportSettings.CheckListboxVal = Records(.InputOK).FilespecArray(0)
							Else
								ReportSettings.InputOK = False
							End If
							
							' Open dialog
							ScatterPlotErrorFrm.ShowDialog
							' If user clicked OK, Save Cancel setting
							If Not (ScatterPlotErrorFrm.Cancelled) Then
								If ReportSettings.InputOK Then CType(Checkbox1(Records(index).InputOK), CheckBox).Checked = ReportSettings.CheckListboxVal
								' Get the name of the column
								Records(index).FilespecArray(0) = ScatterPlotErrorFrm.Frm.InString
							End If
						End With
						
					Catch
					End Try
					ScatterPlotErrorFrm.Dispose()
					
				' ProcId 94 opens ECGDisplay1Frm through its default instance and restores only
				' PlotSubType and ShowRadiusPct. It has no Else branch, because the comparison
				' already leaves InputOK False.
				Case 94
					
					Cursor.Current = Cursors.WaitCursor
					ECGDisplay1Frm.Frm.SPL.GraphicsInitType = 1
					ECGDisplay1Frm.Frm.InString = Records(index).FilespecArray(0)
					Try
						ECGDisplay1Frm.Frm.SPL.PlotSubType = Records(index).PlotSubType
						ECGDisplay1Frm.Frm.SPL.ShowRadiusPct = Records(index).ShowRadiusPct
						
						ReportSettings.InputOK = Records(index).InputOK > 0
						If ReportSettings.InputOK Then ReportSettings.CheckListboxVal = Records(Records(index).InputOK).FilespecArray(0)
						
						' Open dialog
						ECGDisplay1Frm.ShowDialog
						' If user clicked OK, Save Cancel setting
						If Not (ECGDisplay1Frm.Cancelled) Then
							If ReportSettings.InputOK Then CType(Checkbox1(Records(index).InputOK), CheckBox).Checked = ReportSettings.CheckListboxVal
							' Get the name of the column
							Records(index).FilespecArray(0) = ECGDisplay1Frm.Frm.InString
						End If
					Catch
					End Try
					ECGDisplay1Frm.Dispose()
					
				' ProcId 50 opens the same ScatterPlotFrm1 as ProcId 46 and restores the same
				' values. It uses the default instance directly instead of through a local
				' variable.
				Case 50
					Cursor.Current = Cursors.WaitCursor
					ScatterPlotFrm1.Frm.SPL.GraphicsInitType = 1
					ScatterPlotFrm1.Frm.InString = Records(index).FilespecArray(0)
					Try
						With Records(index)
							ScatterPlotFrm1.Frm.SPL.PlotSubType = .PlotSubType
							ScatterPlotFrm1.Frm.SPL.ShowRadiusPct = .ShowRadiusPct
							ScatterPlotFrm1.Frm.SPL.ShowAlpha = .ShowAlpha
							ScatterPlotFrm1.Frm.SPL.ShowNoInt = .ShowNoInt
							' Inside the With block, .InputOK reads Records(index).InputOK, as the
							' longer form does in the other branches.
							ReportSettings.InputOK = .InputOK > 0
							If ReportSettings.InputOK Then ReportSettings.CheckListboxVal = Records(.InputOK).FilespecArray(0)
							' Open dialog
							ScatterPlotFrm1.ShowDialog
							' If user clicked OK, Save Cancel setting
							If Not (ScatterPlotFrm1.Cancelled) Then
								If ReportSettings.InputOK Then CType(Checkbox1(Records(index).InputOK), CheckBox).Checked = ReportSettings.CheckListboxVal
								' Get the name of the column
								Records(index).FilespecArray(0) = ScatterPlotFrm1.Frm.InString
							End If
						End With
					Catch
					End Try
					ScatterPlotFrm1.Dispose()
					
				' ProcId 52 opens ScatterPlot3DFrm, restoring the same four values as the 2D
				' scatter.
				Case 52
					
					Cursor.Current = Cursors.WaitCursor
					Scatter3DDialog = ScatterPlot3DFrm
					Scatter3DDialog.Frm.SPL.GraphicsInitType = 1
					Scatter3DDialog.Frm.InString = Records(index).FilespecArray(0)
					
					Try
						
						With Records(index)
							ScatterPlot3DFrm.Frm.SPL.PlotSubType = .PlotSubType
							ScatterPlot3DFrm.Frm.SPL.ShowRadiusPct = .ShowRadiusPct
							ScatterPlot3DFrm.Frm.SPL.ShowAlpha = .ShowAlpha
							ScatterPlot3DFrm.Frm.SPL.ShowNoInt = .ShowNoInt
							
							ReportSettings.InputOK = Records(index).InputOK > 0
							
							If ReportSettings.InputOK Then
								ReportSettings.CheckListboxVal = Records(.InputOK).FilespecArray(0)
							Else
								ReportSettings.InputOK = False
							End If
							
							' Open dialog
							ScatterPlot3DFrm.ShowDialog
							
							' If user clicked OK, Save Cancel setting
							If Not (ScatterPlot3DFrm.Cancelled) Then
								If ReportSettings.InputOK Then CType(Checkbox1(Records(index).InputOK), CheckBox).Checked = ReportSettings.CheckListboxVal
								' Get the name of the column
								Records(index).FilespecArray(0) = ScatterPlot3DFrm.Frm.InString
							End If
						End With
					Catch
					End Try
					ScatterPlot3DFrm.Dispose()
					
				' ProcId 53 opens SurfacePlot3DFrm, again restoring PlotSubType, ShowRadiusPct,
				' ShowAlpha and ShowNoInt.
				Case 53
					Cursor.Current = Cursors.WaitCursor
					Surface3DDialog = SurfacePlot3DFrm
					Surface3DDialog.Frm.SPL.GraphicsInitType = 1
					Surface3DDialog.Frm.InString = Records(index).FilespecArray(0)
					Try
						With Records(index)
							SurfacePlot3DFrm.Frm.SPL.PlotSubType = .PlotSubType
							SurfacePlot3DFrm.Frm.SPL.ShowRadiusPct = .ShowRadiusPct
							SurfacePlot3DFrm.Frm.SPL.ShowAlpha = .ShowAlpha
							SurfacePlot3DFrm.Frm.SPL.ShowNoInt = .ShowNoInt
							
							ReportSettings.InputOK = Records(index).InputOK > 0
							
							If ReportSettings.InputOK Then
								ReportSettings.CheckListboxVal = Records(.InputOK).FilespecArray(0)
							Else
								ReportSettings.InputOK = False
							End If
							
							' Open dialog
							SurfacePlot3DFrm.ShowDialog
							' If user clicked OK, Save Cancel setting
							If Not (SurfacePlot3DFrm.Cancelled) Then
								If ReportSettings.InputOK Then CType(Checkbox1(Records(index).InputOK), CheckBox).Checked = ReportSettings.CheckListboxVal
								' Get the name of the column
								Records(index).FilespecArray(0) = SurfacePlot3DFrm.Frm.InString
							End If
						End With
					Catch
					End Try
					SurfacePlot3DFrm.Dispose()
					
				' ProcId 58 opens RegressionPlotFrm and restores PlotSubType, ShowNoInt and
				' ShowRadiusPct, but not ShowAlpha. The first two are assigned before the Try, so
				' they are outside the empty Catch.
				Case 58
					Cursor.Current = Cursors.WaitCursor
					RegressionPlotFrm.Frm.SPL.GraphicsInitType = 1
					RegressionPlotFrm.Frm.SPL.PlotSubType = Records(index).PlotSubType
					RegressionPlotFrm.Frm.SPL.ShowNoInt = Records(index).ShowNoInt
					RegressionPlotFrm.Frm.InString = Records(index).FilespecArray(0)
					Try
						RegressionPlotFrm.Frm.SPL.ShowRadiusPct = Records(index).ShowRadiusPct
						ReportSettings.InputOK = Records(index).InputOK > 0
						If ReportSettings.InputOK Then ReportSettings.CheckListboxVal = Records(Records(index).InputOK).FilespecArray(0)
						' Open dialog
						RegressionPlotFrm.ShowDialog
						' If user clicked OK, Save Cancel setting
						If Not (RegressionPlotFrm.Cancelled) Then
							If ReportSettings.InputOK Then CType(Checkbox1(Records(index).InputOK), CheckBox).Checked = ReportSettings.CheckListboxVal
							' Get the name of the column
							Records(index).FilespecArray(0) = RegressionPlotFrm.Frm.InString
						End If
					Catch
					End Try
					RegressionPlotFrm.Dispose()
					
				' ProcId 59 does the same for RegressionPlot2Frm, with the same split of
				' assignments before and inside the Try.
				Case 59
					Cursor.Current = Cursors.WaitCursor
					RegressionPlot2Frm.Frm.SPL.GraphicsInitType = 1
					RegressionPlot2Frm.Frm.SPL.PlotSubType = Records(index).PlotSubType
					RegressionPlot2Frm.Frm.SPL.ShowNoInt = Records(index).ShowNoInt
					RegressionPlot2Frm.Frm.InString = Records(index).FilespecArray(0)
					Try
						RegressionPlot2Frm.Frm.SPL.ShowRadiusPct = Records(index).ShowRadiusPct
						ReportSettings.InputOK = Records(index).InputOK > 0
						If ReportSettings.InputOK Then ReportSettings.CheckListboxVal = Records(Records(index).InputOK).FilespecArray(0)
						' Open dialog
						RegressionPlot2Frm.ShowDialog
						' If user clicked OK, Save Cancel setting
						If Not (RegressionPlot2Frm.Cancelled) Then
							If ReportSettings.InputOK Then CType(Checkbox1(Records(index).InputOK), CheckBox).Checked = ReportSettings.CheckListboxVal
							' Get the name of the column
							Records(index).FilespecArray(0) = RegressionPlot2Frm.Frm.InString
						End If
					Catch
					End Try
					RegressionPlot2Frm.Dispose()
					
				' ProcId 60 opens CurveFitPlotFrm and restores only PlotSubType and ShowRadiusPct.
				Case 60
					Cursor.Current = Cursors.WaitCursor
					CurveFitPlotFrm.Frm.SPL.GraphicsInitType = 1
					CurveFitPlotFrm.Frm.SPL.PlotSubType = Records(index).PlotSubType
					CurveFitPlotFrm.Frm.InString = Records(index).FilespecArray(0)
					Try
						CurveFitPlotFrm.Frm.SPL.ShowRadiusPct = Records(index).ShowRadiusPct
						ReportSettings.InputOK = Records(index).InputOK > 0
						If ReportSettings.InputOK Then ReportSettings.CheckListboxVal = Records(Records(index).InputOK).FilespecArray(0)
						' Open dialog
						CurveFitPlotFrm.ShowDialog
						' If user clicked OK, Save Cancel setting
						If Not (CurveFitPlotFrm.Cancelled) Then
							If ReportSettings.InputOK Then CType(Checkbox1(Records(index).InputOK), CheckBox).Checked = ReportSettings.CheckListboxVal
							' Get the name of the column
							Records(index).FilespecArray(0) = CurveFitPlotFrm.Frm.InString
						End If
					Catch
					End Try
					CurveFitPlotFrm.Dispose()
					
				' ProcId 73 opens ParetoFrm with an explicit FormType. No plot subtype or display
				' flag is restored, only the column string and the linked checkbox value.
				Case 73
					Cursor.Current = Cursors.WaitCursor
					Dim ParetoDialog As ParetoFrm = ParetoFrm
					ParetoDialog.FormType = Enums._FormType.ParetoFrm
					ParetoDialog.Frm.SPL.GraphicsInitType = 1
					ParetoDialog.Frm.InString = Records(index).FilespecArray(0)
					Try
						ReportSettings.InputOK = Records(index).InputOK > 0
						If ReportSettings.InputOK Then ReportSettings.CheckListboxVal = Records(Records(index).InputOK).FilespecArray(0)
						' Open dialog
						ParetoDialog.ShowDialog
						' If user clicked OK, Save Cancel setting
						If Not (ParetoDialog.Cancelled) Then
							If ReportSettings.InputOK Then CType(Checkbox1(Records(index).InputOK), CheckBox).Checked = ReportSettings.CheckListboxVal
							' Get the name of the column
							Records(index).FilespecArray(0) = ParetoDialog.Frm.InString
						End If
					Catch
					End Try
					ParetoDialog.Dispose()
					' Setting the local to Nothing drops only this method's reference; the form
					' itself was disposed on the line above.
					ParetoDialog = Nothing
					
				Case 71, 72
					Cursor.Current = Cursors.WaitCursor
					Dim BarChartDialog As BarChartFrm = BarChartFrm
					' Ids 71 and 72 open the same BarChartFrm and differ only in FormType. Here
					' the record's PlotSubType goes into BarChart.PlotType, not into SPL.PlotSubType.
					Select Case PlotType
						Case 71
							BarChartDialog.FormType = Enums._FormType.BarChartFrm1
						Case 72
							BarChartDialog.FormType = Enums._FormType.BarChartFrm2
					End Select
					BarChartDialog.BarChart.PlotType = Records(index).PlotSubType
					BarChartDialog.PlotIn.SPL.GraphicsInitType = 1
					BarChartDialog.PlotIn.InString = Records(index).FilespecArray(0)
					Try
						ReportSettings.InputOK = Records(index).InputOK > 0
						If ReportSettings.InputOK Then ReportSettings.CheckListboxVal = Records(Records(index).InputOK).FilespecArray(0)
						' Open dialog
						BarChartDialog.ShowDialog
						' If user clicked OK, Save Cancel setting
						If Not (BarChartDialog.Cancelled) Then
							If ReportSettings.InputOK Then CType(Checkbox1(Records(index).InputOK), CheckBox).Checked = ReportSettings.CheckListboxVal
							' Get the name of the column
							Records(index).FilespecArray(0) = BarChartDialog.PlotIn.InString
						End If
					Catch
					End Try
					BarChartDialog.Dispose()
					BarChartDialog = Nothing
					
				' Ids 56 and 57 share BarChart3DFrm and are told apart only by FormType. As with
				' the 2D bar chart, the record's PlotSubType goes into Plot.PlotType.
				Case 56, 57
					Cursor.Current = Cursors.WaitCursor
					Dim BarChart3DDialog As BarChart3DFrm = BarChart3DFrm
					Select Case PlotType
						Case 56
							BarChart3DDialog.FormType = Enums._FormType.BarChart3DFrm1
						Case 57
							BarChart3DDialog.FormType = Enums._FormType.BarChart3DFrm2
					End Select
					BarChart3DDialog.Plot.PlotType = Records(index).PlotSubType
					BarChart3DDialog.Frm.SPL.GraphicsInitType = 1
					BarChart3DDialog.Frm.InString = Records(index).FilespecArray(0)
					Try
						ReportSettings.InputOK = Records(index).InputOK > 0
						If ReportSettings.InputOK Then ReportSettings.CheckListboxVal = Records(Records(index).InputOK).FilespecArray(0)
						' Open dialog
						BarChart3DDialog.ShowDialog
						' If user clicked OK, Save Cancel setting
						If Not (BarChart3DDialog.Cancelled) Then
							If ReportSettings.InputOK Then CType(Checkbox1(Records(index).InputOK), CheckBox).Checked = ReportSettings.CheckListboxVal
							' Get the name of the column
							Records(index).FilespecArray(0) = BarChart3DDialog.Frm.InString
						End If
					Catch
					End Try
					BarChart3DDialog.Dispose()
					BarChart3DDialog = Nothing
					
				' ProcId 86 opens MosaicPlotFrm with a fixed FormType, and the subtype goes into
				' Plot.PlotType.
				Case 86
					
					Cursor.Current = Cursors.WaitCursor
					MosaicDialog = MosaicPlotFrm
					MosaicDialog.FormType = Enums._FormType.MosaicPlotFrm
					MosaicDialog.Plot.PlotType = Records(index).PlotSubType
					MosaicDialog.Frm.SPL.GraphicsInitType = 1
					
					MosaicDialog.Frm.InString = Records(index).FilespecArray(0)
					
					Try
						ReportSettings.InputOK = Records(index).InputOK > 0
						If ReportSettings.InputOK Then ReportSettings.CheckListboxVal = Records(Records(index).InputOK).FilespecArray(0)
						
						' Open dialog
						MosaicDialog.ShowDialog()
						
						' If user clicked OK, Save Cancel setting
						If Not (MosaicDialog.Cancelled) Then
							If ReportSettings.InputOK Then CType(Checkbox1(Records(index).InputOK), CheckBox).Checked = ReportSettings.CheckListboxVal
							' Get the name of the column
							Records(index).FilespecArray(0) = MosaicDialog.Frm.InString
						End If
					Catch
					End Try
					MosaicDialog.Dispose()
					MosaicDialog = Nothing
					
				' Fourteen ids share BoxPlotFrm and are told apart only by FormType. Each pair
				' maps its first id to a Frm1 type and its second to a Frm2 type: 61/62 BoxPlot,
				' 63/64 DensityPlot, 65/66 DotPlot, 67/68 ErrorBar, 81/82 Histogram, 69/70
				' Percentile, 95/96 Combo. For example, ProcId 82 sets FormType to HistogramFrm2.
				Case 61, 63, 65, 67, 81, 69, 62, 64, 66, 68, 82, 70, 95, 96
					Cursor.Current = Cursors.WaitCursor
					Dim BoxPlotDialog As BoxPlotFrm = BoxPlotFrm
					Select Case PlotType
						Case 61
							BoxPlotDialog.FormType = Enums._FormType.BoxPlotFrm1
						Case 63
							BoxPlotDialog.FormType = Enums._FormType.DensityPlotFrm1
						Case 65
							BoxPlotDialog.FormType = Enums._FormType.DotPlotFrm1
						Case 67
							BoxPlotDialog.FormType = Enums._FormType.ErrorBarFrm1
						Case 81
							BoxPlotDialog.FormType = Enums._FormType.HistogramFrm1
						Case 69
							BoxPlotDialog.FormType = Enums._FormType.PercentileFrm1
						Case 95
							BoxPlotDialog.FormType = Enums._FormType.ComboFrm1
						Case 62
							BoxPlotDialog.FormType = Enums._FormType.BoxPlotFrm2
						Case 64
							BoxPlotDialog.FormType = Enums._FormType.DensityPlotFrm2
						Case 66
							BoxPlotDialog.FormType = Enums._FormType.DotPlotFrm2
						Case 68
							BoxPlotDialog.FormType = Enums._FormType.ErrorBarFrm2
						Case 82
							BoxPlotDialog.FormType = Enums._FormType.HistogramFrm2
						Case 70
							BoxPlotDialog.FormType = Enums._FormType.PercentileFrm2
						Case 96
							BoxPlotDialog.FormType = Enums._FormType.ComboFrm2
					End Select
					' With ProcIdNum 391 or 392, ProcDataInputType is set to 4 and YErrorInputType
					' is read from Records(25).FilespecArray(0). Any other value sets only
					' YErrorInputType, to 1, and leaves ProcDataInputType unassigned here. No plot
					' subtype is restored for any id in this group.
					If ProcIdNum = 391 Or ProcIdNum = 392 Then
						BoxPlotDialog.BPStructureIn.SPL.ProcDataInputType = 4
						BoxPlotDialog.BPStructureIn.SPL.YErrorInputType = Records(25).FilespecArray(0)
					Else
						BoxPlotDialog.BPStructureIn.SPL.YErrorInputType = 1
					End If
					BoxPlotDialog.BPStructureIn.SPL.GraphicsInitType = 1
					
					' Input for this group lives in BPStructureIn rather than in Frm, and the
					' accepted string is read back from the same place after OK.
					BoxPlotDialog.BPStructureIn.InString = Records(index).FilespecArray(0)
					
					Try
						ReportSettings.InputOK = Records(index).InputOK > 0
						If ReportSettings.InputOK Then ReportSettings.CheckListboxVal = Records(Records(index).InputOK).FilespecArray(0)
						
						' Open dialog
						BoxPlotDialog.ShowDialog
						
						' If user clicked OK, Save Cancel setting
						If Not (BoxPlotDialog.Cancelled) Then
							If ReportSettings.InputOK Then CType(Checkbox1(Records(index).InputOK), CheckBox).Checked = ReportSettings.CheckListboxVal
							' Get the name of the column
							Records(index).FilespecArray(0) = BoxPlotDialog.BPStructureIn.InString
						End If
					Catch
					End Try
					BoxPlotDialog.Dispose()
					BoxPlotDialog = Nothing
					
				' ProcId 47 opens HistogramFrm. Unlike most branches it does not set the wait
				' cursor, and PlotSubType goes into Frm.SPL.
				Case 47
					' HistInitType is assigned through the default instance before that instance
					' is captured in HistogramDialog, so it reaches the same form that is shown.
					HistogramFrm.HistInitType = 1
					HistogramDialog = HistogramFrm
					HistogramDialog.Frm.SPL.PlotSubType = Records(index).PlotSubType
					HistogramDialog.Frm.SPL.GraphicsInitType = 1
					
					HistogramDialog.Frm.InString = Records(index).FilespecArray(0)
					
					Try
						
						ReportSettings.InputOK = Records(index).InputOK > 0
						If ReportSettings.InputOK Then ReportSettings.CheckListboxVal = Records(Records(index).InputOK).FilespecArray(0)
						' Open dialog
						HistogramFrm.ShowDialog
						
						' If user clicked OK, Save Cancel setting
						If Not (HistogramFrm.Cancelled) Then
							If ReportSettings.InputOK Then CType(Checkbox1(Records(index).InputOK), CheckBox).Checked = ReportSettings.CheckListboxVal
							' Get the name of the column
							Records(index).FilespecArray(0) = HistogramFrm.Frm.InString
						End If
					Catch
					End Try
					HistogramFrm.Dispose()
					
				' ProcId 83 opens RocPlotFrm, also without the wait cursor, and restores only the
				' column string and the linked checkbox value.
				Case 83
					RocPlotFrm.Frm.SPL.GraphicsInitType = 1
					
					RocPlotFrm.Frm.InString = Records(index).FilespecArray(0)
					Try
						ReportSettings.InputOK = Records(index).InputOK > 0
						If ReportSettings.InputOK Then ReportSettings.CheckListboxVal = Records(Records(index).InputOK).FilespecArray(0)
						' Open dialog
						RocPlotFrm.ShowDialog()
						' If user clicked OK, Save Cancel setting
						If Not (RocPlotFrm.Cancelled) Then
							If ReportSettings.InputOK Then CType(Checkbox1(Records(index).InputOK), CheckBox).Checked = ReportSettings.CheckListboxVal
							' Get the name of the column
							Records(index).FilespecArray(0) = RocPlotFrm.Frm.InString
						End If
					Catch
					End Try
					RocPlotFrm.Dispose()
					
				' ProcId 77 opens ECGDisplay2Frm. Apart from the linked value, it restores only
				' the column string.
				Case 77
					
					Cursor.Current = Cursors.WaitCursor
					ECGDisplay2Frm.Frm.SPL.GraphicsInitType = 1
					
					ECGDisplay2Frm.Frm.InString = Records(index).FilespecArray(0)
					Try
						ReportSettings.InputOK = Records(index).InputOK > 0
						If ReportSettings.InputOK Then ReportSettings.CheckListboxVal = Records(Records(index).InputOK).FilespecArray(0)
						' Open dialog
						ECGDisplay2Frm.ShowDialog()
						' If user clicked OK, Save Cancel setting
						If Not (ECGDisplay2Frm.Cancelled) Then
							If ReportSettings.InputOK Then CType(Checkbox1(Records(index).InputOK), CheckBox).Checked = ReportSettings.CheckListboxVal
							' Get the name of the column
							Records(index).FilespecArray(0) = ECGDisplay2Frm.Frm.InString
						End If
					Catch
					End Try
					ECGDisplay2Frm.Dispose()
					
				' ProcId 80 opens PassingBablokFrm and follows the same minimal pattern as ProcId
				' 77.
				Case 80
					
					Cursor.Current = Cursors.WaitCursor
					PassingBablokFrm.Frm.SPL.GraphicsInitType = 1
					PassingBablokFrm.Frm.InString = Records(index).FilespecArray(0)
					
					Try
						ReportSettings.InputOK = Records(index).InputOK > 0
						If ReportSettings.InputOK Then ReportSettings.CheckListboxVal = Records(Records(index).InputOK).FilespecArray(0)
						' Open dialog
						PassingBablokFrm.ShowDialog()
						
						' If user clicked OK, Save Cancel setting
						If Not (PassingBablokFrm.Cancelled) Then
							If ReportSettings.InputOK Then CType(Checkbox1(Records(index).InputOK), CheckBox).Checked = ReportSettings.CheckListboxVal
							Records(index).FilespecArray(0) = PassingBablokFrm.Frm.InString
						End If
					Catch
					End Try
					PassingBablokFrm.Dispose()
					
				' ProcId 84 opens ForestPlotFrm with a fixed FormType. PlotSubType goes into
				' Plot.PlotSubType and is assigned outside the Try.
				Case 84
					Cursor.Current = Cursors.WaitCursor
					Dim ForestPlotDialog As ForestPlotFrm = ForestPlotFrm
					ForestPlotDialog.FormType = Enums._FormType.ForestPlotFrm
					ForestPlotDialog.Frm.SPL.GraphicsInitType = 1
					ForestPlotDialog.Frm.InString = Records(index).FilespecArray(0)
					ForestPlotDialog.Plot.PlotSubType = Records(index).PlotSubType
					Try
						ReportSettings.InputOK = Records(index).InputOK > 0
						If ReportSettings.InputOK Then ReportSettings.CheckListboxVal = Records(Records(index).InputOK).FilespecArray(0)
						' Open dialog
						ForestPlotDialog.ShowDialog
						' If user clicked OK, Save Cancel setting
						If Not (ForestPlotDialog.Cancelled) Then
							If ReportSettings.InputOK Then CType(Checkbox1(Records(index).InputOK), CheckBox).Checked = ReportSettings.CheckListboxVal
							' Get the name of the column
							Records(index).FilespecArray(0) = ForestPlotDialog.Frm.InString
						End If
					Catch
					End Try
					ForestPlotDialog.Dispose()
					ForestPlotDialog = Nothing
					
				' ProcId 78 opens ContourPlotFrm. Input goes to ContourInput, the subtype to
				' ContourPlot.PlotSubType, and the accepted string is read back from ContourInput.
				Case 78
					
					Cursor.Current = Cursors.WaitCursor
					ContourDialog = ContourPlotFrm
					ContourDialog.ContourInput.SPL.GraphicsInitType = 1
					ContourDialog.ContourInput.InString = Records(index).FilespecArray(0)
					ContourDialog.ContourPlot.PlotSubType = Records(index).PlotSubType
					
					Try
						ReportSettings.InputOK = Records(index).InputOK > 0
						If ReportSettings.InputOK Then ReportSettings.CheckListboxVal = Records(Records(index).InputOK).FilespecArray(0)
						
						' Open dialog
						ContourDialog.ShowDialog
						' If user clicked OK, Save Cancel setting
						If Not (ContourDialog.Cancelled) Then
							If ReportSettings.InputOK Then CType(Checkbox1(Records(index).InputOK), CheckBox).Checked = ReportSettings.CheckListboxVal
							' Get the name of the column
							Records(index).FilespecArray(0) = ContourDialog.ContourInput.InString
						End If
					Catch
					End Try
					ContourDialog.Dispose()
					ContourDialog = Nothing
					
				' ProcId 79 opens KMPlotFrm. GraphicsInitType sits one level deeper, in
				' KMInParms.SpInParms, while InString is on KMInParms itself, and the subtype goes
				' to KMPlot.PlotType.
				Case 79
					
					Cursor.Current = Cursors.WaitCursor
					KMPlotFrm.KMInParms.SpInParms.GraphicsInitType = 1
					KMPlotFrm.KMInParms.InString = Records(index).FilespecArray(0)
					KMPlotFrm.KMPlot.PlotType = Records(index).PlotSubType
					Try
						ReportSettings.InputOK = Records(index).InputOK > 0
						If ReportSettings.InputOK Then ReportSettings.CheckListboxVal = Records(Records(index).InputOK).FilespecArray(0)
						' Open dialog
						KMPlotFrm.ShowDialog()
						' If user clicked OK, Save Cancel setting
						If Not (KMPlotFrm.Cancelled) Then
							If ReportSettings.InputOK Then CType(Checkbox1(Records(index).InputOK), CheckBox).Checked = ReportSettings.CheckListboxVal
							' Get the name of the column
							Records(index).FilespecArray(0) = KMPlotFrm.KMInParms.InString
						End If
					Catch
					End Try
					KMPlotFrm.Dispose()
					
				' ProcId 85 opens QCPlotFrm. Its input structure is InFm, and the subtype goes to
				' LineData.PlotType.
				Case 85
					
					Cursor.Current = Cursors.WaitCursor
					QCPlotFrm.InFm.SPL.GraphicsInitType = 1
					QCPlotFrm.InFm.InString = Records(index).FilespecArray(0)
					QCPlotFrm.LineData.PlotType = Records(index).PlotSubType
					Try
						ReportSettings.InputOK = Records(index).InputOK > 0
						If ReportSettings.InputOK Then ReportSettings.CheckListboxVal = Records(Records(index).InputOK).FilespecArray(0)
						' Open dialog
						QCPlotFrm.ShowDialog()
						' If user clicked OK, Save Cancel setting
						If Not (QCPlotFrm.Cancelled) Then
							If ReportSettings.InputOK Then CType(Checkbox1(Records(index).InputOK), CheckBox).Checked = ReportSettings.CheckListboxVal
							' Get the name of the column
							Records(index).FilespecArray(0) = QCPlotFrm.InFm.InString
						End If
					Catch
					End Try
					' This is the last branch. Any ProcId not listed falls through End Select, so
					' no dialog opens and the record is not changed.
					QCPlotFrm.Dispose()
			End Select
		End If
	End Sub
#End Region
End Class
End Namespace
