Namespace Charting
''' <summary>
''' The observation rows of a multiple regression. A row is a row of the data window; the model's
''' variables (Mdl.Vars, the response at YPos) name its columns, and their values are read as the
''' other procedures read them (ExportHelpers.GetRowValue: missing codes, transforms). Xd holds one
''' value per design column: column c is the term column df(c + 1 - NoInt) (the intercept column is
''' fitted through the means), and column MCY (the last, MC) holds the response. -1.7E+308 marks a
''' missing value.
''' </summary>
Module ObservationLoader

    Private Const Missing As Double = -1.7E+308

    ''' <summary>
    ''' Reads data row row into obs: X the variables' values (a categorical variable's level number),
    ''' Xd the design columns and the response. FMissing is 1 when a design value is missing, YMissing
    ''' when the response is. A row of 0 or less is no data row: every value is 0 and both flags are 1.
    ''' </summary>
    Public Sub LoadObservation(ByVal row As Integer, ByRef mr As Network.MRType, ByRef obs As StatisticalRecords.MLObsType)
        Dim mc As Integer = DesignColumns(mr)
        Dim numVars As Integer = 0
        If mr.Mdl.Vars IsNot Nothing Then numVars = mr.Mdl.Vars.GetUpperBound(0)
        ReDim obs.X(numVars)
        ReDim obs.Xd(mc)
        obs.Row = row
        obs.Weight = 1.0#
        obs.FMissing = 0
        obs.YMissing = 0
        If row <= 0 Then
            obs.FMissing = 1
            obs.YMissing = 1
            Exit Sub
        End If

        Dim v As Integer
        For v = 1 To numVars
            obs.X(v) = ReadVariable(row, v, mr.Mdl)
        Next v

        If mr.YPos > 0 AndAlso mr.YPos <= numVars Then obs.Xd(mc) = obs.X(mr.YPos) Else obs.Xd(mc) = Missing
        If obs.Xd(mc) = Missing Then obs.YMissing = 1

        Dim c, k, u As Integer
        Dim value, factor As Double
        For c = 1 To mc - 1
            value = 1.0#
            With mr.Mdl.df(c + 1 - mr.Mdl.NoInt)
                For k = 1 To .NumVars
                    u = .VarId(k)
                    If obs.X(u) = Missing Then
                        value = Missing
                        Exit For
                    End If
                    ' A term column is the product of its variables: the value of a numeric one,
                    ' the contrast of the column's level at the row's level for a categorical one.
                    If mr.Mdl.Vars(u).NumLevels <= 1 Then
                        factor = obs.X(u)
                    Else
                        factor = mr.Mdl.Vars(u).Contrast(.Lvl(k), CInt(obs.X(u)))
                    End If
                    value = value * factor
                Next k
            End With
            obs.Xd(c) = value
            If value = Missing Then obs.FMissing = 1
        Next c
    End Sub

    ''' <summary>
    ''' The fitted value (mr.Row.Yhat) and leverage (mr.Row.Hat) of the loaded row: Beta(0) plus the
    ''' active columns times their coefficients; the leverage is d'Cd for the row's centred active
    ''' columns d (raw without an intercept) plus 1/SumWeights with an intercept, times the row's
    ''' weight, as ComputePredictionLimits takes it.
    ''' </summary>
    Public Sub PredictObservation(ByVal row As Integer, ByRef mr As Network.MRType, ByRef obs As StatisticalRecords.MLObsType)
        Dim p, q, xp, xq As Integer
        Dim dp, dq, hat As Double
        mr.Row.Yhat = mr.Mat.Beta(0)
        hat = 0.0#
        For p = 1 To mr.NAX
            xp = mr.i(p)
            mr.Row.Yhat = mr.Row.Yhat + obs.Xd(xp) * mr.Mat.Beta(xp)
            dp = Centred(obs, mr, xp)
            For q = 1 To mr.NAX
                xq = mr.i(q)
                dq = Centred(obs, mr, xq)
                hat = hat + dp * mr.Mat.C(mr.IR(xp, xq), mr.IC(xp, xq)) * dq
            Next q
        Next p
        If mr.Mdl.NoInt = 0 AndAlso mr.SumWeights > 0.0# Then hat = hat + 1.0# / mr.SumWeights
        If obs.Weight > 0.0# Then hat = hat * obs.Weight
        mr.Row.Hat = hat
    End Sub

    ''' <summary>
    ''' Lists the data rows the regression uses: each row of the data window that passes the row
    ''' filter is counted in NumRows.Total; a row with every design value goes to RowNM, RowUsed
    ''' and Row (NumRows.Used, Nobs) when its response is there, else to RowNY (NumRows.YMissing,
    ''' rows that are only predicted). A row with a missing design value is left out.
    ''' </summary>
    Public Sub PrepareRows(ByRef mr As Network.MRType, ByRef panel As BRAVATRO.PanelFrm)
        Dim lastRow As Integer = ExportHelpers.GetLastDataRow()
        Dim obs As StatisticalRecords.MLObsType
        ReDim mr.A.Row(lastRow)
        ReDim mr.A.RowNM(lastRow)
        ReDim mr.A.RowUsed(lastRow)
        ReDim mr.A.RowNY(lastRow)
        mr.NumRows.Total = 0
        mr.NumRows.Used = 0
        mr.NumRows.YMissing = 0
        For rw As Integer = 1 To lastRow
            If rw Mod 50 = 0 Then
                RichTextHelper.AppendNote(panel.RichTextBox_Notes, StringTable2.GetText(819517) & CStr(rw))
                AppHelpers.Tick()
            End If
            If ConditionChecker.TryAdvance(rw) Then
                mr.NumRows.Total += 1
                LoadObservation(rw, mr, obs)
                If obs.FMissing = 0 Then
                    If obs.YMissing = 0 Then
                        mr.NumRows.Used += 1
                        mr.A.Row(mr.NumRows.Used) = rw
                        mr.A.RowNM(mr.NumRows.Used) = rw
                        mr.A.RowUsed(mr.NumRows.Used) = rw
                    Else
                        mr.NumRows.YMissing += 1
                        mr.A.RowNY(mr.NumRows.YMissing) = rw
                    End If
                End If
            End If
        Next rw
        ReDim Preserve mr.A.Row(mr.NumRows.Used)
        ReDim Preserve mr.A.RowNM(mr.NumRows.Used)
        ReDim Preserve mr.A.RowUsed(mr.NumRows.Used)
        ReDim Preserve mr.A.RowNY(mr.NumRows.YMissing)
        mr.Nobs = mr.NumRows.Used
    End Sub

    ''' <summary>
    ''' ErrorSpec 1 (with the message for too few rows in Warning) when the rows used leave no error
    ''' degree of freedom (N + NoInt - MC &lt; 1); else ErrorSpec 0.
    ''' </summary>
    Public Sub ValidateData(ByRef mr As Network.MRType, ByRef panel As BRAVATRO.PanelFrm)
        mr.ErrorSpec = 0
        If mr.NumRows.Used + mr.Mdl.NoInt - DesignColumns(mr) < 1 Then
            mr.ErrorSpec = 1
            mr.Warning = ReportSettings.Messages(447)
        End If
    End Sub

    ''' <summary>
    ''' Re-expresses the rows as the regression's matrices: the cross-products of the rows
    ''' (BuildCrossProducts) and, from them, AMatrix as a fit sweeps it (the centred sums with an
    ''' intercept, the raw weighted sums without one), with SST the response's centred sum of squares.
    ''' </summary>
    Public Sub ReexpressData(ByRef mr As Network.MRType, ByRef panel As BRAVATRO.PanelFrm)
        If mr.ErrorSpec <> 0 Then Exit Sub
        RegressionCalculations.BuildCrossProducts(mr, panel)
        Dim r, c, xr, xc As Integer
        For r = 1 To mr.NAX1
            xr = mr.i(r)
            For c = 1 To mr.NAX1
                xc = mr.i(c)
                If mr.Mdl.NoInt = 0 Then
                    mr.Mat.AMatrix(mr.IR(xc, xr), mr.IC(xc, xr)) = mr.Mat.AX(mr.IR(xc, xr), mr.IC(xc, xr))
                Else
                    mr.Mat.AMatrix(mr.IR(xc, xr), mr.IC(xc, xr)) = mr.Mat.AX(mr.IR(xc, xr), mr.IC(xc, xr)) + mr.SumWeights * mr.Mat.Mean(xc) * mr.Mat.Mean(xr)
                End If
            Next c
        Next r
        mr.SST = mr.Mat.AX(mr.IR(mr.MCY, mr.MCY), mr.IC(mr.MCY, mr.MCY))
    End Sub

    ''' <summary>MC, or, before InitializeDesign has set it, the count it will set (NumXs + NoInt).</summary>
    Private Function DesignColumns(ByRef mr As Network.MRType) As Integer
        If mr.MC > 0 Then Return mr.MC
        Return mr.Mdl.NumXs + mr.Mdl.NoInt
    End Function

    ''' <summary>A design value less its mean with an intercept; as it is without one.</summary>
    Private Function Centred(ByRef obs As StatisticalRecords.MLObsType, ByRef mr As Network.MRType, ByVal col As Integer) As Double
        If mr.Mdl.NoInt = 0 Then Return obs.Xd(col) - mr.Mat.Mean(col)
        Return obs.Xd(col)
    End Function

    ''' <summary>
    ''' Variable v's value in data row row: a number, or for a categorical variable (more than one
    ''' level) the number of its level among the model's categories; missing when the cell is missing
    ''' or its level is not one of them. Categorical variables have their category lists in Mdl.Cat in
    ''' the order they stand in Vars (the response's at 0).
    ''' </summary>
    Private Function ReadVariable(ByVal row As Integer, ByVal v As Integer, ByRef mdl As Statistics.MdlModelType) As Double
        Dim cell As ValueModule.ValueType = mdl.Vars(v).Var
        cell.Row = row
        Dim value As Object = ExportHelpers.GetRowValue(cell)
        If cell.IsMissing Then Return Missing
        If mdl.Vars(v).NumLevels <= 1 Then Return CDbl(value)
        Dim j As Integer = 0
        For u As Integer = 1 To v
            If mdl.Vars(u).NumLevels > 1 Then j += 1
        Next u
        If mdl.Cat Is Nothing OrElse j > mdl.Cat.GetUpperBound(0) Then Return Missing
        For k As Integer = 1 To mdl.Cat(j).NumC
            If StatisticsFunctions.AreVariantsEqual(cell.DataType, value, mdl.Cat(j).C(k)) Then Return k
        Next k
        Return Missing
    End Function

End Module
End Namespace
