Namespace Charting
Partial Module ModelBuilder

    ''' <summary>
    ''' Builds the model statement that a procedure's panel shows in its model box (record
    ''' modelItem) from the panel's variable fields: the variables of record covariateItem are
    ''' continuous terms, raised up to the power order of record powerItem; the factors of record
    ''' factorItem (read as CheckVar reads them) are class terms; both are crossed up to the
    ''' interaction order of record orderItem (blank or 0: first order only), as
    ''' MatrixSolver.BuildInModelByOrder writes them. A variable that is the response (record
    ''' responseItem) is no term. modelText holds the column names (SubstituteLabels puts labels in).
    ''' </summary>
    Public Sub BuildModel(ByRef records() As PlotData.VariableInfo, ByVal responseItem As Integer, ByVal covariateItem As Integer, ByVal factorItem As Integer, ByVal orderItem As Integer, ByRef modelItem As Integer, ByVal powerItem As Integer, ByRef modelText As String)
        Dim model As Statistics.MdlModelType = CollectTerms(CStr(records(responseItem).Values(0)), CStr(records(covariateItem).Values(0)), records(factorItem).Values(0))
        model.MaxOrder = CInt(Val(CStr(records(orderItem).Values(0))))
        model.InModel = ""
        MatrixSolver.BuildInModelByOrder(CInt(Val(CStr(records(powerItem).Values(0)))), model)
        modelText = model.InModel
    End Sub

    ''' <summary>
    ''' As BuildModel, for panels whose variable fields are switched on and off: the pair k of
    ''' switchItems and listItems adds the variables of record Abs(listItems(k)) when record
    ''' switchItems(k) is on, as continuous terms (a negative entry: as class terms), to the
    ''' continuous variables of covariateItem and the factors of factorItem. termCount is the
    ''' number of variables in the model.
    ''' </summary>
    Public Sub BuildModelFromLists(ByRef records() As PlotData.VariableInfo, ByVal responseItem As Integer, ByVal covariateItem As Integer, ByVal switchItems() As Integer, ByVal listItems() As Integer, ByVal factorItem As Integer, ByRef modelItem As Integer, ByVal orderItem As Integer, ByVal powerItem As Integer, ByRef modelText As String, ByRef termCount As Integer)
        Dim covariateSpec As String = CStr(records(covariateItem).Values(0))
        Dim factorSpec As String = CStr(records(factorItem).Values(0))
        For k As Integer = 0 To UBound(switchItems)
            If Val(CStr(records(switchItems(k)).Values(0))) = 1 Then
                If listItems(k) < 0 Then
                    factorSpec = factorSpec & " " & CStr(records(-listItems(k)).Values(0))
                Else
                    covariateSpec = covariateSpec & " " & CStr(records(listItems(k)).Values(0))
                End If
            End If
        Next
        Dim model As Statistics.MdlModelType = CollectTerms(CStr(records(responseItem).Values(0)), covariateSpec, factorSpec)
        model.MaxOrder = CInt(Val(CStr(records(orderItem).Values(0))))
        model.InModel = ""
        MatrixSolver.BuildInModelByOrder(CInt(Val(CStr(records(powerItem).Values(0)))), model)
        modelText = model.InModel
        termCount = model.NumXVars
    End Sub

    ''' <summary>The model's variables: the continuous ones (Fixed 1), then the factors, leaving out the response.</summary>
    Private Function CollectTerms(ByVal responseSpec As String, ByVal covariateSpec As String, ByVal factorSpec As Object) As Statistics.MdlModelType
        Dim model As Statistics.MdlModelType
        Dim responses(0) As Integer
        Dim responseCount As Integer
        Dim covariates(0) As Integer
        Dim covariateCount As Integer
        Dim factors(0) As StatisticalTypes.FactorType
        Dim factorCount As Integer
        Dim message As String = ""
        Dim k As Integer

        ParserHelpers.ParseIndexList(0, responseSpec, ReportSettings.SortColumnIndex, responseCount, responses, True, message)
        ParserHelpers.ParseIndexList(0, covariateSpec, ReportSettings.SortColumnIndex, covariateCount, covariates, True, message)
        CheckVar(factorSpec, 0, 0, factorCount, factors, True, message)

        ReDim model.Vars(covariateCount + factorCount)
        For k = 1 To covariateCount
            If Not IsResponse(covariates(k), responseCount, responses) Then
                model.NumXVars = model.NumXVars + 1
                model.Vars(model.NumXVars).Var.VarNo = covariates(k)
                model.Vars(model.NumXVars).VarName = ReportSettings.ColumnNames(covariates(k))
                model.Vars(model.NumXVars).Fixed = 1
            End If
        Next
        For k = 1 To factorCount
            If Not IsResponse(factors(k).Var.VarNo, responseCount, responses) Then
                model.NumXVars = model.NumXVars + 1
                model.Vars(model.NumXVars).Var.VarNo = factors(k).Var.VarNo
                model.Vars(model.NumXVars).VarName = ReportSettings.ColumnNames(factors(k).Var.VarNo)
            End If
        Next

        Return model
    End Function

    Private Function IsResponse(ByVal varNo As Integer, ByVal responseCount As Integer, ByRef responses() As Integer) As Boolean
        For k As Integer = 1 To responseCount
            If responses(k) = varNo Then Return True
        Next
        Return False
    End Function

End Module
End Namespace
