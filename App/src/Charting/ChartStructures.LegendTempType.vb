Namespace Charting
Partial Module ChartStructures
    ''' <summary>
    ''' Working layout of a legend: its columns and sections, the rows in each column and the widths and heights
    ''' (per column) that place the entries.
    ''' </summary>
    Public Structure LegendTempType
        Public NumColumns As Integer
        Public NumSections As Integer
        Public SectionCount() As Integer
        Public RowsThisColumn() As Integer
        Public MaxRows As Integer
        Public MaxTitleWidth() As Single
        Public MaxSymWidth() As Single
        Public MaxTextWidth() As Single
        Public CumHort() As Single
        Public MaxColHeight() As Single
        Public MaxHeight As Integer
    End Structure
End Module
End Namespace
