Namespace Charting
Partial Module PlotData

    ''' <summary>
    ''' One condition of a guide entry: the answer of variable VarIndex compared by Operator
    ''' (1 =, 2 &lt;, 3 &gt;, 4 &lt;=, 5 &gt;=, 6 not equal) with CompareValue (VarType 0) or CompareText
    ''' (VarType 1); AndOr joins it to the condition before.
    ''' </summary>
    Public Structure GuideCondition
        Public VarType As Integer
        Public VarIndex As Integer
        Public [Operator] As Integer
        Public AndOr As Integer
        Public CompareValue As Double
        Public CompareText As String
    End Structure

    ''' <summary>
    ''' One line of the panel's rule text: its item type, the variable it shows, its conditions
    ''' (used from index 1) and the entry shown before it (LastIndex, for stepping back).
    ''' </summary>
    Public Structure GuideEntry
        Public ItemType As Integer
        Public VarNumber As Integer
        Public ConditionCount As Integer
        Public Conditions() As GuideCondition
        Public LastIndex As Integer
    End Structure

    ''' <summary>
    ''' State of a guided panel: the parsed rule entries, the current entry (QuesCounter), the
    ''' last one shown and the colors that mark the current question.
    ''' </summary>
    Public Structure GuideState
        Public Entries() As GuideEntry
        Public EntryCount As Integer
        Public QuesCounter As Integer
        Public LastIndex As Integer
        Public EndFlag As Integer
        Public HasRules As Integer
        Public Initialized As Integer
        Public HighlightColor As Color
        Public NormalColor As Color
        Public TextColor As Color
    End Structure

End Module
End Namespace
