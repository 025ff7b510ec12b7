Namespace Charting
Partial Module ButtonFactory
    ''' <summary>
    ''' The panel's data-entry sheet (PanelFrm.Grid): the row and column counts a record asks for
    ''' within their limits, the sheet's size and header rows and columns, the cells and the
    ''' column widths that SerializeData writes out (LeadDiv/ActWid: the columns whose width differs
    ''' from the default, 1-based), and the cache of cell texts FillCellCache keeps.
    ''' </summary>
    Partial Public Structure ClearedValue
        Public RowCount As Integer
        Public ColumnCount As Integer
        Public MinRows As Integer
        Public MaxRows As Integer
        Public MinColumns As Integer
        Public MaxColumns As Integer
        Public RowAxis As Integer
        Public ColAxis As Integer
        Public SheetRowCnt As Integer
        Public SheetColCnt As Integer
        Public ColPercentWidth() As Single
        Public ColumnStr() As String
        Public RowCnt As Integer
        Public ColCnt As Integer
        Public StrCellSht(,) As String
        Public LeadDivCnt As Integer
        Public LeadDiv() As Integer
        Public ActWid() As Single
        Public CellCache(,) As String
        Public CacheRowBound As Integer
        Public CacheColumnBound As Integer
    End Structure
End Module
End Namespace
