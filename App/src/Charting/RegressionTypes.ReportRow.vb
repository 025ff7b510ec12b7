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
        Public Caption As String
        Public GroupText As String
        Public FormatCode As Integer
        Public BoundsText As String
        Public validRowsCount As Integer
        Public BoundLabels(,) As String
        Public BoundValues(,) As Double
        Public ModeFlag As Integer
        Public Amount As Double
        Public Factor As Double
        Public Weight As Double
        Public SimWt As Double
        Public FirstValues As Double
        Public SecondValues As Double
        Public TableMetrics As Double

        ''' <summary>
        ''' The report's fragments read some values under other names than the ones they are set
        ''' under: the variable (Count, UseCaption and Column/ColumnIndex: a variable is chosen when
        ''' it is above 0), its caption (Name, RowName), its bounds text (ValueText), the kind of
        ''' adjustment (EntryType, Unit, AdjType: 0 an amount, 1 a percentage), its amount
        ''' (SectionNumber, aConst), the feature's weight (SimImp) and the mean, standard deviation
        ''' and coefficient of variation gathered (FirstValue, SecondValue, ThirdValue/Probability).
        ''' </summary>
        Public ReadOnly Property Count As Integer
            Get
                Return VarNumber
            End Get
        End Property
        Public ReadOnly Property UseCaption As Integer
            Get
                Return VarNumber
            End Get
        End Property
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
        Public ReadOnly Property Name As String
            Get
                Return Caption
            End Get
        End Property
        Public ReadOnly Property RowName As String
            Get
                Return Caption
            End Get
        End Property
        Public ReadOnly Property ValueText As String
            Get
                Return BoundsText
            End Get
        End Property
        Public ReadOnly Property EntryType As Integer
            Get
                Return ModeFlag
            End Get
        End Property
        Public ReadOnly Property Unit As Integer
            Get
                Return ModeFlag
            End Get
        End Property
        Public ReadOnly Property AdjType As Integer
            Get
                Return ModeFlag
            End Get
        End Property
        Public ReadOnly Property SectionNumber As Double
            Get
                Return Amount
            End Get
        End Property
        Public ReadOnly Property aConst As Double
            Get
                Return Amount
            End Get
        End Property
        Public ReadOnly Property SimImp As Double
            Get
                Return Weight
            End Get
        End Property
        Public ReadOnly Property FirstValue As Double
            Get
                Return FirstValues
            End Get
        End Property
        Public ReadOnly Property SecondValue As Double
            Get
                Return SecondValues
            End Get
        End Property
        Public ReadOnly Property ThirdValue As Double
            Get
                Return TableMetrics
            End Get
        End Property
        Public ReadOnly Property Probability As Double
            Get
                Return TableMetrics
            End Get
        End Property
    End Structure

End Module
End Namespace
