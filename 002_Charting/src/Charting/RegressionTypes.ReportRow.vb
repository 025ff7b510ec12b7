Namespace Charting
Partial Module RegressionTypes

    ''' <summary>
    ''' One row of a matching or adjustment report: the variable it reads, its caption and format,
    ''' its bounds, the adjustment it applies (type, constant, amount, factor) and the values and
    ''' totals gathered for it.
    ''' </summary>
    <Serializable()> _
    Public Structure ReportRow
        Public VarNumber As Integer
        Public Column As Integer
        Public ColumnIndex As Integer
        Public Count As Integer
        Public EntryType As Integer
        Public Name As String
        Public RowName As String
        Public Caption As String
        Public UseCaption As Integer
        Public GroupText As String
        Public ValueText As String
        Public SectionNumber As Integer
        Public FormatCode As Integer
        Public Unit As Integer
        Public BoundsText As String
        Public validRowsCount As Integer
        Public BoundLabels(,) As String
        Public BoundValues(,) As Double
        Public AdjType As Integer
        Public ModeFlag As Integer
        Public aConst As Double
        Public Amount As Double
        Public Factor As Double
        Public Weight As Double
        Public SimWt As Double
        Public SimImp As Double
        Public FirstValue As Double
        Public SecondValue As Double
        Public ThirdValue As Double
        Public Probability As Double
        Public FirstValues As Double
        Public SecondValues As Double
        Public TableMetrics As Double
    End Structure

End Module
End Namespace
