Namespace Charting
Partial Module PlotData
    ''' <summary>
    ''' The guided-entry state of a procedure panel: the rule entries RuleRunner.ParseRules reads
    ''' from the panel's rule text and NavigatePanel steps through, and the colours and positions
    ''' the panel keeps while it highlights the current variable or rule row.
    ''' </summary>
    Public Structure GuideState
        ''' <summary>Rule entries 1 to EntryCount; index 0 is never filled.</summary>
        Public Entries() As GuideEntry
        Public EntryCount As Integer
        Public QuesCounter As Integer
        Public LastIndex As Integer
        Public EndFlag As Integer
        Public Initialized As Integer
        Public HasRules As Integer
        Public TextColor As System.Drawing.Color
        Public NormalColor As System.Drawing.Color
        Public HighlightColor As System.Drawing.Color

        Public rulesLoaded As Integer
        Public history As Integer
        Public onStep As Integer
        Public onSubTopic As Integer
        Public topics() As GuideTopic
        Public checkBoxON As Integer
        Public checkForColor As System.Drawing.Color
        Public checkForBackColor As System.Drawing.Color
        Public selectedColor As Integer
        Public selectedBackColor As System.Drawing.Color
        Public SSInvalidBackColor As System.Drawing.Color
        Public SSValidBackColor As System.Drawing.Color

        Public RuleFlag As Integer
        Public RuleRows() As GuideRuleRow
        Public CurrentRule As Integer
        Public StartRowNum As Integer
        Public NoUpdateRows As Integer
        Public SavedColor As System.Drawing.Color
    End Structure

    ''' <summary>One rule line: what it does (ItemType), the variable or target it names, the
    ''' entry shown before it, and its conditions 1 to ConditionCount.</summary>
    Public Structure GuideEntry
        Public ItemType As Integer
        Public VarNumber As Integer
        Public LastIndex As Integer
        Public ConditionCount As Integer
        Public Conditions() As GuideCondition
    End Structure

    ''' <summary>A condition of a rule: variable VarIndex compared (Operator 1 =, 2 &lt;, 3 &gt;,
    ''' 4 &lt;=, 5 &gt;=, 6 not equal) with a number (VarType 0) or a text (VarType 1); AndOr
    ''' joins it to the one before (0 begin, 1 or, 2 and).</summary>
    Public Structure GuideCondition
        Public VarIndex As Integer
        Public VarType As Integer
        Public [Operator] As Integer
        Public AndOr As Integer
        Public CompareValue As Double
        Public CompareText As String
    End Structure

    ''' <summary>A topic of the guide: the option whose control is coloured while it is checked.</summary>
    Public Structure GuideTopic
        Public CheckOption As Integer
    End Structure

    ''' <summary>A rule row of the panel: the variable row it highlights.</summary>
    Public Structure GuideRuleRow
        Public RowIndex As Integer
    End Structure
End Module
End Namespace
