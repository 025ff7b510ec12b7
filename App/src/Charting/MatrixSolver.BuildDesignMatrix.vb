Namespace Charting
' The Durbin-Watson design of a fitted regression, from its observation rows (ObservationLoader).
Partial Module MatrixSolver
  Public Sub BuildDesignMatrix(ByRef useLag As Integer, ByRef results As Network.MRType)
    Dim term As Integer
    Dim obsRow As Integer
    Dim factorIndex As Integer
    Dim numUsed As Integer = 0
    Dim currentObs As StatisticalRecords.MLObsType
    Dim previousObs As StatisticalRecords.MLObsType
    Dim rowNum As Integer
    Dim prevRowNum As Integer
    Dim residuals() As Double
    Dim diff As Double
    Dim design(,) As Double
    ' When there are more observations than the test allows, all three results get -1.7E+308 and
    ' nothing is computed.
    If results.DW.MaxN < results.N Then
      results.DW.P = -1.7E+308
      results.DW.NegProb = -1.7E+308
      results.DW.PosProb = -1.7E+308
      Exit Sub
    End If
    If useLag = 0 Then
      ' Columns are filled in sequence by numUsed, so skipped rows and zero-weight rows leave no
      ' gaps. numUsed is passed on as the real column count.
      design = New Double(results.NAX, results.Nobs) {}
      For obsRow = 1 To results.Nobs
        rowNum = results.A.RowUsed(obsRow)
        If rowNum > 0 Then
          '                    +-------------------------------------------+
          '                    |  Calculate observation in this row.       |
          '                    +-------------------------------------------+
          ObservationLoader.LoadObservation(rowNum, results, currentObs)
          '                    +-------------------------------------------+
          '                    |  If this observation has sufficient       |
          '                    |  weight then use it.                      |
          '                    +-------------------------------------------+
          If currentObs.Weight > 0.0 Then
            numUsed = numUsed + 1
            For term = 1 To results.NAX
              factorIndex = results.i(term)
              design(term, numUsed) = currentObs.Xd(factorIndex)
            Next
          End If
        End If
      Next
      results.DW.XType = 0
      Estimator.ComputeDurbinWatson(numUsed, results.NAX, results.Mdl.NoInt, residuals, design, results.DW)
    Else
      design = New Double(results.NAX, results.NumRows.Used) {}
      ' The loop starts at 2 because each row needs the row before it. Both rows must be in use,
      ' but only the current row's weight is checked.
      For obsRow = 2 To results.NumRows.Used
        prevRowNum = results.A.RowUsed(obsRow - 1)
        rowNum = results.A.RowUsed(obsRow)
        If (rowNum > 0) And (prevRowNum > 0) Then
          '                    +-------------------------------------------+
          '                    |  Calculate observations in these          |
          '                    |  two rows (lagged observations).          |
          '                    +-------------------------------------------+
          ObservationLoader.LoadObservation(prevRowNum, results, previousObs)
          ObservationLoader.LoadObservation(rowNum, results, currentObs)
          '                    +-------------------------------------------+
          '                    |  If this observation has sufficient       |
          '                    |  weight then use it.                      |
          '                    +-------------------------------------------+
          If currentObs.Weight > 0.0 Then
            numUsed = numUsed + 1
            For term = 1 To results.NAX
              factorIndex = results.i(term)
              ' This is a quasi-difference, x(t) - Rho * x(t-1). For example, 5 - 0.5 * 4 = 3.
              diff = currentObs.Xd(factorIndex) - results.CO.Rho * previousObs.Xd(factorIndex)
              design(term, numUsed) = diff
            Next
          End If
        End If
      Next
      results.CO.DW.XType = 0
      ' The lagged test reuses the observation limit of the plain test.
      results.CO.DW.MaxN = results.DW.MaxN
      Estimator.ComputeDurbinWatson(numUsed, results.NAX, results.Mdl.NoInt, residuals, design, results.CO.DW)
    End If
    design = Nothing
    residuals = Nothing
  End Sub
End Module
End Namespace
