' Configures and measures the active grid form's data sheet: it binds a column's cell type and
' editor by the variable's data kind, finds how far data extends in rows and columns, sizes a
' column to its rendered text, and rewrites formula text one character at a time. Most routines
' reach the sheet through Charting.AppContext.ActiveForm.ActiveForm(), so they act on whichever
' form is active when called. Callers pass 1-based rows and columns, which are converted to the
' sheet's 0-based indexes, except in the two extent scanners, whose ranges are 0-based.
' GetMaxUnlockedColumnExtent bounds FindLastFilledRow with GetLastDataRow and GetLastDataColumn,
' and AutoFitColumnWidth limits its row scan with LastDataRow.
Option Strict Off
Option Explicit On

Namespace Charting
Partial Friend Module ExportHelpers

    ''' <summary>
    ''' C is the 1-based variable column, so the sheet column is C - 1. Each handled data kind gets
    ''' its own cell type, built from the variable's Format2 field where one is taken, plus a
    ''' matching editor from the form. Any other data kind leaves the column's existing cell type
    ''' and editor as they were.
    ''' </summary>
    Public Sub ApplyColumnCellType(ByVal C As Integer)
        Dim FormatD As String
        Dim DType As ValueModule.DataKind
        Dim MCellType As ValueModule.ComboCellType
        Dim DateCellType As ImportSettings.ImportState
        Dim CheckType As ImportSettings.CheckCellType
        Dim FlexFormat As BRAVATRO.GridForm
        FlexFormat = Charting.AppContext.ActiveForm.ActiveForm()

        FormatD = CStr(GetFieldValue(ImportSettings.VariableField.Format2, C))
        DType = GetVarType(C)
        Select Case DType
            Case ValueModule.DataKind.Ascending2
                MCellType = New ValueModule.ComboCellType(FormatD, C)
                FlexFormat.DataSheet.Columns(C - 1).CellType = MCellType
                FlexFormat.DataSheet.Columns(C - 1).Editor = FlexFormat.ColumnEditor

            Case ValueModule.DataKind.Text2
                DateCellType = New ImportSettings.ImportState(C)
                FlexFormat.DataSheet.Columns(C - 1).CellType = DateCellType
                FlexFormat.DataSheet.Columns(C - 1).Editor = FlexFormat.ExportOptions
                Exit Select

            Case ValueModule.DataKind.Date2
                CheckType = New ImportSettings.CheckCellType(FormatD, C)
                FlexFormat.DataSheet.Columns(C - 1).CellType = CheckType
                FlexFormat.DataSheet.Columns(C - 1).Editor = FlexFormat.RowFilterState

        End Select
        ' Clears only this local reference; the form and the sheet settings just applied stay in
        ' place.
        FlexFormat = Nothing
    End Sub

    ''' <summary>
    ''' Scans column col upward from row lastRow to row 1 and returns the first row whose cell holds
    ''' a value, or 0 if none does. A col below 1 or a lastRow below 1 also gives 0. Both arguments
    ''' are ByRef but are only read. Example: lastRow 10 with data down to row 4 checks rows 10
    ''' through 4 and returns 4.
    ''' </summary>
    Public Function FindLastFilledRow(ByRef col As Integer, ByRef lastRow As Integer) As Integer
        Dim cellType As Integer
        Dim foundRow As Integer = 0

        If col < 1 Then
            foundRow = 0
        Else
            For row As Integer = lastRow To 1 Step -1
                If GetCellValue(Charting.AppContext.ActiveForm.ActiveForm().DataSheet, row, col) IsNot Nothing Then
                    ' GetTypeCode of a non-null value's type is never TypeCode.Empty (0), so in
                    ' practice any non-null cell counts as filled.
                    cellType = CInt(System.Type.GetTypeCode(GetCellValue(Charting.AppContext.ActiveForm.ActiveForm().DataSheet, row, col).GetType()))
                Else
                    cellType = 0
                End If
                If cellType <> 0 Then
                    foundRow = row
                    Exit For
                End If
            Next
        End If
        Return foundRow
    End Function

    ''' <summary>The last row (1-based) of the data sheet that holds data; 0 when it is empty.</summary>
    Public Function GetLastDataRow() As Integer
        Return Charting.AppContext.ActiveForm.ActiveForm().DataSheet.NonEmptyRowCount
    End Function

    ''' <summary>The last column (1-based) of the data sheet that holds data; 0 when it is empty.</summary>
    Public Function GetLastDataColumn() As Integer
        Return Charting.AppContext.ActiveForm.ActiveForm().DataSheet.NonEmptyColumnCount
    End Function

    ''' <summary>
    ''' The last row (1-based) of column col (1-based) of the sheet whose cell holds a value; 0 when
    ''' the column is empty.
    ''' </summary>
    Public Function LastDataRow(ByVal sheet As FarPoint.Win.Spread.SheetView, ByVal col As Integer) As Integer
        Dim row As Integer
        ' The start is the sheet-wide NonEmptyRowCount rather than this column's own extent, so a
        ' shorter column is walked down from there to its last value. A cell counts as filled only
        ' by being non-null.
        For row = sheet.NonEmptyRowCount To 1 Step -1
            If GetCellValue(sheet, row, col) IsNot Nothing Then Return row
        Next row
        Return 0
    End Function

    ''' <summary>
    ''' firstColumn and columnCount select 0-based column indexes firstColumn .. firstColumn +
    ''' columnCount - 1. The result is the highest 1-based filled row over those columns, or 0
    ''' if all are empty.
    ''' </summary>
    Public Function GetMaxNonEmptyRowExtent(ByVal sh As FarPoint.Win.Spread.SheetView, ByVal firstColumn As Integer, ByVal columnCount As Integer) As Integer
        Dim col, lastRow, row, maxRow, lastColumn As Integer
        Dim cellType As Integer

        ' Inclusive 0-based end of the column range; firstColumn 2 with columnCount 3 covers
        ' indexes 2, 3 and 4. A columnCount of 0 skips the loop and returns 0.
        lastColumn = firstColumn - 1 + columnCount

        ' 0-based index of the last row that can hold data. The function name serves as the result
        ' variable and starts at 0.
        lastRow = sh.NonEmptyRowCount - 1
        maxRow = 0

        For col = firstColumn To lastColumn
            ' Rows at or below the best extent found so far are not rescanned. Example: column 0
            ' filled to row 5 gives maxRow 5, so the next column only scans indexes down to 5,
            ' that is 1-based row 6 and beyond.
            For row = lastRow To maxRow Step -1
                ' The loop variables are 0-based, but GetCellValue takes 1-based row and column,
                ' hence the +1 on both.
                If GetCellValue(sh, row + 1, col + 1) IsNot Nothing Then
                    cellType = CInt(System.Type.GetTypeCode(GetCellValue(sh, row + 1, col + 1).GetType()))
                Else
                    cellType = 0
                End If
                If cellType <> 0 Then
                    maxRow = row + 1
                    Exit For
                End If
            Next
            ' A column that finds nothing above the bound leaves maxRow at its previous value, so
            ' the result never shrinks from one column to the next.
            If maxRow > GetMaxNonEmptyRowExtent Then
                GetMaxNonEmptyRowExtent = maxRow
            End If
        Next
    End Function

    ''' <summary>
    ''' The same scan transposed: firstRow and rowCount select 0-based row indexes, and the result
    ''' is the highest 1-based filled column over those rows, or 0.
    ''' </summary>
    Public Function GetMaxNonEmptyColumnExtent(ByVal Sh As FarPoint.Win.Spread.SheetView, ByVal firstRow As Integer, ByVal rowCount As Integer) As Integer
        Dim CellType, i, row, lastColumn, maxColumn, lastRow As Integer

        ' Inclusive 0-based end of the row range; firstRow 0 with rowCount 4 covers rows 0 to 3.
        lastRow = firstRow - 1 + rowCount

        lastColumn = Sh.NonEmptyColumnCount - 1
        maxColumn = 0

        For row = firstRow To lastRow
            ' Columns at or left of the best extent so far are skipped. If row 0 is filled out to
            ' 1-based column 7, later rows scan only down to index 7, that is column 8 and beyond.
            For i = lastColumn To maxColumn Step -1
                If GetCellValue(Sh, row + 1, i + 1) IsNot Nothing Then
                    CellType = CInt(System.Type.GetTypeCode(GetCellValue(Sh, row + 1, i + 1).GetType()))
                Else
                    CellType = 0
                End If
                If CellType <> 0 Then
                    maxColumn = i + 1
                    Exit For
                End If
            Next
            ' maxColumn carries over between rows, so a row with nothing beyond the bound cannot
            ' lower the result.
            If maxColumn > GetMaxNonEmptyColumnExtent Then
                GetMaxNonEmptyColumnExtent = maxColumn
            End If
        Next
    End Function

    ''' <summary>
    ''' Returns a width in sheet units for 1-based column col: the widest of the default column
    ''' width (when IncludeHeader), the visible header text (unless Numeric), and each data value as
    ''' formatted and measured with the column font, capped at MaxColWidth when that is above 0. Any
    ''' exception gives the default column width instead. CInt rounds the Single result, taking
    ''' halves to the even integer.
    ''' </summary>
    Public Function AutoFitColumnWidth(ByVal sh As FarPoint.Win.Spread.SheetView, ByVal col As Integer, _
                                 Optional ByVal Numeric As Boolean = False, _
                                 Optional ByVal IncludeHeader As Boolean = True, Optional ByVal MaxColWidth As Integer = 0) As Integer

        Dim g As System.Drawing.Graphics = Nothing
        Dim f As System.Drawing.Font
        Dim colWid As Single
        Dim v As Object
        Dim msgw As Single
        Dim CellType As String
        Dim i, j As Integer
        Dim cellVarInfo As ImportSettings.VarInfoType
        Dim wid, MinChrWid As Single
        Dim r As Integer
        Dim fpSheet As FarPoint.Win.Spread.SheetView

        Try
            fpSheet = sh
            colWid = 0

            ' Data rows are scanned only up to the last filled row of this column, so empty rows
            ' below it add no work.
            r = LastDataRow(fpSheet, col)
            g = Charting.AppContext.ActiveForm.ActiveForm().CreateGraphics
            f = fpSheet.Columns(col - 1).Font
            If f Is Nothing Then
                f = fpSheet.DefaultStyle.Font
            End If

            ' Per-value padding scaled by zoom; at ZoomFactor 1.5 it is 2, at 0.5 it is 6.
            MinChrWid = 3 / fpSheet.ZoomFactor

            If IncludeHeader Then
                ' Seeds the width with the default column width, so the result is never narrower
                ' unless MaxColWidth cuts it. When IncludeHeader is False and Numeric is True, the
                ' width starts at 0.
                colWid = CType(fpSheet.Columns.Default, FarPoint.Win.Spread.Column).Width
            End If

            If Not Numeric Then
                For j = 1 To fpSheet.ColumnHeader.RowCount
                    If fpSheet.ColumnHeader.Rows(j - 1).Visible = True Then
                        msgw = g.MeasureString(fpSheet.ColumnHeader.Cells(j - 1, col - 1).Text, fpSheet.ColumnHeader.Rows(j - 1).Font).Width
                        ' A header cell drawn by one of the form's three button renderers gets
                        ' room for that button's picture plus 5 extra units next to the text.
                        If fpSheet.ColumnHeader.Cells(j - 1, col - 1).Renderer Is Charting.AppContext.ActiveForm.ActiveForm().ECHR_Filter Then
                            msgw = msgw + (CType(Charting.AppContext.ActiveForm.ActiveForm().ECHR_Filter, FarPoint.Win.FpButton).Picture.Width + 5)
                        ElseIf fpSheet.ColumnHeader.Cells(j - 1, col - 1).Renderer Is Charting.AppContext.ActiveForm.ActiveForm().ECHR_Trans Then
                            msgw = msgw + (CType(Charting.AppContext.ActiveForm.ActiveForm().ECHR_Trans, FarPoint.Win.FpButton).Picture.Width + 5)
                        ElseIf fpSheet.ColumnHeader.Cells(j - 1, col - 1).Renderer Is Charting.AppContext.ActiveForm.ActiveForm().ECHR_TransFilter Then
                            msgw = msgw + (CType(Charting.AppContext.ActiveForm.ActiveForm().ECHR_TransFilter, FarPoint.Win.FpButton).Picture.Width + 5)
                        End If

                        If msgw > colWid Then
                            colWid = msgw
                        End If
                    End If
                Next
            End If

            If fpSheet Is Charting.AppContext.ActiveForm.ActiveForm().DataSheet Then

                ' For the data sheet the display format comes from the variable's stored settings.
                ' An empty format, or one that matches resource 171976 when upper-cased, is
                ' replaced by a default for the two handled kinds; any other kind keeps its stored
                ' format.
                ReadVarInfoField(ImportSettings.VariableField.All, col, cellVarInfo)
                CellType = cellVarInfo.Format
                Select Case cellVarInfo.DataType
                    Case ValueModule.DataKind.Ascending2
                        If CellType = "" Or UCase(CellType) = ResourceStrings.GetString(171976) Then
                            CellType = ResourceStrings.GetString(171991)
                        End If
                    Case ValueModule.DataKind.Date2
                        If CellType = "" Or UCase(CellType) = ResourceStrings.GetString(171976) Then
                            CellType = ResourceStrings.GetString(171782)
                        End If
                End Select
                For i = 1 To r
                    v = GetCellValue(fpSheet, i, col)

                    ' With CellFormatMode 1, FormatCell(col, v) runs for each row first; v is then
                    ' still formatted and measured below.
                    If Tolerances.CellFormatMode = 1 Then FormatCell(col, v)

                    If Not TypeOf v Is String Then
                        Try
                            ' Strings are measured as they are. Other values are formatted first,
                            ' and a format string that throws falls back to Format with an empty
                            ' format.
                            v = Format(v, CellType)
                        Catch Excep As Exception
                            v = Format(v, "")
                        End Try
                    End If
                    If v IsNot Nothing Then
                        wid = g.MeasureString(CStr(v), f).Width + MinChrWid
                        If wid > colWid Then
                            colWid = wid
                        End If
                    End If
                Next
            Else
                ' Sheets other than the data sheet pick their format from the data kind named by
                ' the column Tag, with one format for Ascending2 and another for every other kind.
                If GetFieldType(CStr(fpSheet.Columns(col - 1).Tag)) = ValueModule.DataKind.Ascending2 Then
                    CellType = ResourceStrings.GetString(267715)
                Else
                    CellType = ResourceStrings.GetString(171782)
                End If

                ' Rows 1 and 2 of these sheets are left out of the measurement; values start at
                ' row 3.
                For i = 3 To r
                    v = GetCellValue(fpSheet, i, col)
                    If Not TypeOf v Is String Then
                        Try
                            v = Format(v, CellType)
                        Catch Excep As Exception
                            v = Format(v, "")
                        End Try
                    End If
                    If v IsNot Nothing Then
                        wid = g.MeasureString(CStr(v), f).Width + MinChrWid
                        If wid > colWid Then
                            colWid = wid
                        End If
                    End If
                Next
            End If

            ' Applies only when a positive MaxColWidth is given; 0 means no cap.
            If MaxColWidth > 0 Then If colWid > MaxColWidth Then colWid = MaxColWidth

            g.Dispose()
        Catch excep As Exception
            ' The Graphics object is released on the failure path as well; without this, a
            ' measuring error would leave it undisposed.
            If g IsNot Nothing Then g.Dispose()
            colWid = CType(sh.Columns.Default, FarPoint.Win.Spread.Column).Width
        End Try

        Return CInt(colWid)
    End Function

    ''' <summary>
    ''' Walks onevariable one character at a time. Inside a region opened by the resource 175864
    ''' character, every character is copied unchanged. Outside it, each matched character is
    ''' swapped for a resource string, and the resource 50052 character is dropped. cchar chooses
    ''' which character maps to resource 328415 and defaults to ValueModule.Separator when empty.
    ''' The 175864 character itself is always copied.
    ''' </summary>
    Public Function ReplaceUnquotedOperators(ByVal onevariable As String, Optional ByVal [cchar] As String = "") As String

        Dim x As String
        Dim Found As Boolean
        Dim nopen As Integer
        Dim TempString As String = ""
        Dim sx As String = ""
        Dim length As Integer
        Dim CloseFlag As Boolean

        length = Len(onevariable)

        If [cchar] = "" Then [cchar] = ValueModule.Separator

        For nn As Integer = 1 To length
            x = Mid(onevariable, nn, 1)
            ' Region tracking: the first delimiter opens a region with depth 1. Before any
            ' ordinary character has appeared inside, a further delimiter raises the depth; once
            ' one has appeared (CloseFlag), a delimiter lowers it, and depth 0 ends the region.
            ' Example: delimiter, a, delimiter gives 1, then CloseFlag, then 0, which closes the
            ' region. CloseFlag is never cleared, so after that every later delimiter inside a
            ' region closes one level.
            If x = ResourceStrings.GetString(175864) Then
                If Found Then
                    If Not CloseFlag Then
                        nopen = nopen + 1
                    Else : nopen = nopen - 1
                    End If
                    If nopen = 0 Then
                        Found = False
                    End If
                Else
                    Found = True
                    nopen = 1
                End If
                TempString = TempString & ResourceStrings.GetString(175864)
            ElseIf x = ResourceStrings.GetString(50052) Then
                ' Outside a region this character is removed, not replaced.
                If Found Then
                    TempString = TempString & x
                End If
            ElseIf x = ResourceStrings.GetString(180058) Then
                If Found Then
                    TempString = TempString & x
                Else
                    TempString = TempString & ResourceStrings.GetString(517396)
                End If
            ElseIf x = ResourceStrings.GetString(180519) Then
                If Found Then
                    TempString = TempString & x
                Else
                    TempString = TempString & ResourceStrings.GetString(519041)
                End If
            ElseIf x = ResourceStrings.GetString(180016) Then
                If Found Then
                    TempString = TempString & x
                Else
                    TempString = TempString & ResourceStrings.GetString(402304)
                End If
            ElseIf x = ValueModule.DefaultCode Then
                If Found Then
                    TempString = TempString & x
                Else
                    TempString = TempString & ResourceStrings.GetString(185261)
                End If
            ElseIf x = ResourceStrings.GetString(37187) Or x = ResourceStrings.GetString(268984) Or x = ResourceStrings.GetString(268981) Then
                If Found Then
                    TempString = TempString & x
                Else
                    TempString = TempString & ResourceStrings.GetString(313064)
                End If
            ElseIf x = ResourceStrings.GetString(36886) Or x = ResourceStrings.GetString(175684) Or x = ResourceStrings.GetString(177008) Then
                If Found Then
                    TempString = TempString & x
                Else
                    TempString = TempString & ResourceStrings.GetString(175692)
                End If
            ElseIf x = [cchar] Then
                If Found Then
                    TempString = TempString & x
                Else
                    TempString = TempString & ResourceStrings.GetString(328415)
                End If
            Else
                If Found Then
                    ' Only an ordinary character sets CloseFlag; the special characters copied
                    ' inside a region leave the nesting behaviour unchanged.
                    CloseFlag = True
                    TempString = TempString & x
                Else
                    TempString = TempString & x
                End If
            End If
        Next
        ReplaceUnquotedOperators = TempString
    End Function


    ''' <summary>
    ''' Same character walk and substitutions as ReplaceUnquotedOperators, with
    ''' ValueModule.Separator always used as the character that maps to resource 328415. The result
    ''' therefore equals ReplaceUnquotedOperators(onevariable) with no cchar.
    ''' </summary>
    Public Function NormalizeFormulaText(ByVal onevariable As String) As String
        Dim x As String
        Dim Found As Boolean
        Dim nopen As Integer
        Dim TempString As String = ""
        Dim length As Integer
        Dim CloseFlag As Boolean

        length = Len(onevariable)

        For nn As Integer = 1 To length
            x = Mid(onevariable, nn, 1)
            If x = ResourceStrings.GetString(175864) Then
                If Found Then
                    If Not CloseFlag Then
                        nopen = nopen + 1
                    Else : nopen = nopen - 1
                    End If
                    If nopen = 0 Then
                        Found = False
                    End If
                Else
                    Found = True
                    nopen = 1
                End If
                TempString = TempString & ResourceStrings.GetString(175864)
            ElseIf x = ResourceStrings.GetString(50052) Then
                If Found Then
                    TempString = TempString & x
                End If
            ElseIf x = ResourceStrings.GetString(180058) Then
                If Found Then
                    TempString = TempString & x
                Else
                    TempString = TempString & ResourceStrings.GetString(517396)
                End If
            ElseIf x = ResourceStrings.GetString(180519) Then
                If Found Then
                    TempString = TempString & x
                Else
                    TempString = TempString & ResourceStrings.GetString(519041)
                End If
            ElseIf x = ResourceStrings.GetString(180016) Then
                If Found Then
                    TempString = TempString & x
                Else
                    TempString = TempString & ResourceStrings.GetString(402304)
                End If
            ElseIf x = ValueModule.DefaultCode Then
                If Found Then
                    TempString = TempString & x
                Else
                    TempString = TempString & ResourceStrings.GetString(185261)
                End If
            ElseIf x = ResourceStrings.GetString(37187) Or x = ResourceStrings.GetString(268984) Or x = ResourceStrings.GetString(268981) Then
                If Found Then
                    TempString = TempString & x
                Else
                    TempString = TempString & ResourceStrings.GetString(313064)
                End If
            ElseIf x = ResourceStrings.GetString(36886) Or x = ResourceStrings.GetString(175684) Or x = ResourceStrings.GetString(177008) Then
                If Found Then
                    TempString = TempString & x
                Else
                    TempString = TempString & ResourceStrings.GetString(175692)
                End If
            ElseIf x = ValueModule.Separator Then
                If Found Then
                    TempString = TempString & x
                Else
                    TempString = TempString & ResourceStrings.GetString(328415)
                End If
            Else
                If Found Then
                    CloseFlag = True
                    TempString = TempString & x
                Else
                    TempString = TempString & x
                End If
            End If
        Next
        NormalizeFormulaText = TempString
    End Function

    ''' <summary>
    ''' Returns the 1-based index of the current variable. In the Presentation pane with a view mode
    ''' other than Primary, this is the active row of VarInfoSheetVertical. Otherwise it is the data
    ''' sheet's active column.
    ''' </summary>
    Public Function GetActiveIndex() As Integer
        If Charting.AppContext.ActiveForm.ActiveForm().ActivePane = ImportSettings.EditTarget.Presentation Then
            If Charting.AppContext.ActiveForm.ActiveForm().ViewMode = ImportSettings.ViewMode2.Primary Then
                GetActiveIndex = Charting.AppContext.ActiveForm.ActiveForm().DataSheet.ActiveColumnIndex + 1
            Else
                GetActiveIndex = Charting.AppContext.ActiveForm.ActiveForm().VarInfoSheetVertical.ActiveRowIndex + 1
            End If
        Else
            GetActiveIndex = Charting.AppContext.ActiveForm.ActiveForm().DataSheet.ActiveColumnIndex + 1
        End If

    End Function

    ''' <summary>
    ''' When TransformTable reports unprotected columns, returns the deepest last-filled row among
    ''' the unlocked columns from 1 to the last data column, scanning each from the sheet's last
    ''' data row. Locked columns are ignored, and if no unlocked column holds data the result is 0.
    ''' With no unprotected columns it is simply the sheet's last data row.
    ''' </summary>
    Public Function GetMaxUnlockedColumnExtent() As Integer
        Dim c As Integer
        Dim maxNonNumbChar As Integer
        Dim maxNumbChar As Integer

        maxNonNumbChar = GetLastDataRow()
        c = GetLastDataColumn()
        If Charting.AppContext.ActiveForm.ActiveForm().TransformTable.UnProtectedColCount > 0 Then
            Dim col As Integer
            For col = 1 To c
                If Not (Charting.AppContext.ActiveForm.ActiveForm().DataSheet.Columns(col - 1).Locked) Then
                    ' FindLastFilledRow takes both arguments ByRef but does not change them, so
                    ' the bound stays the same for every column.
                    maxNumbChar = FindLastFilledRow(col, maxNonNumbChar)
                    If maxNumbChar > GetMaxUnlockedColumnExtent Then
                        GetMaxUnlockedColumnExtent = maxNumbChar
                    End If
                End If
            Next
        Else
            GetMaxUnlockedColumnExtent = maxNonNumbChar
        End If
    End Function


End Module
End Namespace
