' Fits a linear least-squares model from a cross-product matrix and builds text lists of model
' terms. ComputeSolution first copies the matrix into inverse. It then eliminates in place on
' sscp, back-substitutes the coefficients and derives an intercept from the means. Next it sweeps
' the copy in inverse, and finally turns a residual cell of sscp into an error sum of squares and
' a mean square. Every cell is reached through MatrixPrinter.ComputeBlockPosition for a pair of
' variable numbers. The two BuildInModel methods write model.InModel as separator-joined variable
' names, repeating the names of variables with Fixed = 1.
Namespace Charting
Partial Module MatrixSolver
  ''' <summary>
  ''' Arrays are used from index 1, except that coefficients(0) receives the intercept; varIndex and
  ''' swept need room for numVars + 1 entries. sscp is overwritten by the elimination, so afterwards
  ''' it no longer holds the original cross-products. Any pivot at or below ReportSettings.Tolerance
  ''' is treated as aliased: its coefficient becomes 0 and message names its factor, with a later
  ''' such factor overwriting an earlier one.
  ''' </summary>
  Public Sub ComputeSolution(ByRef numVars As Integer, ByRef varIndex() As Integer, ByRef sscp(,) As Double, ByRef inverse(,) As Double, ByRef depVar As Integer, ByRef numTerms As Integer, ByRef factors() As StatisticalTypes.FactorType, ByRef ratio As Double, ByRef coefficients() As Object, ByRef means() As Double, ByRef noIntercept As Integer, ByRef swept() As Integer, ByRef activeCount As Integer, ByRef message As String, ByRef errorSS As Double, ByRef errorRow As Integer, ByRef errorCol As Integer, ByRef numObs As Integer, ByRef mse As Double, ByRef errorVariance As Double)
    Dim pivot As Double
    Dim scaled As Double
    Dim otherValue As Double
    Dim cellValue As Double
    Dim row As Integer
    Dim col As Integer
    Dim k As Integer
    Dim startCol As Integer
    Dim prevCount As Integer
    Dim pivotVar As Integer
    Dim rowVar As Integer
    Dim colVar As Integer
    Dim cellRow As Integer
    Dim cellCol As Integer
    Dim diagRow As Integer
    Dim diagCol As Integer
    Dim targetRow As Integer
    Dim targetCol As Integer
    Dim updRow As Integer
    Dim updCol As Integer
    Dim backRow As Integer
    Dim backCol As Integer
    Dim depRow As Integer
    Dim depCol As Integer
    Dim termRow As Integer
    Dim termCol As Integer
    ' Appending the dependent variable as the last index lets every loop over 1..numVars + 1
    ' update its cells along with those of the predictors.
    varIndex(numVars + 1) = depVar
    ' The copy must come before elimination so that inverse keeps the untouched values; only pairs
    ' with col >= row are visited.
    For row = 1 To numVars + 1
      For col = row To numVars + 1
        MatrixPrinter.ComputeBlockPosition(varIndex(row), varIndex(col), cellRow, cellCol)
        inverse(cellRow, cellCol) = sscp(cellRow, cellCol)
      Next
    Next
    AppHelpers.Tick()
    numTerms = numVars + 1
    ' Forward elimination runs by pivot position k. Each earlier row subtracts ratio times its
    ' entries from column k onward, where ratio is the pivot variable's entry divided by that
    ' row's diagonal. Example: a diagonal of 4 and an entry of 2 give a ratio of 0.5, so a row
    ' entry of 3 lowers its target by 1.5.
    For k = 2 To numTerms
      If k Mod 50 = 0 Then
        AppHelpers.Tick()
      End If
      pivotVar = varIndex(k)
      prevCount = k - 1
      For row = 1 To prevCount
        rowVar = varIndex(row)
        MatrixPrinter.ComputeBlockPosition(rowVar, (rowVar), diagRow, diagCol)
        ' A diagonal at or below tolerance is zeroed and ratio is set to 0, which skips that row
        ' rather than dividing by a tiny value.
        If sscp(diagRow, diagCol) <= ReportSettings.Tolerance Then
          sscp(diagRow, diagCol) = 0.0
          message = ReportSettings.Messages(448) + StringTable2.GetText(50052) + factors(rowVar).VarName + StringTable2.GetText(1060871)
          ratio = 0.0
        Else
          MatrixPrinter.ComputeBlockPosition(pivotVar, rowVar, targetRow, targetCol)
          ratio = sscp(targetRow, targetCol) / sscp(diagRow, diagCol)
        End If
        For col = k To numTerms
          colVar = varIndex(col)
          MatrixPrinter.ComputeBlockPosition(colVar, pivotVar, updRow, updCol)
          MatrixPrinter.ComputeBlockPosition(colVar, rowVar, cellRow, cellCol)
          sscp(updRow, updCol) = sscp(updRow, updCol) - sscp(cellRow, cellCol) * ratio
        Next
      Next
    Next
    AppHelpers.Tick()
    ' Back substitution runs from the last predictor downward, so every coefficients(k) above col
    ' is already final when used. Example: a diagonal of 2, a dependent entry of 6 and one later
    ' coefficient of 1 with entry 2 give 6/2 - 1*2/2 = 2.
    For col = numVars To 1 Step -1
      colVar = varIndex(col)
      MatrixPrinter.ComputeBlockPosition(colVar, colVar, backRow, backCol)
      coefficients(col) = 0.0
      If sscp(backRow, backCol) <= ReportSettings.Tolerance Then
        sscp(backRow, backCol) = 0.0
      Else
        MatrixPrinter.ComputeBlockPosition(depVar, colVar, depRow, depCol)
        coefficients(col) = sscp(depRow, depCol) / sscp(backRow, backCol)
        If col <> numVars Then
          startCol = col + 1
          For k = startCol To numVars
            pivotVar = varIndex(k)
            MatrixPrinter.ComputeBlockPosition(pivotVar, colVar, termRow, termCol)
            coefficients(col) = coefficients(col) - (coefficients(k) * sscp(termRow, termCol)) / sscp(backRow, backCol)
          Next k
        End If
      End If
    Next
    AppHelpers.Tick()
    ' The intercept is the dependent mean minus each predictor mean times its coefficient; a mean
    ' y of 10, a mean x of 2 and a slope of 3 give 4. Near-zero coefficients are zeroed before
    ' they are subtracted.
    coefficients(0) = means(depVar)
    For col = 1 To numVars
      If Math.Abs(coefficients(col)) < ReportSettings.Tolerance Then coefficients(col) = 0.0
      colVar = varIndex(col)
      coefficients(0) = coefficients(0) - means(colVar) * coefficients(col)
    Next
    ' noIntercept = 1 forces the intercept to zero after it has been computed.
    If (noIntercept = 1) Or (Math.Abs(coefficients(0)) < ReportSettings.Tolerance) Then coefficients(0) = 0.0
    For row = 1 To numVars + 1
      swept(row) = 0
    Next
    ' Sweeping goes in order 1..numVars, so while row is being swept, exactly the variables before
    ' it have swept = 1. The dependent variable counts in activeCount but is never pivoted.
    activeCount = numVars + 1
    For row = 1 To numVars
      If row Mod 50 = 0 Then AppHelpers.Tick()
      rowVar = varIndex(row)
      MatrixPrinter.ComputeBlockPosition(rowVar, rowVar, diagRow, diagCol)
      pivot = inverse(diagRow, diagCol)
      If pivot < ReportSettings.Tolerance Then
        pivot = 0.0
        inverse(diagRow, diagCol) = 0.0
      End If
      ' The pivot variable's entries are divided by the pivot; a pivot at or below tolerance
      ' zeroes them and records the factor in message.
      For col = 1 To activeCount
        MatrixPrinter.ComputeBlockPosition(varIndex(col), rowVar, cellRow, cellCol)
        If pivot > ReportSettings.Tolerance Then
          inverse(cellRow, cellCol) = inverse(cellRow, cellCol) / pivot
        Else
          inverse(cellRow, cellCol) = 0.0
          message = ReportSettings.Messages(448) + StringTable2.GetText(50052) + factors(rowVar).VarName + StringTable2.GetText(1060871)
        End If
      Next
      ' Each pair (col, k) with k >= col loses pivot times the product of their entries with the
      ' pivot variable, using sign-adjusted reads because only one triangle is stored.
      For col = 1 To activeCount
        If col <> row Then
          MatrixPrinter.ComputeBlockPosition(varIndex(col), rowVar, cellRow, cellCol)
          cellValue = inverse(cellRow, cellCol)
          If (row < col) AndAlso (swept(row) <> swept(col)) Then cellValue = -cellValue
          scaled = pivot * cellValue
          For k = col To activeCount
            If k <> row Then
              MatrixPrinter.ComputeBlockPosition(varIndex(k), rowVar, targetRow, targetCol)
              otherValue = inverse(targetRow, targetCol)
              ' Under the ordering invariant, this negation applies exactly when k is an
              ' already-swept variable before row.
              If (k < row) AndAlso (swept(row) <> swept(k)) Then otherValue = -otherValue
              MatrixPrinter.ComputeBlockPosition(varIndex(col), varIndex(k), updRow, updCol)
              inverse(updRow, updCol) = inverse(updRow, updCol) - scaled * otherValue
            End If
          Next
          If col < row Then inverse(cellRow, cellCol) = -inverse(cellRow, cellCol)
        End If
      Next col
      ' Setting the diagonal to the reciprocal of the pivot completes this variable's sweep; the
      ' flag set next changes the sign handling for later rows.
      If pivot > ReportSettings.Tolerance Then
        inverse(diagRow, diagCol) = 1.0 / pivot
      Else
        inverse(diagRow, diagCol) = 0.0
      End If
      swept(row) = 1
    Next
    AppHelpers.Tick()
    ' The residual sum of squares comes from the eliminated sscp cell that the caller names by
    ' errorRow and errorCol; a value below tolerance is zeroed both in the output and in the
    ' matrix.
    errorSS = sscp(errorRow, errorCol)
    If errorSS < ReportSettings.Tolerance Then
      errorSS = 0.0
      sscp(errorRow, errorCol) = 0.0
    End If
    ' The residual degrees of freedom are numObs - numTerms, plus 1 when there is no intercept.
    ' With 20 observations and 3 predictors, numTerms is 4, giving 16, or 17 when noIntercept = 1;
    ' a count of zero or less gives an mse of 0.
    If (numObs + noIntercept - numTerms) > 0 Then
      mse = errorSS / (numObs + noIntercept - numTerms)
    Else
      mse = 0.0
    End If
    ' An mse at or below tolerance also resets errorSS, so both outputs show an exact fit
    ' together.
    If mse <= ReportSettings.Tolerance Then
      mse = 0.0
      errorSS = 0.0
    End If
    errorVariance = mse
  End Sub

  ''' <summary>
  ''' Writes model.InModel as variable names joined by separator text. A variable with Fixed = 1
  ''' gets one extra copy of its name for each level from 2 up to the smaller of order and MaxOrder;
  ''' for example, MaxOrder 3 and order 2 with A fixed and B not give A, A, B. A MaxOrder of 0
  ''' becomes 10000 and produces a plain list. Any MaxOrder outside 0 to 4, including 10000 on a
  ''' later call, leaves InModel unchanged.
  ''' </summary>
  Public Sub BuildInModelByOrder(ByVal order As Integer, ByRef model As Statistics.MdlModelType)
    Dim varNum As Integer
    Select Case model.MaxOrder
      Case 0
        If model.MaxOrder = 0 Then model.MaxOrder = 10000
        model.InModel = ""
        For varNum = 1 To model.NumXVars
          model.InModel = model.InModel + model.Vars(varNum).VarName
          If varNum < model.NumXVars Then model.InModel = model.InModel + StringTable2.GetText(272517)
        Next
      Case 1
        model.InModel = ""
        For varNum = 1 To model.NumXVars
          model.InModel = model.InModel + model.Vars(varNum).VarName
          If varNum < model.NumXVars Then model.InModel = model.InModel + StringTable2.GetText(272517)
        Next
      Case 2
        model.InModel = ""
        For varNum = 1 To model.NumXVars
          model.InModel = model.InModel + model.Vars(varNum).VarName
          If (model.Vars(varNum).Fixed = 1) AndAlso (order >= 2) Then model.InModel = model.InModel + StringTable2.GetText(272517) + model.Vars(varNum).VarName
          If varNum < model.NumXVars Then model.InModel = model.InModel + StringTable2.GetText(272517)
        Next
      Case 3
        model.InModel = ""
        For varNum = 1 To model.NumXVars
          model.InModel = model.InModel + model.Vars(varNum).VarName
          If model.Vars(varNum).Fixed = 1 Then
            If order >= 2 Then model.InModel = model.InModel + StringTable2.GetText(272517) + model.Vars(varNum).VarName
            If order >= 3 Then model.InModel = model.InModel + StringTable2.GetText(272517) + model.Vars(varNum).VarName
          End If
          If varNum < model.NumXVars Then model.InModel = model.InModel + StringTable2.GetText(272517)
        Next
      Case 4
        model.InModel = ""
        For varNum = 1 To model.NumXVars
          model.InModel = model.InModel + model.Vars(varNum).VarName
          If model.Vars(varNum).Fixed = 1 Then
            If order >= 2 Then model.InModel = model.InModel + StringTable2.GetText(272517) + model.Vars(varNum).VarName
            If order >= 3 Then model.InModel = model.InModel + StringTable2.GetText(272517) + model.Vars(varNum).VarName
            If order >= 4 Then model.InModel = model.InModel + StringTable2.GetText(272517) + model.Vars(varNum).VarName
          End If
          If varNum < model.NumXVars Then model.InModel = model.InModel + StringTable2.GetText(272517)
        Next
    End Select
  End Sub

  ''' <summary>
  ''' Works like BuildInModelByOrder with order equal to MaxOrder, so a variable with Fixed = 1
  ''' appears MaxOrder times in all (three times for MaxOrder 3), while every other variable appears
  ''' once.
  ''' </summary>
  Public Sub BuildInModelFixedTerms(ByRef model As Statistics.MdlModelType)
    Dim varNum As Integer
    Select Case model.MaxOrder
      Case 0
        If model.MaxOrder = 0 Then model.MaxOrder = 10000
        model.InModel = ""
        For varNum = 1 To model.NumXVars
          model.InModel = model.InModel + model.Vars(varNum).VarName
          If varNum < model.NumXVars Then model.InModel = model.InModel + StringTable2.GetText(272517)
        Next
      Case 1
        model.InModel = ""
        For varNum = 1 To model.NumXVars
          model.InModel = model.InModel + model.Vars(varNum).VarName
          If varNum < model.NumXVars Then model.InModel = model.InModel + StringTable2.GetText(272517)
        Next
      Case 2
        model.InModel = ""
        For varNum = 1 To model.NumXVars
          model.InModel = model.InModel + model.Vars(varNum).VarName
          If model.Vars(varNum).Fixed = 1 Then model.InModel = model.InModel + StringTable2.GetText(272517) + model.Vars(varNum).VarName
          If varNum < model.NumXVars Then model.InModel = model.InModel + StringTable2.GetText(272517)
        Next
      Case 3
        model.InModel = ""
        For varNum = 1 To model.NumXVars
          model.InModel = model.InModel + model.Vars(varNum).VarName
          If model.Vars(varNum).Fixed = 1 Then
            model.InModel = model.InModel + StringTable2.GetText(272517) + model.Vars(varNum).VarName
            model.InModel = model.InModel + StringTable2.GetText(272517) + model.Vars(varNum).VarName
          End If
          If varNum < model.NumXVars Then model.InModel = model.InModel + StringTable2.GetText(272517)
        Next
      Case 4
        model.InModel = ""
        For varNum = 1 To model.NumXVars
          model.InModel = model.InModel + model.Vars(varNum).VarName
          If model.Vars(varNum).Fixed = 1 Then
            model.InModel = model.InModel + StringTable2.GetText(272517) + model.Vars(varNum).VarName
            model.InModel = model.InModel + StringTable2.GetText(272517) + model.Vars(varNum).VarName
            model.InModel = model.InModel + StringTable2.GetText(272517) + model.Vars(varNum).VarName
          End If
          If varNum < model.NumXVars Then model.InModel = model.InModel + StringTable2.GetText(272517)
        Next
    End Select
  End Sub
End Module
End Namespace
