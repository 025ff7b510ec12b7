Namespace Charting
Partial Module ConditionChecker

    ''' <summary>True unless the filter excluded the row (1-based): excluded rows carry the Tag True.</summary>
    Public Function TryAdvance(ByVal row As Integer) As Boolean
        Dim tag As Object = AppContext.ChartFormFactory.ActiveForm().DataSheet.Rows(row - 1).Tag
        Return Not (TypeOf tag Is Boolean AndAlso CBool(tag))
    End Function

    ''' <summary>True when the export's column list (ColumnIndexes 1 to NumColumns) names column col.</summary>
    Public Function IsColumnSelected(ByVal col As Integer) As Boolean
        With ReportSettings.SheetState
            For i As Integer = 1 To .NumColumns
                If .ColumnIndexes(i) = col Then Return True
            Next i
        End With
        Return False
    End Function

    ''' <summary>True when the summary's columns (ColumnIndices 1 to ColumnCount) include column col.</summary>
    Public Function IsIncludedColumn(ByVal col As Integer) As Boolean
        With ReportSettings.SheetState
            For i As Integer = 1 To .ColumnCount
                If .ColumnIndices(i) = col Then Return True
            Next i
        End With
        Return False
    End Function

    ''' <summary>True when a column condition names a variable of columns firstCol to lastCol (1-based).</summary>
    Public Function IsCriteriaInDeleteRange(ByVal firstCol As Integer, ByVal lastCol As Integer) As Boolean
        With AppContext.ChartFormFactory.ActiveForm().Context.FilterByCond
            For k As Integer = 1 To .NumConditions
                If .Conditions(k).ConditionType <> ImportSettings.ConditionKind.None2 Then
                    For col As Integer = firstCol To lastCol
                        If UCase(.Conditions(k).VarName) = Tolerances.UpperColumnLabels(col) Then Return True
                    Next col
                End If
            Next k
        End With
        Return False
    End Function

End Module
End Namespace
