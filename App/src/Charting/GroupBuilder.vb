Namespace Charting
''' <summary>
''' Turns the distinct values of a grouping variable, as RankStatistics.MergeFactorValues collects
''' them, into the sorted level table of an analysis and the labels the report shows for it.
''' </summary>
Module GroupBuilder

    ''' <summary>
    ''' Sorts levelValues(1, 1..numLevels) in the order of the variable's data kind into
    ''' levels(1..numLevels), and gives each its label: labelMode 0 the value, 1 its value label (the
    ''' value when it has none), any other mode both, joined as variable names and labels are.
    ''' work receives the sorted values.
    ''' </summary>
    Public Sub AssignLevels(ByVal numLevels As Integer, ByRef factor As StatisticalTypes.FactorType, ByVal labelMode As Integer, ByRef levelValues(,) As Object, ByRef levels() As String, ByRef labels() As String, ByRef work(,) As Object)
        Dim sorted(numLevels) As Object
        Dim i As Integer
        Dim valueText, labelText As String
        For i = 1 To numLevels
            sorted(i) = levelValues(1, i)
        Next i
        RankUtilities.SortValues(CType(factor.Var.DataType, ValueModule.DataKind), numLevels, sorted)
        ReDim levels(numLevels)
        ReDim labels(numLevels)
        ReDim work(1, numLevels)
        For i = 1 To numLevels
            work(1, i) = sorted(i)
            valueText = CStr(sorted(i))
            levels(i) = valueText
            Select Case labelMode
                Case 0
                    labels(i) = valueText
                Case 1
                    labels(i) = CStr(LabelHelpers.LookupValueLabel(sorted(i), factor))
                Case Else
                    labelText = CStr(LabelHelpers.LookupValueLabel(sorted(i), factor))
                    labels(i) = valueText & StringTable2.GetText(50052) & labelText
            End Select
        Next i
    End Sub

End Module
End Namespace
