' Fits count regression models, either as one fit over every column or by a forward subset search
' over terms. When SSType is 0, an optional stepwise pass first refits the model once per term
' with that term left out. Then the full model is fitted and an output layout is read. Otherwise
' terms are added one at a time, and SSType 2 also tries swaps after each addition. The search
' keeps its state in _currentModel, _bestModel, _activeXCount, SubsetSums and _detailSteps, and
' FitCountModel writes each fit back into the model it is given.
Option Strict Off
Option Explicit On

Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class GeoRegCode

	Private Sub RunRegression(ByRef reg as GeoRegSumType, ByRef Mdl As GeoSubModelType)
		Dim i As Integer
		Dim Ix As Integer
		Dim X As Integer
		Dim LogLikeBest As Double
		Dim SSSavLim As Integer
		Dim NumOldVars As Integer
		Dim Numx As Integer
		Dim Vx As Integer
		Dim ThisVarOut As Integer
		Dim VI As Integer
        ' SSType 0 fits all columns at once, and any other value runs the subset search.
        If reg.SSType = 0 Then
			ReDim reg.Status(reg.Mdl.NumXs)
			Mdl.NumActiveXs = reg.Mdl.NumXs
			If _isStepwise <> 0 Then
				' Each term is left out in turn, and IXD keeps the columns whose Term differs from
				' i. With 5 columns where column 3 belongs to term 2, the pass for i = 2 fits 4
				' columns.
				For i = 1 + reg.Mdl.Intercept To reg.Mdl.NumTerms
					AppHelpers.Tick()

					_currentModel = Mdl.Clone
					ReDim _currentModel.IXD(reg.Mdl.NumXs)
					Ix = 0
					For X = 1 To reg.Mdl.NumXs
						If reg.Mdl.df(X).Term <> i Then
							Ix = Ix + 1
							_currentModel.IXD(Ix) = X
						End If
					Next X
					_currentModel.NumActiveXs = Ix

					FitCountModel(reg, _currentModel, _dataPoints, _panelForm)

					reg.Mdl.Terms(i).LogLike = _currentModel.LogLike

				Next i
			End If

			' The full fit comes after the leave-one-out passes, so Mdl ends with the complete
			' model's results.
			FitCountModel(reg, Mdl, _dataPoints, _panelForm)
			If Len(reg.FormError) > 0 Then Exit Sub
			reg.Iterations = Mdl.Iterations
			reg.LogLike = Mdl.LogLike

			PrepareOutput(reg)
			If Len(reg.FormError) > 0 Then Exit Sub
			' ReDim clears Status, then every column is marked active.
			ReDim reg.Status(reg.Mdl.NumXs)
			For X = 1 To reg.Mdl.NumXs
				reg.Status(X) = 1
			Next X
		Else
			' In the subset search, Status is indexed by term rather than by column.
			ReDim reg.Status(reg.Mdl.NumTerms)

			If reg.SSMaxVars > reg.Mdl.NumTerms Then reg.SSMaxVars = reg.Mdl.NumTerms

			' _detailSteps starts with 101 slots and grows by 50 whenever _numSubTerms passes the
			' limit.
			SSSavLim = 100
			_numSubTerms = 0 'Total records saved
			ReDim _detailSteps(SSSavLim)
			ReDim SubsetSums(reg.SSMaxVars + 1)

			_currentModel = Mdl.Clone

			' With an intercept, term 1 always stays in, and its subset row takes the null
			' log-likelihood LogLike0.
			If reg.Mdl.Intercept Then
				'Force the first variable to be intercept
				reg.Status(1) = 1
				Mdl.IXD(1) = 1
				SubsetSums(1).NumTerms = 1
				SubsetSums(1).NumXs = 1
				SubsetSums(1).LogLike = reg.LogLike0
			End If
			_bestModel = Mdl.Clone
			_bestModel.NumActiveXs = reg.Mdl.Intercept
			_bestModel.LLBest = reg.LogLike0

			' This starts near the lowest Double, so the first fitted candidate always becomes the
			' best.
			LogLikeBest = -1.7E+308

			' Numx is the term count after this pass adds a term. LogLikeBest is never reset, so a
			' term enters only if it beats every earlier fit.
			For Numx = reg.Mdl.Intercept + 1 To reg.SSMaxVars
				_bestVariable = 0
				' SelectActiveXs lists the active columns in IXD and returns their count in
				' _activeXCount, and each candidate's columns are written after them.
				ModelFitter.SelectActiveXs(reg.Mdl, _currentModel.IXD, reg.Status, _activeXCount)
				NumOldVars = 0
				For Vx = reg.Mdl.Intercept + 1 To reg.Mdl.NumTerms
					If ModelFitter.IsTermAddable(Vx, reg.Hierarchical, reg.Mdl, reg.Status) = 1 Then
						Ix = _activeXCount
						' The previous candidate's columns are cleared first. With 3 active
						' columns and a prior 2-df candidate, IXD(4) and IXD(5) are zeroed, and
						' then a 1-df term fills IXD(4), giving NumActiveXs 4.
						If NumOldVars > 0 Then
							For i = 1 To NumOldVars
								Ix = Ix + 1
								_currentModel.IXD(Ix) = 0
							Next i
						End If

						Ix = _activeXCount
						NumOldVars = reg.Mdl.Terms(Vx).NumDF
						For i = 1 To NumOldVars
							Ix = Ix + 1
							_currentModel.IXD(Ix) = reg.Mdl.Terms(Vx).df(i)
						Next i
						_currentModel.NumActiveXs = Ix

						FitCountModel(reg, _currentModel, _dataPoints, _panelForm)
						If reg.Mdl.Intercept = 1 Then
							If _numSubTerms = 0 Then
								'Only do the 1 intercept variable once
								_numSubTerms = 1
								_detailSteps(_numSubTerms).Action = 1
								_detailSteps(_numSubTerms).Varin = 1
								_detailSteps(_numSubTerms).LogLike = reg.LogLike0
								_detailSteps(_numSubTerms).MX = 1
								_detailSteps(_numSubTerms).NumTerms = 1
								SubsetSums(1).LogLike = reg.LogLike0
								SubsetSums(1).NumTerms = 1
								SubsetSums(1).NumXs = 1
							End If
						End If
						'Find the best model with each number of variables
						If LogLikeBest < _currentModel.LogLike Then
							LogLikeBest = _currentModel.LogLike
							'The best variable to add next is _bestVariable
							_bestVariable = Vx
							SubsetSums(Numx).LogLike = _currentModel.LogLike
							SubsetSums(Numx).NumTerms = Numx
							SubsetSums(Numx).NumXs = _currentModel.NumActiveXs
							SubsetSums(Numx).AIC1 = _currentModel.AIC1
							SubsetSums(Numx).AICn = _currentModel.AICn
							SubsetSums(Numx).Deviance = _currentModel.Deviance
							SubsetSums(Numx).R2 = _currentModel.R2
							'Save if the best so far
							_bestModel = _currentModel.Clone
						End If

					End If
				Next Vx
				'Check to see if the best variable is good enough to add
				If _bestVariable = 0 Then
					_currentModel = _bestModel.Clone
					Exit For
				Else
					_numSubTerms = _numSubTerms + 1
					If _numSubTerms > SSSavLim Then
						SSSavLim = SSSavLim + 50
						ReDim Preserve _detailSteps(SSSavLim)
					End If
					_detailSteps(_numSubTerms).Action = 1
					_detailSteps(_numSubTerms).Varin = _bestVariable
					_detailSteps(_numSubTerms).LogLike = LogLikeBest
					_detailSteps(_numSubTerms).MX = _bestModel.NumActiveXs
					_detailSteps(_numSubTerms).NumTerms = Numx

					reg.Status(_bestVariable) = 1
					_currentModel = _bestModel.Clone

					' SSType 2 tries swaps once more than intercept plus one column is active.
					' Each removable term is taken out and every other addable term tried. The
					' first that raises LogLikeBest is kept and logged as Action 2, and passes
					' repeat while any swap succeeds.
					If _currentModel.NumActiveXs > reg.Mdl.Intercept + 1 And reg.SSType = 2 Then
						Do
							_elementCount = 0
							For Vx = reg.Mdl.Intercept + 1 To reg.Mdl.NumTerms
								If ModelFitter.IsTermRemovable(Vx, reg.Hierarchical, reg.Mdl, reg.Status) = 1 Then
									ThisVarOut = 0
									reg.Status(Vx) = 0
									For VI = reg.Mdl.Intercept + 1 To reg.Mdl.NumTerms
										If ModelFitter.IsTermAddable(VI, reg.Hierarchical, reg.Mdl, reg.Status) = 1 And VI <> Vx Then
											reg.Status(VI) = 1
											ModelFitter.SelectActiveXs(reg.Mdl, _currentModel.IXD, reg.Status, _activeXCount)
											_currentModel.NumActiveXs = _activeXCount

											FitCountModel(reg, _currentModel, _dataPoints, _panelForm)
											If LogLikeBest < _currentModel.LogLike Then
												_bestModel = _currentModel.Clone
												LogLikeBest = _currentModel.LogLike

												'We found at least one variable which when entered has MLike>LogLikeBest
												ThisVarOut = VI
												_elementCount = 1

												SubsetSums(Numx).LogLike = _currentModel.LogLike
												SubsetSums(Numx).NumTerms = Numx
												SubsetSums(Numx).NumXs = _currentModel.NumActiveXs
												SubsetSums(Numx).AIC1 = _currentModel.AIC1
												SubsetSums(Numx).AICn = _currentModel.AICn
												SubsetSums(Numx).Deviance = _currentModel.Deviance
												SubsetSums(Numx).R2 = _currentModel.R2
												_numSubTerms = _numSubTerms + 1
												If _numSubTerms > SSSavLim Then
													SSSavLim = SSSavLim + 50
													ReDim Preserve _detailSteps(SSSavLim)
												End If
												_detailSteps(_numSubTerms).Action = 2
												_detailSteps(_numSubTerms).Varin = VI
												_detailSteps(_numSubTerms).VarOut = Vx
												_detailSteps(_numSubTerms).LogLike = _currentModel.LogLike
												_detailSteps(_numSubTerms).MX = _currentModel.NumActiveXs
												_detailSteps(_numSubTerms).NumTerms = Numx
												_detailSteps(_numSubTerms).AIC1 = _currentModel.AIC1
												_detailSteps(_numSubTerms).AICn = _currentModel.AICn
												_detailSteps(_numSubTerms).Deviance = _currentModel.Deviance
												_detailSteps(_numSubTerms).R2 = _currentModel.R2
												Exit For
											Else
												' The candidate did not improve the fit, so it is
												' cleared and the model rolled back.
												reg.Status(VI) = 0
												_currentModel = _bestModel.Clone
											End If
										End If
									Next VI
									' No replacement was accepted, so the removed term goes back
									' in.
									If ThisVarOut = 0 Then reg.Status(Vx) = 1
								End If
							Next Vx
						Loop While _elementCount = 1
					End If

					_currentModel.LLBest = LogLikeBest
					_bestModel.LLBest = LogLikeBest
				End If
			Next Numx

			' The best model is refitted so that Mdl carries its full fit statistics.
			_currentModel = _bestModel.Clone
			FitCountModel(reg, _currentModel, _dataPoints, _panelForm)
			Mdl = _currentModel.Clone
			reg.Iterations = Mdl.Iterations
			reg.LogLike = Mdl.LogLike
            ' R2 is the gain of LLBest over the null, relative to the maximum's gain. With
            ' LogLike0 -100, LogLikeMax -40 and LLBest -70, this gives 30/60 = 0.5. It is zero
            ' when LogLikeMax is not above LogLike0, which avoids dividing by zero.
            If reg.LogLike0 < reg.LogLikeMax Then
				reg.R2 = Math.Abs((Mdl.LLBest - reg.LogLike0) / Math.Abs(reg.LogLikeMax - reg.LogLike0))
				Mdl.R2 = reg.R2
			Else
				reg.R2 = 0.0
				Mdl.R2 = 0.0
			End If
		End If

	End Sub


	''' <summary>
	''' Sets up a nine-block layout whose first block is NumXs minus Intercept wide, the next seven
	''' are one wide and the last is NumXs wide, then has ReadStorageLayout fill it. Any layout
	''' error is moved into FormError and ErrStr is cleared, so RunRegression stops.
	''' </summary>
	Private Sub PrepareOutput(ByRef reg as GeoRegSumType)
		Dim i As Integer
		reg.S.NumSV = 9
		reg.S.IDstr = StringTable2.GetText(960866)
		reg.S.RtOffset = 16
		reg.S.FirstCol = 50
		reg.S.DesCol = 51
		ReDim reg.S.NCols(reg.S.NumSV)
		For i = 1 To reg.S.NumSV
			Select Case i
				Case 1
					reg.S.NCols(i) = reg.Mdl.NumXs - reg.Mdl.Intercept
				Case 2 To 8
					reg.S.NCols(i) = 1
				Case 9
					reg.S.NCols(i) = reg.Mdl.NumXs
			End Select
		Next i
		StorageHelper.ReadStorageLayout(reg.S, _labelTexts, _dataRecords)
		If Len(reg.S.ErrStr) > 0 Then
			reg.FormError = (reg.S.ErrStr)
			reg.S.ErrStr = ""
			Exit Sub
		End If

	End Sub

End Class
End Namespace
