Namespace Charting
Partial Module ValueModule

    ''' <summary>
    ''' One section of a conditional number format (SpreadHelpers.ParseConditionRules): the value
    ''' matches when it passes both the lower and the upper comparison; the colour and format text
    ''' then apply.
    ''' </summary>
    Structure ConditionRule
        Public LowerLimit As Double
        Public UpperLimit As Double
        Public LowerOperator As FarPoint.Win.Spread.ComparisonOperator
        Public UpperOperator As FarPoint.Win.Spread.ComparisonOperator
        Public RuleColor As System.Drawing.Color
        Public FormatString As String
    End Structure

    ''' <summary>
    ''' One section of a conditional date format (ExportHelpers.ParseConditions), with date limits.
    ''' </summary>
    Structure ConditionRuleWithLimits
        Public LowerLimit As Date
        Public UpperLimit As Date
        Public LowerOperator As FarPoint.Win.Spread.ComparisonOperator
        Public UpperOperator As FarPoint.Win.Spread.ComparisonOperator
        Public CellColor As System.Drawing.Color
        Public Label As String
    End Structure

    ''' <summary>
    ''' The sections of a conditional number format, 1-based, and the colour of its colour-only section.
    ''' </summary>
    Structure FormatRuleSet
        Public RuleCount As Integer
        Public Rules() As ConditionRule
        Public DefaultColor As System.Drawing.Color
    End Structure

    ''' <summary>
    ''' The sections of a conditional date format, 1-based, and the colour of its colour-only section.
    ''' </summary>
    Structure DateFormatStyle
        Public RuleCount As Integer
        Public Rules() As ConditionRuleWithLimits
        Public DefaultColor As System.Drawing.Color
    End Structure

End Module
End Namespace
