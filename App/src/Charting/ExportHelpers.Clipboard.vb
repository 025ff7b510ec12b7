' Helpers for a spreadsheet grid that map a key to a column index, store single values in a data
' file, widen whole-row or whole-column selections to the used area, copy cell blocks to the
' clipboard as delimited text, run printing, and load one row of values into arrays while counting
' missing entries. WriteVariant, ReadVariantToCell and SkipVariant share one record layout: a type
' byte, then a payload whose width depends on that byte. Every reader must consume exactly what
' the writer produced, or each later record is read from the wrong position. The copy routines
' turn Row and Column straight into loop bounds, so a range carrying -1 markers only gives real
' cell bounds after NormalizeRange has replaced them.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model

Namespace Charting
Partial Module ExportHelpers

    ''' <summary>
    ''' Turns the key into a label through the string table, then returns the 1-based index of the
    ''' first item whose trimmed, upper-cased text contains that label. Item 0 is never searched,
    ''' and the result stays 1 when the key matches no case or no item holds the label.
    ''' </summary>
    Public Function FindColumnIndex(ByVal items() As String, ByVal key As String) As Integer
        'PURPOSE:   FIND IN ARRAY THE INDEX OF A LIST ITEM
        Dim label As String
        Dim upper As Integer
        Dim index As Integer
        label = ""
        ' Assigning the function name sets the fallback result, which the search below overwrites
        ' only when it finds a match.
        FindColumnIndex = 1
        upper = items.GetUpperBound(0)
        Select Case key
            Case StringTable2.GetText(173115) : label = StringTable2.GetText(1232303)
            Case StringTable2.GetText(1232320) : label = StringTable2.GetText(1232420)
            Case StringTable2.GetText(1232439) : label = StringTable2.GetText(1232456)
            Case StringTable2.GetText(1232296) : label = StringTable2.GetText(1232471)
            Case StringTable2.GetText(1232348) : label = StringTable2.GetText(1232486)
            Case StringTable2.GetText(1232503) : label = StringTable2.GetText(1232518)
            Case StringTable2.GetText(272230) : label = StringTable2.GetText(1232381)
            Case StringTable2.GetText(272223) : label = StringTable2.GetText(1232394)
            Case StringTable2.GetText(1232533) : label = StringTable2.GetText(1232552)
            Case StringTable2.GetText(1232278) : label = StringTable2.GetText(1232278)
            ' This case sets no label, so the search below is skipped and the result comes from
            ' the settings, with 0 raised to 1 to keep the index 1-based.
            Case StringTable2.GetText(1232370) : FindColumnIndex = ReportSettings.DefaultColumnIndex
                If FindColumnIndex = 0 Then FindColumnIndex = 1
        End Select
        If label <> "" Then
            For index = 1 To upper
                ' InStr compares with binary case here and the item is upper-cased, so only a
                ' label written in upper case can ever match.
                If (InStr(UCase(Trim(items(index))), label) <> 0) Then FindColumnIndex = index : Exit For
            Next index
        End If
    End Function

    ''' <summary>
    ''' Nothing is stored as a single 0 byte, which equals VariantType.Empty, and has no payload.
    ''' </summary>
    Public Sub WriteVariant(ByVal file As DataFile, ByVal value As Object)
        Dim kind As VariantType
        Dim shortValue As Short
        Dim intValue As Integer
        Dim longValue As Long
        Dim singleValue As Single
        Dim doubleValue As Double
        Dim dateValue As Date
        Dim text As String
        If Not (value Is Nothing) Then
            kind = VarType(value)
            ' The type byte goes first so ReadVariantToCell and SkipVariant can decide how many
            ' bytes follow before reading them.
            file.WriteValue(CByte(kind))
            Select Case kind
                Case VariantType.Short : shortValue = value : file.WriteValue(shortValue)
                Case VariantType.Integer : intValue = value : file.WriteValue(intValue)
                Case VariantType.Long : longValue = value : file.WriteValue(longValue)
                Case VariantType.Single : singleValue = value : file.WriteValue(singleValue)
                Case VariantType.Double : doubleValue = value : file.WriteValue(doubleValue)
                ' Dates are stored as their OLE Automation double; ReadVariantToCell rebuilds them
                ' with Date.FromOADate.
                Case VariantType.Date : dateValue = value : file.WriteValue(dateValue.ToOADate)
                Case VariantType.String : text = value : file.WriteValue(text)
                ' Any other type is written as text but keeps its own type code in the byte above,
                ' so the readers' Case Else branches must read a string for it.
                Case Else : text = CStr(value) : file.WriteValue(text)
            End Select
        Else
            file.WriteValue(CByte(0)) 'Empty variant
        End If
    End Sub

    ''' <summary>
    ''' Row and column arrive 1-based and are shifted to the sheet's 0-based cells, so row 1, column
    ''' 1 lands in cell (0, 0).
    ''' </summary>
    Public Sub ReadVariantToCell(ByVal file As DataFile, ByVal row As Integer, ByVal column As Integer, ByVal sheet As FarPoint.Win.Spread.SheetView)
        Dim kind As VariantType
        Dim oaDate As Double
        With sheet
            kind = file.ReadByte()
            Select Case kind
                ' An empty record has no payload, so nothing is read and the cell keeps its
                ' current value.
                Case VariantType.Empty
                Case VariantType.Short : .SetValue(row - 1, column - 1, file.ReadShort())
                Case VariantType.Integer : .SetValue(row - 1, column - 1, file.ReadInteger())
                Case VariantType.Long : .SetValue(row - 1, column - 1, file.ReadLong())
                Case VariantType.Single : .SetValue(row - 1, column - 1, file.ReadSingle())
                Case VariantType.Double : .SetValue(row - 1, column - 1, file.ReadDouble())
                Case VariantType.Date : oaDate = file.ReadDouble() : .SetValue(row - 1, column - 1, Date.FromOADate(oaDate))
                Case VariantType.String : .SetValue(row - 1, column - 1, file.ReadString())
                Case Else : .SetValue(row - 1, column - 1, file.ReadString())
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Reads one record and throws it away, following the same branches as ReadVariantToCell so the
    ''' file position lands on the start of the next record.
    ''' </summary>
    Public Sub SkipVariant(ByVal file As DataFile)
        Select Case file.ReadByte()
            Case VariantType.Empty
            Case VariantType.Short : Dim shortValue As Int16 = file.ReadShort()
            Case VariantType.Integer : Dim intValue As Integer = file.ReadInteger()
            Case VariantType.Long : Dim longValue As Long = file.ReadLong()
            Case VariantType.Single : Dim singleValue As Single = file.ReadSingle()
            Case VariantType.Double : Dim doubleValue As Double = file.ReadDouble()
            Case VariantType.Date : Dim oaDate As Double = file.ReadDouble()
            Case VariantType.String : Dim text As String = file.ReadString()
            Case Else : Dim otherText As String = file.ReadString()
        End Select
    End Sub

    ''' <summary>
    ''' A Column of -1 means whole rows and a Row of -1 means whole columns. The range is passed
    ''' ByRef and is replaced with explicit 0-based bounds.
    ''' </summary>
    Public Sub NormalizeRange(ByRef sheet As FarPoint.Win.Spread.SheetView, ByRef range As FarPoint.Win.Spread.Model.CellRange)
        Dim extent As Integer
        'PURPOSE: DEAL WITH SPECIAL CELL RANGES; FULL SHEET, ALL ROWS OR COLUMNS, NTH BLOCK OF ROWS/COLS, A SINGLE CELL
        If range Is Nothing Then range = New FarPoint.Win.Spread.Model.CellRange(sheet.ActiveRowIndex, sheet.ActiveColumnIndex, 1, 1) 'CURRENT CELL
        ' The column count comes from the whole sheet for select-all, or from the widest used
        ' extent across the selected rows otherwise.
        If range.Column = -1 Then 'FULL ROW(S)
            If range.Row = -1 Then
                extent = sheet.NonEmptyColumnCount 'SELECT ALL, COUNT COLUMNS IN SHEET
            Else
                extent = GetMaxNonEmptyColumnExtent(sheet, range.Row, range.RowCount) 'SELECT NTH ROW(S), COUNT COLUMNS IN ROW
            End If
            If extent > 0 Then
                range = New FarPoint.Win.Spread.Model.CellRange(range.Row, 0, range.RowCount, extent)
            Else
                ' When no used column is found, the width falls back to
                ' ReportSettings.SortColumnIndex.
                range = New FarPoint.Win.Spread.Model.CellRange(range.Row, 0, range.RowCount, ReportSettings.SortColumnIndex)
            End If
        End If
        ' This runs after the row block and still sees Row = -1 for select-all. With 5 used
        ' columns, the range first becomes columns 0 to 4, and its row count is then taken from
        ' those 5 columns.
        If range.Row = -1 Then 'FULL COLUMN(S)
            extent = GetMaxNonEmptyRowExtent(sheet, range.Column, range.ColumnCount)
            If extent > 0 Then
                range = New FarPoint.Win.Spread.Model.CellRange(0, range.Column, extent, range.ColumnCount)
            Else
                ' When the columns hold no data, the height falls back to
                ' ReportSettings.DefaultRowCount.
                range = New FarPoint.Win.Spread.Model.CellRange(0, range.Column, ReportSettings.DefaultRowCount, range.ColumnCount)
            End If
        End If
        If range Is Nothing Then range = New FarPoint.Win.Spread.Model.CellRange(sheet.ActiveRowIndex, sheet.ActiveColumnIndex, 1, 1) 'CURRENT CELL
    End Sub

    ''' <summary>
    ''' Cells are joined by the delimiter and rows by a second separator from the string table, with
    ''' none after the last cell or row. The clipboard is cleared first, so an empty result leaves
    ''' it empty.
    ''' </summary>
    Public Sub CopyRangeToClipboard(ByRef sheet As FarPoint.Win.Spread.SheetView, ByVal range As FarPoint.Win.Spread.Model.CellRange)
        'PURPOSE: COPY A BLOCK OF CELLS TO THE CLIPBOARD
        Dim delimiter As String
        Dim firstRow As Integer
        Dim lastRow As Integer
        Dim firstColumn As Integer
        Dim lastColumn As Integer
        Dim buffer As System.Text.StringBuilder     'STRING BUFFER (FOR SPEED)
        ' Turns the 0-based range into 1-based inclusive bounds for GetCellValue. For example, Row=0
        ' and RowCount=3 give rows 1 to 3.
        firstRow = range.Row + 1 : lastRow = range.Row + range.RowCount : firstColumn = range.Column + 1 : lastColumn = range.Column + range.ColumnCount
        delimiter = StringTable2.GetText(171779)
        AppContext.RegistryAccess.Clipboard.Clear() 'CLEAR CLIPBOARD
        buffer = New System.Text.StringBuilder 'STRING BUFFER (FOR SPEED)
        For rowIndex As Integer = firstRow To lastRow
            ' Progress is reported every 10000 rows; the empty status at the end clears it.
            If rowIndex Mod 10000 = 0 Then ShowStatus(StringTable2.GetText(1232575) & rowIndex, False, True)
            For columnIndex As Integer = firstColumn To lastColumn
                ' GetCellValue takes the 1-based indices computed above, and each value is
                ' converted to text with CStr.
                buffer.Append(CStr(GetCellValue(sheet, rowIndex, columnIndex)))
                If (columnIndex <> lastColumn) Then buffer.Append(delimiter)
            Next columnIndex
            If rowIndex < lastRow Then buffer.Append(StringTable2.GetText(175687))
        Next rowIndex
        If buffer.Length > 0 Then AppContext.RegistryAccess.Clipboard.SetText(buffer.ToString)
        ShowStatus("", False, True)
    End Sub

    ''' <summary>
    ''' Same text layout as CopyRangeToClipboard, except that rows for which
    ''' ConditionChecker.TryAdvance returns False are left out.
    ''' </summary>
    Public Sub CopyVisibleRangeToClipboard(ByRef sheet As FarPoint.Win.Spread.SheetView, ByVal range As FarPoint.Win.Spread.Model.CellRange)
        'COPY A BLOCK OF CELLS TO THE CLIPBOARD (COPIES VISIBLE CELLS ONLY)
        Dim delimiter As String
        Dim firstRow As Integer
        Dim lastRow As Integer
        Dim firstColumn As Integer
        Dim lastColumn As Integer
        Dim buffer As System.Text.StringBuilder     'STRING BUFFER (FOR SPEED)
        firstRow = range.Row + 1 : lastRow = range.Row + range.RowCount : firstColumn = range.Column + 1 : lastColumn = range.Column + range.ColumnCount
        delimiter = StringTable2.GetText(171779)
        AppContext.RegistryAccess.Clipboard.Clear() 'CLEAR CLIPBOARD
        buffer = New System.Text.StringBuilder 'STRING BUFFER (FOR SPEED)
        For rowIndex As Integer = firstRow To lastRow
            If rowIndex Mod 10000 = 0 Then ShowStatus(StringTable2.GetText(1232575) & rowIndex, False, True)
            If ConditionChecker.TryAdvance(rowIndex) Then
                For columnIndex As Integer = firstColumn To lastColumn
                    buffer.Append(CStr(GetCellValue(sheet, rowIndex, columnIndex)))
                    If (columnIndex <> lastColumn) Then buffer.Append(delimiter)
                Next columnIndex
                ' The test uses the range's last row rather than the last row copied, so when the
                ' final row is left out the text ends with a row separator.
                If rowIndex < lastRow Then buffer.Append(StringTable2.GetText(175687))
            End If
        Next rowIndex
        If buffer.Length > 0 Then AppContext.RegistryAccess.Clipboard.SetText(buffer.ToString)
        ShowStatus("", False, True)
    End Sub

    ''' <summary>
    ''' Works on a clone of info, so the caller's object keeps its values. Header and footer get a
    ''' prefix when their translation equals a given string, and two placeholders are replaced with
    ''' forms of the current file's name.
    ''' </summary>
    Public Sub PrintSheetWithPreview(ByVal info As FarPoint.Win.Spread.PrintInfo, ByVal showPreview As Boolean)
        Dim settings As FarPoint.Win.Spread.PrintInfo
        Dim translated As String
        settings = AppHelpers.CloneObject(info)
        With settings
            If showPreview Then .Preview = True Else .Preview = False
            translated = AppContext.ChartFormFactory.HeaderFooterHelper().TranslateHeaderFootertoCB(.Header)
            If translated = StringTable2.GetText(63822) Then .Header = StringTable2.GetText(1232616) & .Header
            translated = AppContext.ChartFormFactory.HeaderFooterHelper().TranslateHeaderFootertoCB(.Footer)
            If translated = StringTable2.GetText(63822) Then .Footer = StringTable2.GetText(1232616) & .Footer
            .Header = Replace(.Header, StringTable2.GetText(1232621), AppContext.ChartFormFactory.ActiveForm().CurrentFile.Name(6), 1, -1, CompareMethod.Binary)
            .Header = Replace(.Header, StringTable2.GetText(1232630), AppContext.ChartFormFactory.ActiveForm().CurrentFile.Name(0), 1, -1, CompareMethod.Binary)
            .Footer = Replace(.Footer, StringTable2.GetText(1232621), AppContext.ChartFormFactory.ActiveForm().CurrentFile.Name(6), 1, -1, CompareMethod.Binary)
            .Footer = Replace(.Footer, StringTable2.GetText(1232630), AppContext.ChartFormFactory.ActiveForm().CurrentFile.Name(0), 1, -1, CompareMethod.Binary)
            ' For cell-range printing, a -1 bound is widened to the used area. With 120 used rows,
            ' RowStart becomes 0 and RowEnd 119.
            If .PrintType = FarPoint.Win.Spread.PrintType.CellRange Then
                If .RowStart = -1 Or .RowEnd = -1 Then .RowStart = 0 : .RowEnd = AppContext.ChartFormFactory.ActiveForm().DataSheet().NonEmptyRowCount - 1
                If .ColStart = -1 Or .ColEnd = -1 Then .ColStart = 0 : .ColEnd = AppContext.ChartFormFactory.ActiveForm().DataSheet().NonEmptyColumnCount - 1
            End If
            .ShowPrintDialog = True
            ' The sheet receives its own clone, so the settings object here and the sheet's stored
            ' PrintInfo do not share state.
            AppContext.ChartFormFactory.ActiveForm().DataSheet().PrintInfo = AppHelpers.CloneObject(settings)
            AppContext.ChartFormFactory.ActiveForm().FpSpread1().PrintSheet(AppContext.ChartFormFactory.ActiveForm().DataSheet())
        End With
    End Sub

    ''' <summary>
    ''' Overwrites the fields of info in place. Margins and header and footer heights pass through
    ''' ConvertWidth or ConvertHeight rather than being set as raw numbers.
    ''' </summary>
    Public Sub ApplyDefaultPrintSettings(ByRef info As FarPoint.Win.Spread.PrintInfo)
        With info
            .UseMax = True
            .ShowPrintDialog = True
            .Orientation = FarPoint.Win.Spread.PrintOrientation.Portrait
            .UseSmartPrint = False
            .ZoomFactor = 1.0F
            .SmartPrintPagesWide = 1
            .SmartPrintPagesTall = 1
            .Margin.Left = AppHelpers.ConvertWidth(0.25)
            .Margin.Right = AppHelpers.ConvertWidth(0.25)
            .Margin.Top = AppHelpers.ConvertHeight(0.1)
            .Margin.Bottom = AppHelpers.ConvertHeight(0)
            .HeaderHeight = AppHelpers.ConvertHeight(0.25)
            .FooterHeight = AppHelpers.ConvertHeight(0.15)
            .Centering = FarPoint.Win.Spread.Centering.None
            .Header = StringTable2.GetText(303897)
            .Footer = StringTable2.GetText(304019)
            .ShowGrid = True
            .ShowRowHeader = FarPoint.Win.Spread.PrintHeader.Show
            .ShowColumnHeader = FarPoint.Win.Spread.PrintHeader.Show
            .ShowColor = True
            .ShowShadows = True
            .PageOrder = FarPoint.Win.Spread.PrintPageOrder.DownThenOver
            .BestFitCols = False
            .BestFitRows = False
            .PageEnd = 2
        End With
    End Sub

    ''' <summary>
    ''' Entries 1 to count of values are stored into rowData at each entry's VarNo, and every entry
    ''' is stamped with the row. An entry with VarId 2 sets slot 0 to 1 and is marked present. Any
    ''' other entry with VarNo 0 or less is skipped. For example, three entries with VarNo 1, 2 and
    ''' 3, one of them flagged missing by GetRowValue, give missingCount = 1.
    ''' </summary>
    Public Sub ApplyRowVariables(ByVal row As Integer, ByVal count As Integer, ByRef values() As ValueModule.ValueType, ByRef rowData() As Object, ByRef missingCount As Integer)
        'Purpose: Store the values for this row into an array
        Dim index As Integer
        ' Reset here because the count is returned through a ByRef argument and must cover only
        ' this row.
        missingCount = 0
        For index = 1 To count 'Populate the row array
            With values(index)
                .Row = row
                If .VarId = 2 Then
                    rowData(0) = 1 : .IsMissing = False 'ID
                ElseIf .VarNo > 0 Then
                    rowData(.VarNo) = GetRowValue(values(index))
                    If .IsMissing Then missingCount = missingCount + 1
                End If
            End With
        Next index
    End Sub

    Public Sub ApplyRowValues(ByVal row As Integer, ByVal count As Integer, ByRef values() As ValueModule.ValueType, ByRef rowData() As Object, ByRef missingCount As Integer)
        'PURPOSE: STORE THE VALUES FROM THIS ROW INTO AN ARRAY
        Dim index As Integer
        missingCount = 0
        For index = 1 To count 'POPULATE ROW ARRAY
            With values(index)
                .Row = row
                ' An entry without a positive VarNo clears slot 0 and sets the flag on values(0),
                ' not on the current entry. The count on the next line reads the current entry's
                ' own flag.
                If values(index).VarNo > 0 Then rowData(values(index).VarNo) = GetRowValue(values(index)) Else rowData(0) = "" : values(0).IsMissing = True 'ID
                If values(index).IsMissing Then missingCount = missingCount + 1
            End With
        Next index
    End Sub

    ''' <summary>
    ''' Copies columns 1 to count of the given row into rowValues. A numeric -1.7E+308 or an empty
    ''' string counts as missing. Flags are only ever set to True, so the caller must clear missing
    ''' before each row.
    ''' </summary>
    Public Sub CollectMissingFlags(ByVal row As Integer, ByVal count As Integer, ByVal data(,) As Object, ByRef missing() As Boolean, ByRef rowValues() As Object, ByRef missingCount As Integer)
        'PREPARE FOR VALIDATION
        missingCount = 0
        For column As Integer = 1 To count
            rowValues(column) = data(row, column)
            If IsNumeric(data(row, column)) Then
                If data(row, column) = -1.7E+308 Then missing(column) = True : missingCount = missingCount + 1 'IS MISSING?
            ElseIf data(row, column) = "" Then
                missing(column) = True : missingCount = missingCount + 1 'IS MISSING?
            End If
        Next column
    End Sub

End Module
End Namespace
