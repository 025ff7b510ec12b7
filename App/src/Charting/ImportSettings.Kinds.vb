Namespace Charting
Partial Module ImportSettings

    ''' <summary>How a filter condition compares a value.</summary>
    Enum LogicRule
        EqualTo = 0
        NotEqualTo
        LessThan
        LessOrEqual
        GreaterThan
        GreaterOrEqual
        SimpleNumbers
        ' The same rules under the names their callers use: the condition's text reads Equal and
        ' NotEqual, the filter editor's list buttons store Or (equal to one of the values) and And
        ' (equal to none of them).
        [Equal] = EqualTo
        NotEqual = NotEqualTo
        [Or] = EqualTo
        [And] = NotEqualTo
    End Enum

    ''' <summary>How the conditions of a filter are joined and whether they include or exclude.</summary>
    Enum CombineType
        None = 0
        [And]
        [Or]
        [Not]
        AndType
        OrType
        Blank
        Inclusive
        InExclusive
        ' A range's two bounds, joined as the filter editor stores them (And, Or).
        AndCombine = [And]
        OrCombine = [Or]
    End Enum

    ''' <summary>The kind of a filter condition.</summary>
    Enum ConditionKind
        None2 = 0
        [Equal]
        NotEqual
        List
        Range
        ' The list condition under the name the filter editor's add button and save use.
        Compare = List
    End Enum

    ''' <summary>The display format of the values of a variable selection.</summary>
    Enum ValueFormat
        General = 0
        ' The states of a transformation row: a parsed formula (its cells are calculated), a
        ' comment, a formula that did not parse, and one that reads its own result.
        Valid
        Comment
        Invalid
        Circular
        Calculated = Valid
        Formula = Valid
        ' The other formats a variable's row is tested for.
        Equation
        IfThenEquation
        Text
        DateTime
        Numeric
    End Enum

    ''' <summary>
    ''' A list of value labels: NumValueLabels values with their labels, under a name.
    ''' </summary>
    <Serializable()> _
    Public Structure ValueLabelListType
        Implements ICloneable
        Public Name As String
        Public NumValueLabels As Integer
        Public Values() As Object
        Public Labels() As String

        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim Copy As ValueLabelListType = Me
            If Values IsNot Nothing Then Copy.Values = DirectCast(Values.Clone(), Object())
            If Labels IsNot Nothing Then Copy.Labels = DirectCast(Labels.Clone(), String())
            Return Copy
        End Function
    End Structure

    ''' <summary>The header of a data file: its version, title and note.</summary>
    <Serializable()> _
    Public Structure ImportHeader
        Implements ICloneable
        Public FileVersion As Double
        Public Title As String
        Public Note As String

        Friend Function Clone() As Object Implements ICloneable.Clone
            Return DirectCast(MemberwiseClone(), ImportHeader)
        End Function
    End Structure

End Module
End Namespace
