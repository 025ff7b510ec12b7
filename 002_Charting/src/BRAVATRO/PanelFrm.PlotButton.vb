Option Strict Off
Option Explicit On

Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class PanelFrm
	Inherits Form

#Region "Open Last File in Specific PlotType"
	''' <summary>
	''' Handles every saved-plot button in Button1. A button's position in Button1 is also its slot
	''' in Records, so the two arrays must stay aligned. Array.IndexOf returns -1 for a sender that
	''' is not in Button1.
	''' </summary>
	Private Sub OnPlotButtonClick(ByVal xHandler As Object, ByVal xEventArgs As EventArgs)
		
		Dim index As Integer
		Dim PlotType As Integer
		Dim FormName2 As ScatterPlotFrm1
		Dim FormName1 As ScatterPlotErrorFrm
		Dim FormName3 As ScatterPlot3DFrm
		Dim FormName34 As SurfacePlot3DFrm
		Dim FormName5 As HistogramFrm
		Dim FormName21 As ContourPlotFrm
		Dim FormName9 As MosaicPlotFrm
		
		'  Set variables
		index = Array.IndexOf(Button1, xHandler)
		
		' Only ReportSettings.Mode 0 reopens a dialog; in any other mode the click does nothing.
		If ReportSettings.Mode = 0 Then
			
			'  Get Plottype
			PlotType = Records(index).ProcId
			
			'  Select Case PlotType
			Select Case PlotType
				
				Case 46 ' Scatter
					Cursor.Current = Cursors.WaitCursor
					' ScatterPlotFrm1 used as a value is the form's default instance, so FormName2
					' and ScatterPlotFrm1 below refer to the same form. Everything the dialog
					' needs at load has to be assigned before ShowDialog.
					FormName2 = ScatterPlotFrm1
					FormName2.Frm.SPL.GraphicsInitType = 1
					FormName2.Frm.InString = Records(index).FilespecArray(0)
					' An exception anywhere in this block ends it without saving anything back,
					' and Dispose below still runs.
					Try
						With Records(index)
							ScatterPlotFrm1.Frm.SPL.PlotSubType = .PlotSubType
							ScatterPlotFrm1.Frm.SPL.ShowRadiusPct = .ShowRadiusPct
							ScatterPlotFrm1.Frm.SPL.ShowAlpha = .ShowAlpha
							ScatterPlotFrm1.Frm.SPL.ShowNoInt = .ShowNoInt
							' A positive InputOK names the linked record. Zero or less means no
							' check box is linked, and nothing is loaded or written back.
							' CheckListboxVal is filled from that record before the dialog opens,
							' and its value after the dialog closes is what goes to the check box.
							ReportSettings.InputOK = Records(index).InputOK > 0
							If ReportSettings.InputOK Then
								ReportSettings.CheckListboxVal = Records(.InputOK).FilespecArray(0)
							Else
								ReportSettings.InputOK = False
							End If
							' Open dialog
							Dim rv As DialogResult
							' ShowDialog blocks until the form closes. Whether to save is decided
							' by the form's CancelClick flag, not by the returned DialogResult.
							rv = ScatterPlotFrm1.ShowDialog
							' If user clicked OK, Save Cancel setting
							If Not (ScatterPlotFrm1.Cancelled) Then
								' Records(index).InputOK is used as an index twice: into Records
								' for the stored check state, and into Checkbox1 for the control
								' to update. A linked record and its check box therefore share the
								' same slot. This line and the next run only after OK, so a
								' cancelled dialog leaves both the check box and the stored
								' reference unchanged.
								If ReportSettings.InputOK Then CType(Checkbox1(Records(index).InputOK), CheckBox).Checked = ReportSettings.CheckListboxVal
								' Get the name of the column
								Records(index).FilespecArray(0) = ScatterPlotFrm1.Frm.InString
							End If
						End With
					Catch
					End Try
					' Disposing the default instance makes the next reference to ScatterPlotFrm1
					' create a new form. Each click therefore starts from the settings assigned
					' above, not from the previous session. InString has to be read back before
					' this point.
					ScatterPlotFrm1.Dispose()
					
				Case 54
					
					Cursor.Current = Cursors.WaitCursor
					FormName1 = ScatterPlotErrorFrm
					FormName1.Frm.SPL.GraphicsInitType = 1
					FormName1.Frm.InString = Records(index).FilespecArray(0)
					
					Try
						
						With Records(index)
							' This branch keys off the panel-wide ProcIdNum, not the clicked
							' record's ProcId. For 387 and 388 the input types come from the fixed
							' record slots 23, 20 and 22. Any other value falls back to 4, 1 and
							' 1.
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
							Dim rv As DialogResult
							rv = ScatterPlotErrorFrm.ShowDialog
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
					
				Case 94
					
					Cursor.Current = Cursors.WaitCursor
					' This dialog receives only PlotSubType and ShowRadiusPct from the record.
					' ShowAlpha and ShowNoInt keep the values the new form starts with.
					ECGDisplay1Frm.Frm.SPL.GraphicsInitType = 1
					ECGDisplay1Frm.Frm.InString = Records(index).FilespecArray(0)
					Try
						ECGDisplay1Frm.Frm.SPL.PlotSubType = Records(index).PlotSubType
						ECGDisplay1Frm.Frm.SPL.ShowRadiusPct = Records(index).ShowRadiusPct
						
						ReportSettings.InputOK = Records(index).InputOK > 0
						If ReportSettings.InputOK Then ReportSettings.CheckListboxVal = Records(Records(index).InputOK).FilespecArray(0)
						
						' Open dialog
						Dim rv As DialogResult
						rv = ECGDisplay1Frm.ShowDialog
						' If user clicked OK, Save Cancel setting
						If Not (ECGDisplay1Frm.Cancelled) Then
							If ReportSettings.InputOK Then CType(Checkbox1(Records(index).InputOK), CheckBox).Checked = ReportSettings.CheckListboxVal
							' Get the name of the column
							Records(index).FilespecArray(0) = ECGDisplay1Frm.Frm.InString
						End If
					Catch
					End Try
					ECGDisplay1Frm.Dispose()
					
				' Id 50 opens the same scatter dialog as id 46, with the same settings copied from
				' the record.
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
							ReportSettings.InputOK = .InputOK > 0
							If ReportSettings.InputOK Then ReportSettings.CheckListboxVal = Records(.InputOK).FilespecArray(0)
							' Open dialog
							Dim rv As DialogResult
							rv = ScatterPlotFrm1.ShowDialog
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
					
				Case 52
					
					Cursor.Current = Cursors.WaitCursor
					FormName3 = ScatterPlot3DFrm
					FormName3.Frm.SPL.GraphicsInitType = 1
					FormName3.Frm.InString = Records(index).FilespecArray(0)
					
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
							Dim rv As DialogResult
							rv = ScatterPlot3DFrm.ShowDialog
							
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
					
				Case 53
					Cursor.Current = Cursors.WaitCursor
					FormName34 = SurfacePlot3DFrm
					FormName34.Frm.SPL.GraphicsInitType = 1
					FormName34.Frm.InString = Records(index).FilespecArray(0)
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
							Dim rv As DialogResult
							rv = SurfacePlot3DFrm.ShowDialog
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
					
				Case 58
					Cursor.Current = Cursors.WaitCursor
					RegressionPlotFrm.Frm.SPL.GraphicsInitType = 1
					' The regression dialogs take PlotSubType and ShowNoInt but not ShowAlpha.
					RegressionPlotFrm.Frm.SPL.PlotSubType = Records(index).PlotSubType
					RegressionPlotFrm.Frm.SPL.ShowNoInt = Records(index).ShowNoInt
					RegressionPlotFrm.Frm.InString = Records(index).FilespecArray(0)
					Try
						RegressionPlotFrm.Frm.SPL.ShowRadiusPct = Records(index).ShowRadiusPct
						ReportSettings.InputOK = Records(index).InputOK > 0
						If ReportSettings.InputOK Then ReportSettings.CheckListboxVal = Records(Records(index).InputOK).FilespecArray(0)
						' Open dialog
						Dim rv As DialogResult
						rv = RegressionPlotFrm.ShowDialog
						' If user clicked OK, Save Cancel setting
						If Not (RegressionPlotFrm.Cancelled) Then
							If ReportSettings.InputOK Then CType(Checkbox1(Records(index).InputOK), CheckBox).Checked = ReportSettings.CheckListboxVal
							' Get the name of the column
							Records(index).FilespecArray(0) = RegressionPlotFrm.Frm.InString
						End If
					Catch
					End Try
					RegressionPlotFrm.Dispose()
					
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
						Dim rv As DialogResult
						rv = RegressionPlot2Frm.ShowDialog
						' If user clicked OK, Save Cancel setting
						If Not (RegressionPlot2Frm.Cancelled) Then
							If ReportSettings.InputOK Then CType(Checkbox1(Records(index).InputOK), CheckBox).Checked = ReportSettings.CheckListboxVal
							' Get the name of the column
							Records(index).FilespecArray(0) = RegressionPlot2Frm.Frm.InString
						End If
					Catch
					End Try
					RegressionPlot2Frm.Dispose()
					
				Case 60
					Cursor.Current = Cursors.WaitCursor
					CurveFitPlotFrm.Frm.SPL.GraphicsInitType = 1
					' The curve fit dialog takes PlotSubType but not ShowAlpha or ShowNoInt.
					CurveFitPlotFrm.Frm.SPL.PlotSubType = Records(index).PlotSubType
					CurveFitPlotFrm.Frm.InString = Records(index).FilespecArray(0)
					Try
						CurveFitPlotFrm.Frm.SPL.ShowRadiusPct = Records(index).ShowRadiusPct
						ReportSettings.InputOK = Records(index).InputOK > 0
						If ReportSettings.InputOK Then ReportSettings.CheckListboxVal = Records(Records(index).InputOK).FilespecArray(0)
						' Open dialog
						Dim rv As DialogResult
						rv = CurveFitPlotFrm.ShowDialog
						' If user clicked OK, Save Cancel setting
						If Not (CurveFitPlotFrm.Cancelled) Then
							If ReportSettings.InputOK Then CType(Checkbox1(Records(index).InputOK), CheckBox).Checked = ReportSettings.CheckListboxVal
							' Get the name of the column
							Records(index).FilespecArray(0) = CurveFitPlotFrm.Frm.InString
						End If
					Catch
					End Try
					CurveFitPlotFrm.Dispose()
					
				Case 73
					Cursor.Current = Cursors.WaitCursor
					Dim FormName17 As ParetoFrm = ParetoFrm
					' The Pareto dialog gets no plot subtype from the record. Only FormType, the
					' init type and the data reference are set.
					FormName17.FormType = Enums._FormType.ParetoFrm
					FormName17.Frm.SPL.GraphicsInitType = 1
					FormName17.Frm.InString = Records(index).FilespecArray(0)
					Try
						ReportSettings.InputOK = Records(index).InputOK > 0
						If ReportSettings.InputOK Then ReportSettings.CheckListboxVal = Records(Records(index).InputOK).FilespecArray(0)
						' Open dialog
						Dim rv As DialogResult
						rv = FormName17.ShowDialog
						' If user clicked OK, Save Cancel setting
						If Not (FormName17.Cancelled) Then
							If ReportSettings.InputOK Then CType(Checkbox1(Records(index).InputOK), CheckBox).Checked = ReportSettings.CheckListboxVal
							' Get the name of the column
							Records(index).FilespecArray(0) = FormName17.Frm.InString
						End If
					Catch
					End Try
					FormName17.Dispose()
					FormName17 = Nothing
					
				Case 71, 72
					Cursor.Current = Cursors.WaitCursor
					Dim FormName20 As BarChartFrm = BarChartFrm
					' Ids 71 and 72 open the same BarChartFrm and differ only in FormType. Here
					' the record's PlotSubType goes into BarChart.PlotType, not into SPL.PlotSubType.
					Select Case PlotType
						Case 71
							FormName20.FormType = Enums._FormType.BarChartFrm1
						Case 72
							FormName20.FormType = Enums._FormType.BarChartFrm2
					End Select
					FormName20.BarChart.PlotType = Records(index).PlotSubType
					FormName20.PlotIn.SPL.GraphicsInitType = 1
					FormName20.PlotIn.InString = Records(index).FilespecArray(0)
					Try
						ReportSettings.InputOK = Records(index).InputOK > 0
						If ReportSettings.InputOK Then ReportSettings.CheckListboxVal = Records(Records(index).InputOK).FilespecArray(0)
						' Open dialog
						Dim rv As DialogResult
						rv = FormName20.ShowDialog
						' If user clicked OK, Save Cancel setting
						If Not (FormName20.Cancelled) Then
							If ReportSettings.InputOK Then CType(Checkbox1(Records(index).InputOK), CheckBox).Checked = ReportSettings.CheckListboxVal
							' Get the name of the column
							Records(index).FilespecArray(0) = FormName20.PlotIn.InString
						End If
					Catch
					End Try
					FormName20.Dispose()
					FormName20 = Nothing
					
				Case 56, 57
					Cursor.Current = Cursors.WaitCursor
					Dim FormName22 As BarChart3DFrm = BarChart3DFrm
					' Ids 56 and 57 share BarChart3DFrm in the same way, differing only in
					' FormType.
					Select Case PlotType
						Case 56
							FormName22.FormType = Enums._FormType.BarChart3DFrm1
						Case 57
							FormName22.FormType = Enums._FormType.BarChart3DFrm2
					End Select
					FormName22.Plot.PlotType = Records(index).PlotSubType
					FormName22.Frm.SPL.GraphicsInitType = 1
					FormName22.Frm.InString = Records(index).FilespecArray(0)
					Try
						ReportSettings.InputOK = Records(index).InputOK > 0
						If ReportSettings.InputOK Then ReportSettings.CheckListboxVal = Records(Records(index).InputOK).FilespecArray(0)
						' Open dialog
						Dim rv As DialogResult
						rv = FormName22.ShowDialog
						' If user clicked OK, Save Cancel setting
						If Not (FormName22.Cancelled) Then
							If ReportSettings.InputOK Then CType(Checkbox1(Records(index).InputOK), CheckBox).Checked = ReportSettings.CheckListboxVal
							' Get the name of the column
							Records(index).FilespecArray(0) = FormName22.Frm.InString
						End If
					Catch
					End Try
					FormName22.Dispose()
					FormName22 = Nothing
					
				Case 86
					
					Cursor.Current = Cursors.WaitCursor
					FormName9 = MosaicPlotFrm
					FormName9.FormType = Enums._FormType.MosaicPlotFrm
					FormName9.Plot.PlotType = Records(index).PlotSubType
					FormName9.Frm.SPL.GraphicsInitType = 1
					
					FormName9.Frm.InString = Records(index).FilespecArray(0)
					
					Try
						ReportSettings.InputOK = Records(index).InputOK > 0
						If ReportSettings.InputOK Then ReportSettings.CheckListboxVal = Records(Records(index).InputOK).FilespecArray(0)
						
						' Open dialog
						Dim rv As DialogResult
						rv = FormName9.ShowDialog()
						
						' If user clicked OK, Save Cancel setting
						If Not (FormName9.Cancelled) Then
							If ReportSettings.InputOK Then CType(Checkbox1(Records(index).InputOK), CheckBox).Checked = ReportSettings.CheckListboxVal
							' Get the name of the column
							Records(index).FilespecArray(0) = FormName9.Frm.InString
						End If
					Catch
					End Try
					FormName9.Dispose()
					FormName9 = Nothing
					
				' Fourteen plot ids share BoxPlotFrm, and FormType picks the variant. An odd id
				' selects the Frm1 type and the following even id the Frm2 type; for example, 63
				' gives DensityPlotFrm1 and 64 gives DensityPlotFrm2.
				Case 61, 63, 65, 67, 81, 69, 62, 64, 66, 68, 82, 70, 95, 96
					Cursor.Current = Cursors.WaitCursor
					Dim FormName19 As BoxPlotFrm = BoxPlotFrm
					Select Case PlotType
						Case 61
							FormName19.FormType = Enums._FormType.BoxPlotFrm1
						Case 63
							FormName19.FormType = Enums._FormType.DensityPlotFrm1
						Case 65
							FormName19.FormType = Enums._FormType.DotPlotFrm1
						Case 67
							FormName19.FormType = Enums._FormType.ErrorBarFrm1
						Case 81
							FormName19.FormType = Enums._FormType.HistogramFrm1
						Case 69
							FormName19.FormType = Enums._FormType.PercentileFrm1
						Case 95
							FormName19.FormType = Enums._FormType.ComboFrm1
						Case 62
							FormName19.FormType = Enums._FormType.BoxPlotFrm2
						Case 64
							FormName19.FormType = Enums._FormType.DensityPlotFrm2
						Case 66
							FormName19.FormType = Enums._FormType.DotPlotFrm2
						Case 68
							FormName19.FormType = Enums._FormType.ErrorBarFrm2
						Case 82
							FormName19.FormType = Enums._FormType.HistogramFrm2
						Case 70
							FormName19.FormType = Enums._FormType.PercentileFrm2
						Case 96
							FormName19.FormType = Enums._FormType.ComboFrm2
					End Select
					' For ProcIdNum 391 or 392, the Y error input type comes from record slot 25
					' and ProcDataInputType is set to 4. Otherwise ProcDataInputType keeps
					' whatever the form starts with.
					If ProcIdNum = 391 Or ProcIdNum = 392 Then
						FormName19.BPStructureIn.SPL.ProcDataInputType = 4
						FormName19.BPStructureIn.SPL.YErrorInputType = Records(25).FilespecArray(0)
					Else
						FormName19.BPStructureIn.SPL.YErrorInputType = 1
					End If
					FormName19.BPStructureIn.SPL.GraphicsInitType = 1
					
					FormName19.BPStructureIn.InString = Records(index).FilespecArray(0)
					
					Try
						ReportSettings.InputOK = Records(index).InputOK > 0
						If ReportSettings.InputOK Then ReportSettings.CheckListboxVal = Records(Records(index).InputOK).FilespecArray(0)
						
						' Open dialog
						Dim rv As DialogResult
						rv = FormName19.ShowDialog
						
						' If user clicked OK, Save Cancel setting
						If Not (FormName19.Cancelled) Then
							If ReportSettings.InputOK Then CType(Checkbox1(Records(index).InputOK), CheckBox).Checked = ReportSettings.CheckListboxVal
							' Get the name of the column
							Records(index).FilespecArray(0) = FormName19.BPStructureIn.InString
						End If
					Catch
					End Try
					FormName19.Dispose()
					FormName19 = Nothing
					
				Case 47
					' HistInitType is assigned through the default instance before that instance
					' is captured in FormName5, so it reaches the same form that is shown.
					HistogramFrm.HistInitType = 1
					FormName5 = HistogramFrm
					FormName5.Frm.SPL.PlotSubType = Records(index).PlotSubType
					FormName5.Frm.SPL.GraphicsInitType = 1
					
					FormName5.Frm.InString = Records(index).FilespecArray(0)
					
					Try
						
						ReportSettings.InputOK = Records(index).InputOK > 0
						If ReportSettings.InputOK Then ReportSettings.CheckListboxVal = Records(Records(index).InputOK).FilespecArray(0)
						' Open dialog
						Dim rv As DialogResult = HistogramFrm.ShowDialog
						
						' If user clicked OK, Save Cancel setting
						If Not (HistogramFrm.Cancelled) Then
							If ReportSettings.InputOK Then CType(Checkbox1(Records(index).InputOK), CheckBox).Checked = ReportSettings.CheckListboxVal
							' Get the name of the column
							Records(index).FilespecArray(0) = HistogramFrm.Frm.InString
						End If
					Catch
					End Try
					HistogramFrm.Dispose()
					
				Case 83
					RocPlotFrm.Frm.SPL.GraphicsInitType = 1
					
					RocPlotFrm.Frm.InString = Records(index).FilespecArray(0)
					Try
						ReportSettings.InputOK = Records(index).InputOK > 0
						If ReportSettings.InputOK Then ReportSettings.CheckListboxVal = Records(Records(index).InputOK).FilespecArray(0)
						' Open dialog
						Dim rv As DialogResult
						rv = RocPlotFrm.ShowDialog()
						' If user clicked OK, Save Cancel setting
						If Not (RocPlotFrm.Cancelled) Then
							If ReportSettings.InputOK Then CType(Checkbox1(Records(index).InputOK), CheckBox).Checked = ReportSettings.CheckListboxVal
							' Get the name of the column
							Records(index).FilespecArray(0) = RocPlotFrm.Frm.InString
						End If
					Catch
					End Try
					RocPlotFrm.Dispose()
					
				Case 77
					
					Cursor.Current = Cursors.WaitCursor
					ECGDisplay2Frm.Frm.SPL.GraphicsInitType = 1
					
					ECGDisplay2Frm.Frm.InString = Records(index).FilespecArray(0)
					Try
						ReportSettings.InputOK = Records(index).InputOK > 0
						If ReportSettings.InputOK Then ReportSettings.CheckListboxVal = Records(Records(index).InputOK).FilespecArray(0)
						' Open dialog
						Dim rv As DialogResult
						rv = ECGDisplay2Frm.ShowDialog()
						' If user clicked OK, Save Cancel setting
						If Not (ECGDisplay2Frm.Cancelled) Then
							If ReportSettings.InputOK Then CType(Checkbox1(Records(index).InputOK), CheckBox).Checked = ReportSettings.CheckListboxVal
							' Get the name of the column
							Records(index).FilespecArray(0) = ECGDisplay2Frm.Frm.InString
						End If
					Catch
					End Try
					ECGDisplay2Frm.Dispose()
					
				Case 80
					
					Cursor.Current = Cursors.WaitCursor
					PassingBablokFrm.Frm.SPL.GraphicsInitType = 1
					PassingBablokFrm.Frm.InString = Records(index).FilespecArray(0)
					
					Try
						ReportSettings.InputOK = Records(index).InputOK > 0
						If ReportSettings.InputOK Then ReportSettings.CheckListboxVal = Records(Records(index).InputOK).FilespecArray(0)
						' Open dialog
						Dim rv As DialogResult
						rv = PassingBablokFrm.ShowDialog()
						
						' If user clicked OK, Save Cancel setting
						If Not (PassingBablokFrm.Cancelled) Then
							If ReportSettings.InputOK Then CType(Checkbox1(Records(index).InputOK), CheckBox).Checked = ReportSettings.CheckListboxVal
							' Only the first FilespecArray entry of the clicked record is written
							' back; other entries stay as loaded.
							Records(index).FilespecArray(0) = PassingBablokFrm.Frm.InString
						End If
					Catch
					End Try
					PassingBablokFrm.Dispose()
					
				Case 84
					Cursor.Current = Cursors.WaitCursor
					Dim FormName24 As ForestPlotFrm = ForestPlotFrm
					FormName24.FormType = Enums._FormType.ForestPlotFrm
					FormName24.Frm.SPL.GraphicsInitType = 1
					FormName24.Frm.InString = Records(index).FilespecArray(0)
					' The forest plot stores the record's PlotSubType in Plot.PlotSubType, while
					' the Kaplan-Meier, QC, mosaic and bar chart branches use Plot.PlotType.
					FormName24.Plot.PlotSubType = Records(index).PlotSubType
					Try
						ReportSettings.InputOK = Records(index).InputOK > 0
						If ReportSettings.InputOK Then ReportSettings.CheckListboxVal = Records(Records(index).InputOK).FilespecArray(0)
						' Open dialog
						Dim rv As DialogResult
						rv = FormName24.ShowDialog
						' If user clicked OK, Save Cancel setting
						If Not (FormName24.Cancelled) Then
							If ReportSettings.InputOK Then CType(Checkbox1(Records(index).InputOK), CheckBox).Checked = ReportSettings.CheckListboxVal
							' Get the name of the column
							Records(index).FilespecArray(0) = FormName24.Frm.InString
						End If
					Catch
					End Try
					FormName24.Dispose()
					FormName24 = Nothing
					
				Case 78
					
					Cursor.Current = Cursors.WaitCursor
					FormName21 = ContourPlotFrm
					FormName21.ContourInput.SPL.GraphicsInitType = 1
					FormName21.ContourInput.InString = Records(index).FilespecArray(0)
					FormName21.ContourPlot.PlotSubType = Records(index).PlotSubType
					
					Try
						ReportSettings.InputOK = Records(index).InputOK > 0
						If ReportSettings.InputOK Then ReportSettings.CheckListboxVal = Records(Records(index).InputOK).FilespecArray(0)
						
						' Open dialog
						Dim rv As DialogResult
						rv = FormName21.ShowDialog
						' If user clicked OK, Save Cancel setting
						If Not (FormName21.Cancelled) Then
							If ReportSettings.InputOK Then CType(Checkbox1(Records(index).InputOK), CheckBox).Checked = ReportSettings.CheckListboxVal
							' Get the name of the column
							Records(index).FilespecArray(0) = FormName21.ContourInput.InString
						End If
					Catch
					End Try
					FormName21.Dispose()
					FormName21 = Nothing
					
				Case 79
					
					Cursor.Current = Cursors.WaitCursor
					KMPlotFrm.KMInParms.SpInParms.GraphicsInitType = 1
					KMPlotFrm.KMInParms.InString = Records(index).FilespecArray(0)
					KMPlotFrm.KMPlot.PlotType = Records(index).PlotSubType
					Try
						ReportSettings.InputOK = Records(index).InputOK > 0
						If ReportSettings.InputOK Then ReportSettings.CheckListboxVal = Records(Records(index).InputOK).FilespecArray(0)
						' Open dialog
						Dim rv As DialogResult
						rv = KMPlotFrm.ShowDialog()
						' If user clicked OK, Save Cancel setting
						If Not (KMPlotFrm.Cancelled) Then
							If ReportSettings.InputOK Then CType(Checkbox1(Records(index).InputOK), CheckBox).Checked = ReportSettings.CheckListboxVal
							' Get the name of the column
							Records(index).FilespecArray(0) = KMPlotFrm.KMInParms.InString
						End If
					Catch
					End Try
					KMPlotFrm.Dispose()
					
				Case 85
					
					Cursor.Current = Cursors.WaitCursor
					QCPlotFrm.InFm.SPL.GraphicsInitType = 1
					QCPlotFrm.InFm.InString = Records(index).FilespecArray(0)
					QCPlotFrm.LineData.PlotType = Records(index).PlotSubType
					Try
						ReportSettings.InputOK = Records(index).InputOK > 0
						If ReportSettings.InputOK Then ReportSettings.CheckListboxVal = Records(Records(index).InputOK).FilespecArray(0)
						' Open dialog
						Dim rv As DialogResult
						rv = QCPlotFrm.ShowDialog()
						' If user clicked OK, Save Cancel setting
						If Not (QCPlotFrm.Cancelled) Then
							If ReportSettings.InputOK Then CType(Checkbox1(Records(index).InputOK), CheckBox).Checked = ReportSettings.CheckListboxVal
							' Get the name of the column
							Records(index).FilespecArray(0) = QCPlotFrm.InFm.InString
						End If
					Catch
					End Try
					QCPlotFrm.Dispose()
			End Select
		End If
	End Sub
#End Region
End Class
End Namespace
