Namespace Charting
Partial Module ConditionChecker

    ''' <summary>Removes condition index (1-based) from filter; the later conditions move up one place.</summary>
    Friend Sub DeleteCondition(ByVal index As Integer, ByRef filter As ImportSettings.FilterType)
        For k As Integer = index To filter.NumConditions - 1
            filter.Conditions(k) = filter.Conditions(k + 1)
        Next k
        filter.NumConditions = filter.NumConditions - 1
        ReDim Preserve filter.Conditions(filter.NumConditions)
    End Sub

    ''' <summary>Removes the window's filter and shows every row again.</summary>
    Public Sub DeleteAllFilters()
        With AppContext.ChartFormFactory.ActiveForm()
            .Context.Filter.NumConditions = 0
            ReDim .Context.Filter.Conditions(0)
            .Context.Filter.Statement = ""
            .Context.Filter.HasError = False
            .Context.FilterActive = False
            BuildVariableFilters(.Context.Filter)
        End With
        SetFilterMode(False)
    End Sub

    ''' <summary>Removes the conditions set on the variables' columns.</summary>
    Public Sub DeleteAllConditions()
        With AppContext.ChartFormFactory.ActiveForm()
            .Context.FilterByCond.NumConditions = 0
            ReDim .Context.FilterByCond.Conditions(0)
            .Context.FilterByCond.Statement = ""
            .Context.FilterByCond.HasError = False
        End With
        PaintConditionCells(-1, False)
    End Sub

End Module
End Namespace
