Namespace Charting
Partial Module ExportHelpers

    ''' <summary>
    ''' Reads the ratio variables for one row and computes the ratio. The ratio, appraisal and
    ''' adjusted sale go in values(resultIndex + 1 to + 3). A record that is unusable or outside a
    ''' limit is flagged by setting vars(0).IsMissing and clearing values(0). missingCount is reset
    ''' on every call.
    ''' </summary>
    Public Sub CalculateRatios(ByVal row As Integer, _
                                      ByVal varCount As Integer, _
                                      ByRef vars() As ValueModule.ValueType, _
                                      ByRef values() As Object, _
                                      ByRef resultIndex As Integer, _
                                      ByRef missingCount As Integer, _
                                      ByRef timeAdjustRate As Double, _
                                      ByRef baseDate As Double, _
                                      ByRef timeAdjustFlag As Integer, _
                                      ByRef timeVar As ValueModule.ValueType, _
                                      ByRef boundaryMethod As Integer, _
                                      ByRef bounds As StatisticalTypes.RatioBoundaryType, _
                                      ByRef groupCenters() As Double, _
                                      ByRef lowerLevels() As Double, _
                                      ByVal upperLevels() As Double, _
                                      ByRef distanceSlopes() As Double, _
                                      ByRef removedCount As Integer, _
                                      ByRef removed() As StatisticalTypes.RemovedValueType, _
                                      ByRef groupCount As Integer, _
                                      ByRef groupNames() As Object, _
                                      ByRef distance As Double, _
                                      ByRef ratioType As BRAVATRO.Enums._RatioType, _
                                      ByRef ratioVars As StatisticalTypes.RatioVariableSet, _
                                      ByRef isGrouped As Boolean)
        ' This gets the ratio variable values and calculates the APP ratio.

        Dim appValue As Double
        Dim appVars() As ValueModule.ValueType
        Dim firstVar As Integer
        Dim timeValue As Double
        Dim index As Integer
        Dim minLevel As Double = Nothing
        Dim removalCount As Integer
        Dim monthsElapsed As Double
        Dim adjustedSale As Double
        Dim saleValue As Double
        Dim saleVars() As ValueModule.ValueType
        Dim maxLevel As Double = Nothing

        ' *****************************************************************
        ' initialize some values
        missingCount = 0

        ' When grouped, vars(1) is the group variable and is read too. Otherwise reading starts at
        ' vars(2).
        If isGrouped Then
            firstVar = 1
        Else
            firstVar = 2
        End If

        ' *****************************************************************
        ' get the variable values
        Select Case ratioType
            ' vars(2) is the appraisal and vars(3) the sale. Variables above 3 are read but not
            ' used in the ratio.
            Case BRAVATRO.Enums._RatioType.OneAppOneSale  ' ratio 1 (app/sale)
                ' Values
                ' APP
                For index = firstVar To varCount
                    vars(index).Row = row
                    If vars(index).VarNo > 0 Then ' Set Variable Value
                        values(vars(index).VarNo) = GetRowValue(vars(index))
                    Else
                        ' handle constant variables
                        values(0) = ""
                        vars(0).IsMissing = True
                    End If
                    If vars(index).IsMissing Then
                        missingCount += 1
                    End If
                Next index
                appValue = CDbl(values(vars(2).VarNo))
                ' assume 1 sale
                saleValue = CDbl(values(vars(3).VarNo))
            Case BRAVATRO.Enums._RatioType.SumAppSumSale  ' Sum Apps/Sum Sales
                ' Do the APP first
                ' Get Variable Value
                If isGrouped Then
                    vars(1).Row = row
                    If vars(1).VarNo > 0 Then ' Set Variable Value
                        values(vars(1).VarNo) = GetRowValue(vars(1))
                    Else
                        ' handle constant variables
                        values(0) = ""
                        vars(0).IsMissing = True
                    End If
                    If vars(1).IsMissing Then
                        missingCount += 1
                    End If
                End If
                ' Get the APP variables in Arrays
                appValue = 0
                ' The arrays are used from index 1, and index 0 is left unused.
                ReDim appVars(ratioVars.AppraisalCount)
                For index = 1 To ratioVars.AppraisalCount
                    appVars(index).VarNo = ratioVars.AppraisalVars(index).Var.VarNo
                    appVars(index).Row = row
                    If appVars(index).VarNo > 0 Then ' add variable to total
                        values(appVars(index).VarNo) = GetRowValue(appVars(index))
                        ' Only numeric values above 0 are added. If every part is skipped, the
                        ' total stays 0 and the record is marked missing below.
                        If IsNumeric(values(appVars(index).VarNo)) _
                                AndAlso values(appVars(index).VarNo) > 0 Then
                            appValue += values(appVars(index).VarNo)
                        End If
                    End If
                Next index
                ' Now the Sales
                saleValue = 0
                ReDim saleVars(ratioVars.SaleCount)
                For index = 1 To ratioVars.SaleCount
                    saleVars(index).VarNo = ratioVars.SaleVars(index).Var.VarNo
                    saleVars(index).Row = row
                    If saleVars(index).VarNo > 0 Then ' add variable to total
                        values(saleVars(index).VarNo) = GetRowValue(saleVars(index))
                        If IsNumeric(values(saleVars(index).VarNo)) _
                                AndAlso values(saleVars(index).VarNo) > 0 Then
                            saleValue += values(saleVars(index).VarNo)
                        End If
                    End If
                Next index
            ' Only the appraisal is read. With the sale fixed at 1, the ratio equals the
            ' appraisal.
            Case Else
                For index = firstVar To 2
                    vars(index).Row = row
                    If vars(index).VarNo > 0 Then ' Set Variable Value
                        values(vars(index).VarNo) = GetRowValue(vars(index))
                    Else
                        ' handle constant variables
                        values(0) = ""
                        vars(0).IsMissing = True
                    End If
                    If vars(index).IsMissing Then
                        missingCount += 1
                    End If
                Next index
                appValue = CDbl(values(vars(2).VarNo))
                saleValue = 1
        End Select

        ' *****************************************************************
        ' calculate ratio
        If IsNumeric(appValue) _
                And IsNumeric(saleValue) Then
            ' A zero or negative appraisal or sale marks the record missing instead of dividing.
            If appValue > 0 And saleValue > 0 Then
                adjustedSale = saleValue
                If timeAdjustFlag = 1 Then ' there is an additional time variable, get value
                    timeVar.Row = row
                    timeValue = GetRowValue(timeVar)
                    If Not timeVar.IsMissing Then
                        ' No adjustment is made when the rate or the time value is zero, or when
                        ' the time value equals that large negative constant.
                        If Not timeAdjustRate = 0 And Not timeValue = 0 And Not timeValue = -1.7000000000000001E+308 Then
                            ' Days since baseDate are turned into months of 30.4375 days, which is
                            ' 365.25 / 12. For example, 365.25 days gives 12 months. At a rate of
                            ' 0.01 the sale is multiplied by 1 - 0.12, so 100000 becomes 88000.
                            ' Dates before baseDate give negative months and raise the sale.
                            monthsElapsed = (timeValue - baseDate) / 30.4375
                            adjustedSale = adjustedSale * (1 - (monthsElapsed * timeAdjustRate))
                        End If
                    End If
                End If
                ' For example, an appraisal of 90000 over an adjusted sale of 88000 gives about
                ' 1.0227.
                values(resultIndex + 1) = appValue / adjustedSale
                values(resultIndex + 2) = appValue
                values(resultIndex + 3) = adjustedSale
                removalCount = 0
                ' check for a removal condition
                ' Min Ratio
                If bounds.MinRatioFlag = 1 Then ' check minimum
                    If values(resultIndex + 1) < bounds.MinRatio Then
                        removalCount += 1
                        ' Every reason found for this record writes into the same entry,
                        ' removedCount + 1. RatioValue, Group and Row are simply written again.
                        ' Ratio limits go in Reason1 and $/sqft limits in Reason2, so one entry
                        ' can hold both kinds. The caller must size removed to at least
                        ' removedCount + 1.
                        With removed(removedCount + 1)
                            .RatioValue = values(resultIndex + 1)
                            If isGrouped Then ' grouped
                                .Group = values(vars(1).VarNo)
                            End If
                            .Reason1 = "Less than Minimum Ratio of " & bounds.MinRatio & "."
                            .Row = row
                        End With
                    End If
                End If
                ' Max Ratio
                If bounds.MaxRatioFlag = 1 Then ' check maximum
                    If values(resultIndex + 1) > bounds.MaxRatio Then
                        removalCount += 1
                        With removed(removedCount + 1)
                            .RatioValue = values(resultIndex + 1)
                            If isGrouped Then ' grouped
                                .Group = values(vars(1).VarNo)
                            End If
                            .Reason1 = "Greater than Maximum Ratio of " & bounds.MaxRatio & "."
                            .Row = row
                        End With
                    End If
                End If
                ' Sale price per square foot
                If boundaryMethod = 2 Then
                    ' set the predicted ratio for this record
                    If distance > 0 Then
                        ' set the predicted ratio for this record
                        If isGrouped Then ' grouped
                            ' If no group name matches, minLevel stays 0 and the lower check
                            ' cannot remove a positive ratio. If names repeat, the last match
                            ' wins.
                            For index = 1 To groupCount
                                If groupNames(index) = values(vars(1).VarNo) Then
                                    ' The lower level widens as distance grows. For example, level
                                    ' 0.9, distance 4 and slope 0.02 give 0.9 - 0.08 = 0.82.
                                    minLevel = lowerLevels(index) - (distance * distanceSlopes(index))
                                End If
                            Next index
                        Else
                            ' Ungrouped levels and slopes are kept at index 0.
                            minLevel = lowerLevels(0) - (distance * distanceSlopes(0))
                        End If
                    Else
                        ' With no distance, the lower level is 0, so no positive ratio falls below
                        ' it.
                        minLevel = 0
                    End If
                    ' Min
                    If values(resultIndex + 1) < minLevel Then
                        removalCount += 1
                        With removed(removedCount + 1)
                            .RatioValue = values(resultIndex + 1)
                            If isGrouped Then ' grouped
                                .Group = values(vars(1).VarNo)
                            End If
                            .Reason2 = "Less than Assessment level in $/sqft of " & FormatHelpers.FormatNumber(minLevel, ReportSettings.NumberFormats(4)) & ", a distance of " & distance & " Sqrt Miles/DOM from Subject."
                            .Row = row
                        End With
                    End If
                    ' Max
                    If distance > 0 Then
                        If isGrouped Then ' grouped
                            For index = 1 To groupCount
                                If groupNames(index) = values(vars(1).VarNo) Then
                                    maxLevel = upperLevels(index) + (distance * distanceSlopes(index))
                                End If
                            Next index
                        Else
                            maxLevel = upperLevels(0) + (distance * distanceSlopes(0))
                        End If
                    Else
                        maxLevel = 1000
                    End If
                    ' A level of 0 comes from no group matching or from a zero upper level. It is
                    ' treated as no upper limit, the same as the 1000 used when there is no
                    ' distance.
                    If maxLevel = 0 Then
                        maxLevel = 1000
                    End If
                    If values(resultIndex + 1) > maxLevel Then
                        removalCount += 1
                        With removed(removedCount + 1)
                            .RatioValue = values(resultIndex + 1)
                            If isGrouped Then ' grouped
                                .Group = values(vars(1).VarNo)
                            End If
                            .Reason2 = "Greater than Assessment level in $/sqft of " & FormatHelpers.FormatNumber(maxLevel, ReportSettings.NumberFormats(4)) & ", a distance of " & distance & " Sqrt Miles/DOM from Subject."
                            .Row = row
                        End With
                    End If
                End If
                ' A record counts once in removedCount however many reasons it failed. Removed
                ' records are marked through vars(0), the same way as missing ones, and are added
                ' to missingCount.
                If removalCount > 0 Then
                    ' remove the record
                    removedCount += 1
                    values(0) = ""
                    vars(0).IsMissing = True
                    missingCount += 1
                End If
            Else
                values(0) = ""
                vars(0).IsMissing = True
                missingCount += 1
            End If
        Else
            values(0) = ""
            vars(0).IsMissing = True
            missingCount += 1
        End If

    End Sub
    ''' <summary>
    ''' Row and column are 1-based and are moved to the sheet's 0-based cells. Negative numbers are
    ''' taken as their absolute value.
    ''' </summary>
    Public Sub SetCellValueSafe(ByVal sheet As FarPoint.Win.Spread.SheetView, _
                                                 ByVal row As Integer, _
                                                 ByVal column As Integer, _
                                                 ByVal value As Object)
        ' copies a given record (Column) back to the data spread.
        ' this procedure is used sometimes where the setting of the
        ' variable value is in another procedure

        row = Math.Abs(row)
        column = Math.Abs(column)
        Try
            ' Nothing clears the cell rather than writing an empty value.
            If value Is Nothing Then
                ' Clears the data spread in case of a removal
                sheet.ClearRange(row - 1, column - 1, 1, 1, True)
            Else
                ' for Data Spread (Row and Column names are not called and only exist inside the spread
                ' therefore their value (number) must be added. Variable spreads (COL, LAG and GR) have the values
                ' as string. 
                If sheet Is AppContext.ChartFormFactory.ActiveForm.DataSheet Then
                    ' Only the data sheet converts the value by the column's kind. The variable
                    ' sheets keep the value as given.
                    value = SpreadHelpers.ConvertValueByKind(value, GetVarType(column))
                End If
                sheet.SetValue(row - 1, column - 1, value)
            End If
        Catch _err As System.Exception
            ' The set is retried only for values longer than 32767 characters, truncated to that
            ' length. Any other failure leaves the cell unchanged.
            If Len(value) > 32767 Then
                value = Left(value, 32767)
                sheet.SetValue(row - 1, column - 1, value)
            End If
        End Try

        ' The cell is marked with its 1-based row and column even when the set failed.
        ReportSettings.ChangeLog.MarkCell(row, column)
    End Sub

    ''' <summary>
    ''' Writes a value into the data sheet at row and column (1-based), through SetCellValueSafe.
    ''' </summary>
    Public Sub SetCellValue(ByVal value As Object, ByVal row As Integer, ByVal column As Integer)
        SetCellValueSafe(AppContext.ChartFormFactory.ActiveForm.DataSheet, row, column, value)
    End Sub

    ''' <summary>
    ''' One field of a variable's information, read from the variable sheet where ApplyCellChange
    ''' writes it: row field + 1, column = the variable number (both 1-based).
    ''' </summary>
    Public Function GetFieldValue(ByVal field As ImportSettings.VariableField, ByVal column As Integer) As Object
        Return GetCellValue(AppContext.ChartFormFactory.ActiveForm.VarInfoSheet, field + 1, column)
    End Function

    ''' <summary>The data kind of variable varNo (its ColumnSpan field, as ReadVarInfoField reads it).</summary>
    Public Function GetVarType(ByVal varNo As Integer) As ValueModule.DataKind
        Return CType(CInt(GetFieldValue(ImportSettings.VariableField.ColumnSpan, varNo)), ValueModule.DataKind)
    End Function

    ''' <summary>The format of variable varNo (its Format2 field).</summary>
    Public Function GetVariableFormat(ByVal varNo As Integer) As String
        Return CStr(GetFieldValue(ImportSettings.VariableField.Format2, varNo))
    End Function

    ''' <summary>The label of variable varNo (its ColumnHeader2 field).</summary>
    Public Function GetVariableLabel(ByVal varNo As Integer) As String
        Return CStr(GetFieldValue(ImportSettings.VariableField.ColumnHeader2, varNo))
    End Function

    ''' <summary>
    ''' The number (1-based column) of the variable with this name, compared without case and
    ''' outer blanks; 0 when no variable has it.
    ''' </summary>
    Public Function FindVariableIndex(ByVal name As String) As Integer
        Dim column As Integer
        For column = 1 To Tolerances.MaxColumns
            If UCase(Trim(CStr(GetFieldValue(ImportSettings.VariableField.Column2, column)))) = UCase(Trim(name)) Then
                Return column
            End If
        Next column
        Return 0
    End Function

    ''' <summary>
    ''' The value the variable sheet's ColumnSpan cell holds for a data kind: its number, the
    ''' value ReadVarInfoField and GetVarType turn back into the kind.
    ''' </summary>
    Public Function GetKindIndex(ByVal kind As ValueModule.DataKind) As Integer
        Return CInt(kind)
    End Function

    ''' <summary>
    ''' The value of variable v.VarNo in row v.Row of the data sheet (both 1-based). An empty cell,
    ''' a value in v.Missing(1 to NumMissing), a non-number for a numeric variable or a transform
    ''' outside its domain sets v.IsMissing and gives the missing value (-1.7E+308 for a numeric or
    ''' date variable, "" for text). A numeric value goes through the variable's power transform
    ''' (powertrans, addconstant); a date is read as its day number.
    ''' </summary>
    Public Function GetRowValue(ByRef v As ValueModule.ValueType) As Object
        Dim value As Object = GetCellValue(AppContext.ChartFormFactory.ActiveForm.DataSheet, v.Row, v.VarNo)
        Dim index As Integer
        Dim missingValue As Object = ""
        If v.InternalType = BRAVATRO.Enums._InternalType.Numeric Or v.InternalType = BRAVATRO.Enums._InternalType.Date Then
            missingValue = -1.7E+308
        End If
        v.IsMissing = False
        If value Is Nothing OrElse Trim(CStr(value)) = "" Then
            v.IsMissing = True
            Return missingValue
        End If
        For index = 1 To v.NumMissing
            If CStr(v.Missing(index)) = CStr(value) Then
                v.IsMissing = True
                Return missingValue
            End If
        Next index
        Select Case v.InternalType
            Case BRAVATRO.Enums._InternalType.Numeric
                If Not IsNumeric(value) Then
                    v.IsMissing = True
                    Return missingValue
                End If
                value = ApplyForwardTransform(v.powertrans, v.addconstant, CDbl(value))
                If value = -1.7E+308 Then
                    v.IsMissing = True
                    Return missingValue
                End If
            Case BRAVATRO.Enums._InternalType.Date
                If IsDate(value) Then
                    value = CDate(value).ToOADate()
                ElseIf Not IsNumeric(value) Then
                    v.IsMissing = True
                    Return missingValue
                End If
        End Select
        Return value
    End Function

    ''' <summary>
    ''' Does nothing for column 0 or less. The variable sheet row is field + 1.
    ''' </summary>
    Public Sub ApplyCellChange(ByVal value As Object, _
                                      ByVal field As ImportSettings.VariableField, _
                                      ByVal column As Integer)
        '******************************************************************************
        ' This updates UPDATES the Variable Spread
        Dim previousKind As ValueModule.DataKind

        If column > 0 Then
            Select Case field
                Case ImportSettings.VariableField.Column2 ' Calculation Configuration
                    ' Variable Configuration Grid
                    If Not ReportSettings.IsOpening And Not AppContext.ChartFormFactory.ActiveForm.IsLoadingFile Then
                        SetVariableName( _
                            column, _
                            True, _
                            False, _
                            CStr(value), _
                            AppContext.ChartFormFactory.ActiveForm.GrdFrmLoadedFlag)
                    Else
                        SetCellValueSafe( _
                            AppContext.ChartFormFactory.ActiveForm.VarInfoSheet, _
                            field + 1, _
                            column, _
                            value)
                    End If
                Case ImportSettings.VariableField.Header2 ' Variable Definitions
                    ' The definition is written to the grid before it is checked against the data.
                    SetCellValueSafe( _
                        AppContext.ChartFormFactory.ActiveForm.VarInfoSheet, _
                        field + 1, _
                        column, _
                        value)
                    If Not ReportSettings.IsOpening Then
                        If AppContext.ChartFormFactory.ActiveForm.IsLoadingFile Then
                            ' While loading, empty definitions are skipped and the result of the
                            ' check is ignored.
                            If CStr(value) <> "" Then
                                ' this colum is locked so don't let the message pop up!!
                                FormulaHelpers.TryApplyFormula( _
                                    column, _
                                    value, _
                                    Not AppContext.ChartFormFactory.ActiveForm.IsRunningScript And Not AppContext.ChartFormFactory.ActiveForm.IsLoadingFile, _
                                    True)
                            End If
                        Else
                            ' Validate Variable values against data file
                            If FormulaHelpers.TryApplyFormula( _
                                    column, _
                                    value, _
                                    Not AppContext.ChartFormFactory.ActiveForm.IsRunningScript And Not AppContext.ChartFormFactory.ActiveForm.IsLoadingFile, _
                                    True) Then
                                ' See if this is a user defined variable
                                If AppContext.ChartFormFactory.ActiveForm.TransformTable.IsUserDefined Then
                                    ' Don't allow empty names
                                    If Trim(value) <> "" Then
                                        ' Only notify at certain times
                                        If Not AppContext.ChartFormFactory.ActiveForm.IsLoadingFile Then
                                            ' turn on a flag to let Post SetValue complete execution and see if any variables in the grid are still in error
                                            ' if no more variables are in error then a message should be displayed to the user
                                            AppContext.ChartFormFactory.ActiveForm.TransformTable.ErrorCheckPending = True
                                        End If
                                    End If
                                Else
                                    ' real data variable error, Display the error message
                                    If Not AppContext.ChartFormFactory.ActiveForm.IsRunningScript Then
                                        FormulaHelpers.SetToolbarState _
                                            (True)
                                    End If
                                End If
                            End If
                            ' Inside a script the recalculation is deferred by setting a flag.
                            If AppContext.ChartFormFactory.ActiveForm.IsRunningScript Then
                                AppContext.ChartFormFactory.ActiveForm.TransformTable.RecalcPending = True
                            End If
                            ' This is set after every edit made outside loading, whether or not
                            ' the formula check passed.
                            AppContext.ChartFormFactory.ActiveForm.TransformTable.IsModified = True
                        End If
                    End If
                Case ImportSettings.VariableField.ColumnSpan ' General Settings
                    ' Default Type
                    previousKind = ReportSettings.ColumnKinds(column)
                    ' set the chosen type
                    value = GetFieldType(value)
                    ' ColumnKinds keeps the field type, while the grid cell receives its index
                    ' from GetKindIndex.
                    ReportSettings.ColumnKinds(column) = value
                    ' get correct index of current values in update cell
                    value = GetKindIndex(value)

                    SetCellValueSafe( _
                        AppContext.ChartFormFactory.ActiveForm.VarInfoSheet, _
                        field + 1, _
                        column, _
                        value)
                    ' The cell type is reapplied only when the kind changed. The adjustment reset
                    ' is skipped during scripts, loading and undo.
                    If ReportSettings.ColumnKinds(column) <> previousKind Then
                        ApplyColumnCellType(column)
                        If Not AppContext.ChartFormFactory.ActiveForm.IsRunningScript And _
                                Not AppContext.ChartFormFactory.ActiveForm.IsLoadingFile And _
                                Not AppContext.ChartFormFactory.ActiveForm.IsUndoing Then
                            ' set adjustment clear not needed, if setting for time adjustment not changed.
                            ResetColumnAdjustment(column)
                        End If
                    End If
                Case Else
                    ' all other grids
                    SetCellValueSafe( _
                        AppContext.ChartFormFactory.ActiveForm.VarInfoSheet, _
                        field + 1, _
                        column, _
                        value)
            End Select
        End If

    End Sub
    ''' <summary>
    ''' Parses text into indices and copies them into row rowIndex of matrix, columns 1 to
    ''' counts(rowIndex). Column 0 is not written.
    ''' </summary>
    Public Sub FillMatrixColumns(ByRef rowIndex As Integer, _
                                                 ByRef text As String, _
                                                 ByRef counts() As Integer, _
                                                 ByRef matrix(,) As Integer)
        Dim col As Integer
        Dim upper As Integer
        Dim indices(0) As Integer

        Call ParserHelpers.ParseIndexList(0, _
                                (text), _
                                ReportSettings.SortColumnIndex, _
                                counts(rowIndex), _
                                indices, _
                                False, _
                                "")
        For col = 1 To counts(rowIndex)
            upper = UBound(matrix, 2)
            If col > upper Then  ' Expand matrix. 
                ' ReDim Preserve can only change the last dimension, so the matrix widens to
                ' counts(rowIndex) columns and keeps its rows.
                ReDim Preserve matrix(UBound(matrix, 1), counts(rowIndex))
            End If
            matrix(rowIndex, col) = indices(col)
        Next col
    End Sub
End Module
End Namespace
