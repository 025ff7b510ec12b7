Namespace Charting
Partial Module StorageHelper

    Public Sub ReadStorageLayout(ByRef storage As StatTypes.StorageType, ByRef names() As String, ByRef variables() As PlotData.VariableInfo)
        Dim column As Integer
        Dim firstColumn As Integer
        Dim varIndex As Integer
        Dim varNumber As Integer

        storage.ErrStr = ""
        ' SV is used from index 1, matching the 1-based fields in IDstr. Index 0 stays unused.
        ReDim storage.SV(storage.NumSV)
        storage.NumSVC = 0

        'Run through the simulated variables and get the first column.
        For varIndex = 1 To storage.NumSV
            ' IDstr holds one fixed four-character field per simulated variable. For varIndex 3
            ' the field is characters 9 to 12.
            varNumber = CInt(Val(Mid(storage.IDstr, (varIndex - 1) * 4 + 1, 4)))
            ' The length check comes first, so an empty entry leaves the variable inactive and is
            ' never compared to 1.
            If Len(variables(varNumber).Values(0)) > 0 Then
                If variables(varNumber).Values(0) = 1 Then
                    storage.SV(varIndex).Active = 1
                    storage.NumSVC = storage.NumSVC + 1
                    storage.SV(varIndex).Name = names(storage.RtOffset + varIndex)
                End If
            End If
        Next varIndex

        If storage.NumSVC > 0 Then

            Select Case variables(storage.FirstCol).Values(0)

                Case 1
                    'Variables are in fixed columns.
                    firstColumn = ExportHelpers.GetLastDataColumn() + 1
                    'first column for variables.

                    If firstColumn > ReportSettings.SortColumnIndex Then
                        MsgBox(StringTable2.GetText(805333))
                        ' A zero first column means the loop below assigns no columns, while
                        ' NumSVC keeps its count.
                        firstColumn = 0
                    End If

                Case 2


                    'Variables are in the same column as the design vector.
                    column = 0
                    firstColumn = ParserHelpers.ParseVariable(column, variables(storage.DesCol).Values(0))

                    ' When the design column gives no column number, the fixed-column rule of case
                    ' 1 is used.
                    If firstColumn = 0 Then
                        firstColumn = ExportHelpers.GetLastDataColumn() + 1
                        If firstColumn > ReportSettings.SortColumnIndex Then
                            MsgBox(StringTable2.GetText(805333))
                            firstColumn = 0
                        End If
                    End If


                Case Else
                    firstColumn = 0
                    ' Any other layout code counts as having no active variables.
                    storage.NumSVC = 0
            End Select


            If firstColumn > 0 Then
                'firstColumn = first column for variables
                'Find the column for first variable

                'Get the first and last columns for each variable.
                column = firstColumn
                For varIndex = 1 To storage.NumSV
                    If storage.SV(varIndex).Active > 0 Then
                        storage.SV(varIndex).NCols = storage.NCols(varIndex)
                        'set NCol for each variable.
                        If column > ReportSettings.SortColumnIndex Then
                            ' Leaving here keeps the columns already set for earlier variables.
                            ' Later ones stay at 0 because SV was redimensioned at the start, and
                            ' ErrStr is the only sign of the failure.
                            storage.ErrStr = StringTable2.GetText(805430)
                            Exit Sub
                        End If
                        ' Each active variable takes NCols consecutive columns. Starting at column
                        ' 5 with NCols 3 gives FCol 5 and LCol 7, and the next variable starts at
                        ' 8. Inactive variables take no columns.
                        storage.SV(varIndex).FCol = column
                        'First column for variable is FCol
                        column = column + storage.SV(varIndex).NCols - 1
                        'last column for variable is LCol
                        If column > ReportSettings.SortColumnIndex Then
                            storage.ErrStr = StringTable2.GetText(805430)
                            Exit Sub
                        End If
                        storage.SV(varIndex).LCol = column
                        'First column for next variable
                        column = column + 1
                    End If
                Next varIndex
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mode 0 gives the name. Mode 1 gives the label, or the name when the label is empty. Any
    ''' other mode joins both with separator text, label first when labelFirst is nonzero.
    ''' </summary>
    Public Function GetVariableDisplayName(ByRef factor As StatisticalTypes.FactorType, ByRef mode As Integer, ByRef labelFirst As Integer) As String
        Dim result As String

        Select Case mode
            Case 0
                result = factor.VarName
            Case 1
                If factor.VarLabel = "" Then
                    result = factor.VarName
                Else
                    result = factor.VarLabel
                End If
            Case Else
                If labelFirst Then
                    result = factor.VarLabel + StringTable2.GetText(50052) + factor.VarName
                Else
                    result = factor.VarName + StringTable2.GetText(50052) + factor.VarLabel
                End If
        End Select

        Return result
    End Function

    Public Sub ApplyOrderToRow(ByVal column As Integer, ByRef rowCount As Integer, ByRef matrix(,) As Object, ByRef valueInfo As ValueModule.ValueType)
        'Description-
        '   Find the unique values of a single matrix column in the user-defined
        '   value order, and store them back into that column.

        'Variables-
        '      column      Column of the matrix whose values are processed.
        '      rowCount    Number of values in the column.
        '      matrix      Input matrix in which a single column has values to be sorted.
        '      valueInfo   Value information holding the data type and value order.

        'Variables Entering/Leaving This Subroutine
        Dim sortedValues() As Object
        'sortedValues    Returns as array of unique sorted values for the column
        Dim uniqueCount As Integer
        'uniqueCount    Number of unique values returned by BuildUniqueValues()
        Dim rowIndex As Integer
        'rowIndex    Looping Variable

        If Not (valueInfo.ValOrder Is Nothing) Then

            'compute
            ReDim sortedValues(0)
            '   copy the column values for the call
            Dim columnValues(rowCount) As Object
            ' columnValues is used from index 1, and index 0 stays Nothing. Without a user order
            ' the matrix column is left unchanged.
            For rowIndex = 1 To rowCount
                columnValues(rowIndex) = matrix(column, rowIndex)
            Next rowIndex
            '   Call subroutine for value sort
            BuildUniqueValues(rowCount, columnValues, valueInfo.DataType, valueInfo.ValOrder, uniqueCount, sortedValues)
            '   Assign values from sortedValues back to the column
            For rowIndex = 1 To uniqueCount
                matrix(column, rowIndex) = sortedValues(rowIndex)
            Next rowIndex
        End If

    End Sub

    Public Sub ReorderMatches(ByRef count As Integer, ByRef values() As Object, ByRef rowIndex() As Integer, ByRef valueInfo As ValueModule.ValueType)
        'Description-
        '   Reorder the sorted values based on the user-defined order of the
        '   categorical values.
        'Variables Entering
        '      count       Number of values to sort
        '      values()    Array containing values being sorted
        '      valueInfo   Data type and value order of the values

        'Variables Leaving
        '      rowIndex()  Array containing the original row numbers for sort values
        'Variables Local to This Subroutine
        Dim uniqueValues() As Object
        'uniqueValues   Array containing unique values in the user-defined order
        Dim uniqueCount As Integer
        'uniqueCount   Number of unique values returned by BuildUniqueValues()
        Dim valueIndex As Integer
        'valueIndex   Looping Variable
        Dim orderIndex As Integer
        'orderIndex   Looping Variable
        Dim sortMode As Integer = 0
        ' The plain sort fills rowIndex first, and it stays that way when no user order is parsed.
        RankUtilities.OrderObjectValues(sortMode, count, values, rowIndex, valueInfo.DataType)
        ExportHelpers.ParseValueOrder(valueInfo)
        If Not (valueInfo.ValOrder Is Nothing) Then
            '   compute
            ReDim uniqueValues(0)
            '   Call subroutine for value sort

            BuildUniqueValues(count, values, valueInfo.DataType, valueInfo.ValOrder, uniqueCount, uniqueValues)
            '   code
            For valueIndex = 1 To count
                For orderIndex = 1 To uniqueCount
                    If StatisticsFunctions.AreVariantsEqual(valueInfo.DataType, values(valueIndex), uniqueValues(orderIndex)) Then
                        ' The slot is the value's position in the user order, not a row position.
                        ' For sorted values A,B,C and order C,A,B this sets rowIndex(1)=3,
                        ' rowIndex(2)=1 and rowIndex(3)=2. With repeated values the last matching
                        ' row is kept, and entries above uniqueCount keep the plain sort.
                        rowIndex(orderIndex) = valueIndex
                        Exit For
                    End If
                Next orderIndex
            Next valueIndex
        End If

    End Sub

    Public Sub BuildUniqueValues(ByRef valueCount As Integer, ByRef values() As Object, ByRef dataKind As ValueModule.DataKind, ByRef valueOrder() As Object, ByRef uniqueCount As Integer, ByRef uniqueValues() As Object)
        'Description-
        '   Find the unique values, first in the user-defined order and then
        '   any remaining values.

        'Variables Entering
        '      valueCount     Number of values in values()
        '      values()       Array containing values being sorted
        '      dataKind       Indicates whether data is numeric or not
        '      valueOrder()   Array containing the user-defined order of values
        'Variables Leaving
        '      uniqueCount    Unique number of values being sorted
        '      uniqueValues() Array containing unique values being sorted
        'Variables Local to This Subroutine
        Dim orderCount As Integer
        'orderCount   Number of values in valueOrder()
        Dim orderIndex As Integer
        'orderIndex   Loop index
        Dim valueIndex As Integer
        'valueIndex   Loop index
        Dim isNew As Boolean
        'isNew  Flag indicating if value is new
        Dim index As Integer
        'index   Loop index
        Dim uniqueIndex As Integer
        'uniqueIndex   Loop index
        uniqueCount = 0
        ' values is passed ByRef and sorted in place, so the caller's array comes back sorted.
        RankUtilities.SortValues(dataKind, valueCount, values)


        'Find all different values.
        'Add blank cell as first unique value.
        If valueCount >= 1 Then
            ' Only values(1) is tested. A blank is listed first only when the sort has left it in
            ' front.
            If CStr(values(1)) = Nothing Then
                uniqueCount = uniqueCount + 1
                ReDim Preserve uniqueValues(valueCount)
                uniqueValues(uniqueCount) = ""
            End If
        End If

        'Loop thru the user-defined order.
        If Not (valueOrder Is Nothing) Then
            ' Order entries are read from index 1, and index 0 of valueOrder is ignored. An entry
            ' with no matching value adds nothing.
            orderCount = valueOrder.GetUpperBound(0)
            ' A size of orderCount + valueCount holds every value even if all of them also match
            ' order entries. ReDim Preserve keeps a blank already listed first.
            ReDim Preserve uniqueValues(orderCount + valueCount)
            For orderIndex = 1 To orderCount
                For valueIndex = 1 To valueCount
                    If StatisticsFunctions.AreVariantsEqual(dataKind, values(valueIndex), valueOrder(orderIndex)) Then
                        uniqueCount = uniqueCount + 1
                        uniqueValues(uniqueCount) = values(valueIndex)
                        Exit For
                    End If
                Next valueIndex
            Next orderIndex
        End If

        ' This pass adds values missing from the user order, in sorted order. Sorted 1,2,2,3 with
        ' order 3,1 gives 3,1 and then 2. When uniqueCount already equals valueCount, no further
        ' distinct value can exist, so the pass is skipped.
        If uniqueCount < valueCount Then

            For index = 1 To valueCount
                isNew = True
                ' values is sorted at this point, so comparing with the previous entry skips runs
                ' of equal values. At index 1 the comparison is with values(0).
                If Not StatisticsFunctions.AreVariantsEqual(dataKind, values(index), values(index - 1)) Then
                    For uniqueIndex = 1 To uniqueCount
                        If StatisticsFunctions.AreVariantsEqual(dataKind, values(index), uniqueValues(uniqueIndex)) Then
                            isNew = False
                            Exit For
                        End If
                    Next uniqueIndex
                    If isNew Then
                        uniqueCount = uniqueCount + 1
                        uniqueValues(uniqueCount) = values(index)
                    End If
                End If
            Next index

        End If

        ' Trims the array so its upper bound equals uniqueCount. Without a user order nothing
        ' above resizes uniqueValues, so the caller's array must already have room for every
        ' distinct value.
        ReDim Preserve uniqueValues(uniqueCount)
    End Sub

    Public Sub ResolveIndexMap(ByRef count As Integer, ByRef values() As Object, ByRef sortIndex() As Integer, ByRef rankIndex() As Integer, ByRef valueInfo As ValueModule.ValueType)
        'Description
        ' Set up index arrays that point from the values to their sorted
        '   positions and back, honoring any user-defined value order.

        'Variables Entering
        '      count       Number of values to sort in values()
        '      values()    Array containing values being sorted
        '      valueInfo   Data type and value order of the values

        'Variables Leaving
        '      sortIndex() Array containing the row number of each sorted value
        '      rankIndex() Array containing the sorted position of each row


        'Variables Local to This Subroutine
        Dim reordered() As Integer
        'reordered   Array containing sort positions from the user-defined order
        Dim localValues() As Object
        'localValues   Array containing local values being sorted (same as values(1..count))
        Dim position As Integer
        'position   Sort Loop Counter
        Dim rankPosition As Integer
        'rankPosition   Sort Loop Counter
        Dim copyIndex As Integer
        'copyIndex    Sort Loop Counter
        Dim valuePosition As Integer
        'valuePosition    Sort Loop Counter
        Dim valueIndex As Integer
        'valueIndex    Sort Loop Counter

        ReDim sortIndex(count)
        ' Both arrays are used from index 1 to count.
        ReDim rankIndex(count)

        '   compute
        Dim kindCode As Integer = valueInfo.DataType
        'convert to integer
        RankUtilities.OrderObjectValues(kindCode, count, values, sortIndex, valueInfo.DataType)
        'convert back to DataKind
        valueInfo.DataType = CType(kindCode, ValueModule.DataKind)
        ' Now the values are sorted and the original order is
        ' remembered in sortIndex.
        ExportHelpers.ParseValueOrder(valueInfo)
        ' Without a user order, sortIndex stays as the plain sort left it.
        If Not (valueInfo.ValOrder Is Nothing) Then
            ' reorder the sorted values to the user-defined order
            ExportHelpers.ReadValueInfo(valueInfo)

            ReDim reordered(count)
            ReDim localValues(count)
            For valuePosition = 1 To count
                localValues(valuePosition) = values(valuePosition)
            Next valuePosition

            ' ReorderMatches sorts localValues again and rewrites sortIndex. values itself keeps
            ' the order left by OrderObjectValues.
            ReorderMatches(count, localValues, sortIndex, valueInfo)

            For position = 1 To count
                For valueIndex = 1 To count
                    ' Each position maps to the last row in values that is equal under Object =,
                    ' not under AreVariantsEqual.
                    If localValues(sortIndex(position)) = values(valueIndex) Then reordered(position) = valueIndex
                Next valueIndex
            Next position

            For copyIndex = 1 To count
                sortIndex(copyIndex) = reordered(copyIndex)
            Next copyIndex

        End If
        'rankIndex is index of sort order in row order.
        For rankPosition = 1 To count
            ' rankIndex is the inverse of sortIndex. For sortIndex = 3,1,2 this gives
            ' rankIndex(3)=1, rankIndex(1)=2 and rankIndex(2)=3. A row that never appears in
            ' sortIndex keeps rankIndex 0.
            rankIndex(sortIndex(rankPosition)) = rankPosition
        Next rankPosition

    End Sub

    ''' <summary>
    ''' Same steps as ResolveIndexMap without the inverse map. sortIndex is not redimensioned here,
    ''' so the caller must give it at least count + 1 entries.
    ''' </summary>
    Public Sub ResolveOrderedIndex(ByRef count As Integer, ByRef values() As Object, ByRef sortIndex() As Integer, ByRef valueInfo As ValueModule.ValueType)
        'Description
        ' Set up the index array that points from the sorted positions
        '   to the values, honoring any user-defined value order.

        'Variables Entering
        '      count       Number of values to sort in values()
        '      values()    Array containing values being sorted
        '      valueInfo   Data type and value order of the values

        'Variables Leaving
        '      sortIndex() Array containing the row number of each sorted value


        'Variables Local to This Subroutine
        Dim reordered() As Integer
        'reordered   Array containing sort positions from the user-defined order
        Dim localValues() As Object
        'localValues   Array containing local values being sorted (same as values(1..count))
        Dim position As Integer
        'position   Sort Loop Counter
        Dim valuePosition As Integer
        'valuePosition   Sort Loop Counter
        Dim valueIndex As Integer
        'valueIndex    Sort Loop Counter
        Dim copyIndex As Integer
        'copyIndex    Sort Loop Counter


        '   compute
        Dim kindCode As Integer = valueInfo.DataType
        'convert to integer
        RankUtilities.OrderObjectValues(kindCode, count, values, sortIndex, valueInfo.DataType)
        'convert back to DataKind
        valueInfo.DataType = CType(kindCode, ValueModule.DataKind)
        ' Now the values are sorted and the original order is
        ' remembered in sortIndex.
        ExportHelpers.ParseValueOrder(valueInfo)
        If Not (valueInfo.ValOrder Is Nothing) Then
            ' reorder the sorted values to the user-defined order
            ExportHelpers.ReadValueInfo(valueInfo)

            ReDim reordered(count)
            ReDim localValues(count)
            For valuePosition = 1 To count
                localValues(valuePosition) = values(valuePosition)
            Next valuePosition

            ReorderMatches(count, localValues, sortIndex, valueInfo)

            For position = 1 To count
                For valueIndex = 1 To count
                    If localValues(sortIndex(position)) = values(valueIndex) Then reordered(position) = valueIndex
                Next valueIndex

            Next position

            For copyIndex = 1 To count
                sortIndex(copyIndex) = reordered(copyIndex)
            Next copyIndex
        End If

    End Sub

    ''' <summary>
    ''' sortIndex is not redimensioned here, so the caller must give it at least count + 1 entries.
    ''' </summary>
    Public Sub MapDoubleValues(ByRef count As Integer, ByRef values() As Double, ByRef sortIndex() As Integer, ByRef valueInfo As ValueModule.ValueType)
        'Description
        ' Set up the index array that points from the sorted positions
        '   to the numeric values, honoring any user-defined value order.

        'Variables Entering
        '      count       Number of values to sort in values()
        '      values()    Array containing values being sorted
        '      valueInfo   Data type and value order of the values

        'Variables Leaving
        '      sortIndex() Array containing the row number of each sorted value


        'Variables Local to This Subroutine
        Dim reordered() As Integer
        'reordered   Array containing sort positions from the user-defined order
        Dim localValues() As Object
        'localValues   Array containing local values in sorted order
        Dim position As Integer
        'position   Sort Loop Counter
        Dim valuePosition As Integer
        'valuePosition   Sort Loop Counter
        Dim valueIndex As Integer
        'valueIndex    Sort Loop Counter
        Dim copyIndex As Integer
        'copyIndex    Sort Loop Counter

        ' Now the values are sorted and the original order is
        ' remembered in sortIndex.
        RankUtilities.SortIndices2(count, values, sortIndex)
        ExportHelpers.ParseValueOrder(valueInfo)
        If Not (valueInfo.ValOrder Is Nothing) Then
            ' reorder the sorted values to the user-defined order
            ReDim reordered(count)
            ReDim localValues(count)
            For valuePosition = 1 To count
                ' values keeps its original order, so localValues takes the values in sortIndex
                ' order.
                localValues(valuePosition) = values(sortIndex(valuePosition))
            Next valuePosition

            ReorderMatches(count, localValues, sortIndex, valueInfo)

            For position = 1 To count
                For valueIndex = 1 To count
                    ' CObj boxes the Double so it can be compared with the Object entries.
                    If localValues(sortIndex(position)) = CObj(values(valueIndex)) Then reordered(position) = valueIndex
                Next valueIndex
            Next position

            For copyIndex = 1 To count
                sortIndex(copyIndex) = reordered(copyIndex)
            Next copyIndex
        End If


    End Sub

    '==============================================================================
    Public Sub RegisterFactor(ByRef factors() As StatisticalTypes.FactorType, ByRef nameColumn As Integer, ByRef fixedColumn As Integer, ByRef factorCount As Integer, ByRef variables() As PlotData.VariableInfo)
        'Description- Adds the variable named in a column to the list of factors.


        Dim varColumn As Integer
        Dim valueInfo As ValueModule.ValueType
        Dim startColumn As Integer = 0

        ' A zero column means the name gave no column, and no factor is added.
        varColumn = ParserHelpers.ParseVariable(startColumn, variables(nameColumn).Values(0))
        'object column number of variable in Variable Sheet
        If varColumn > 0 Then
            ' factorCount rises before the write, so factors needs room for one more entry than
            ' the count passed in.
            factorCount = factorCount + 1
            factors(factorCount).Var.VarNo = varColumn
            'column number in storage sheet

            If fixedColumn > 0 Then
                factors(factorCount).Fixed = CInt(variables(fixedColumn).Values(0))
            ElseIf fixedColumn < 0 Then
                factors(factorCount).Fixed = 2
            End If
            ' A flag of 2, from the sheet or from a negative fixedColumn, is stored as -1. A zero
            ' fixedColumn leaves Fixed as it was.
            If factors(factorCount).Fixed = 2 Then factors(factorCount).Fixed = -1

            ' ReadValueInfo gets the column through VarNo, so VarNo must be set first.
            valueInfo.VarNo = varColumn
            '   read in
            ExportHelpers.ReadValueInfo(valueInfo)
            factors(factorCount).Var.DataType = valueInfo.DataType
            ' DataType is copied before InitFactor runs.
            ExportHelpers.InitFactor(factors(factorCount))
        End If

    End Sub
End Module
End Namespace
