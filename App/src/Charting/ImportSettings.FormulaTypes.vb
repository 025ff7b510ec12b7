Namespace Charting

Partial Module ImportSettings

    ''' <summary>
    ''' How ConditionChecker.BuildFilterCondition writes a filter condition as text.
    ''' </summary>
    Enum ConditionFormat
        Standard
        Compact
        Padded
        Raw
        ' The same styles under the names their callers use: a condition's string (Filter, List,
        ' AsNumberTwo) is Standard, the filter editor's list of conditions (AsOneList) is Padded and
        ' a column's own filter text, read back with the column's name beside it (OrigVariable), is Raw.
        Filter = Standard
        List = Standard
        AsOneList = Padded
        AsNumberTwo = Standard
        OrigVariable = Raw
    End Enum

    ''' <summary>
    ''' One recode condition: SelCri criteria (CriArray kinds with ValArray values) and the NewValue
    ''' written where they match; VarType says how NewValue is read.
    ''' </summary>
    Structure Condition
        Dim SelCri As Integer
        Dim CriArray() As Integer
        Dim ValArray() As Object
        Dim NewValue As Object
        Dim VarType As Integer
    End Structure

    ''' <summary>A value with its label, as read from two columns of the grid.</summary>
    Structure RecordEntry
        Dim Tags As String
        Dim Labels As String
    End Structure

    ''' <summary>
    ''' A section of a list: where it starts and ends. HeaderOffset/HeaderSize are the same two
    ''' positions under the names the expression parser uses.
    ''' </summary>
    Structure SectionRecord
        Dim StartIndex As Integer
        Dim EndIndex As Integer
        Property HeaderOffset As Integer
            Get
                Return StartIndex
            End Get
            Set(value As Integer)
                StartIndex = value
            End Set
        End Property
        Property HeaderSize As Integer
            Get
                Return EndIndex
            End Get
            Set(value As Integer)
                EndIndex = value
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' The working state of one formula: its text, tokens, postfix list, the stacks and values of
    ''' an evaluation, the columns it reads and its result or error.
    ''' </summary>
    Structure CalcState
        Dim Formula As String
        Dim Tokens() As String
        Dim TokenCount As Integer
        Dim Postfix() As String
        Dim PostfixCount As Integer
        Dim SavedPostfix() As String
        Dim Stack() As String
        Dim EvalStack() As Object
        Dim Values() As Object
        Dim Constants() As String
        Dim ArgumentCount As Integer
        Dim ArgumentOffset As Integer
        Dim ColumnList() As Integer
        Dim ColumnCount As Integer
        Dim ColumnValues() As Object
        Dim Sections() As SectionRecord
        Dim SectionCount As Integer
        Dim LastRow As Integer
        Dim RowLimit As Integer
        Dim PassCount As Integer
        Dim Result As Object
        Dim StatusCode As Integer
        Dim ErrorText As String
    End Structure

    ''' <summary>
    ''' Where a formula is evaluated: the size of its work arrays, the rows it may read and the
    ''' row being evaluated.
    ''' </summary>
    Structure EvalContext
        Dim Capacity As Integer
        Dim MaxRows As Integer
        Dim RowLimit As Integer
        Dim CurrentRow As Integer
        Dim AutoRange As Integer
        ' The row being evaluated (1-based) and the values of the variables the formula uses:
        ' valueRecords(1 To varCount).
        Dim obsIndex As Integer
        Dim valueRecords() As ValueModule.ValueType
        Dim varCount As Integer
        ' The last data column, the last column the evaluation reads, the last row, and 0 or an error code.
        Dim varNoMax As Integer
        Dim varNoEnd As Integer
        Dim rowNoMax As Integer
        Dim status As Integer
    End Structure

End Module
End Namespace
