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

        ''' <summary>The report reads the variable's column under these names: it is VarNumber.</summary>
        Public ReadOnly Property Column As Integer
            Get
                Return VarNumber
            End Get
        End Property

        Public ReadOnly Property ColumnIndex As Integer
            Get
                Return VarNumber
            End Get
        End Property
    End Structure

End Module
End Namespace
