Imports VB = Microsoft.VisualBasic

Namespace Charting
Partial Module ButtonFactory

    ''' <summary>
    ''' Shows each record's value (Values(0)) in its control on the panel, after the records were
    ''' read or changed: text boxes through SetTextBoxValue, combo boxes their text, check boxes and
    ''' radio buttons checked for a nonzero number, date boxes their date. Records without a
    ''' control, or without a value, are left as they are.
    ''' </summary>
    Public Sub CalibratePanels(ByRef records() As PlotData.VariableInfo, ByVal count As Integer, ByVal panel As BRAVATRO.PanelFrm)
        Dim k As Integer
        For k = 1 To count
            If records(k).Values Is Nothing OrElse records(k).Values(0) Is Nothing Then Continue For
            Dim value As String = CStr(records(k).Values(0))
            If ControlAt(panel.Textbox1, k) IsNot Nothing Then SetTextBoxValue(panel.Textbox1(k), k, records, panel.ProcIdNum, False, "")
            If ControlAt(panel.Combobox1, k) IsNot Nothing Then panel.Combobox1(k).Text = value
            If ControlAt(panel.Checkbox1, k) IsNot Nothing Then panel.Checkbox1(k).Checked = VB.Val(value) <> 0
            If ControlAt(panel.RadioButton1, k) IsNot Nothing Then panel.RadioButton1(k).Checked = VB.Val(value) <> 0
            If ControlAt(panel.DateTime1, k) IsNot Nothing AndAlso IsDate(value) Then panel.DateTime1(k).Value = CDate(value)
        Next
    End Sub

    ''' <summary>The control of record k in one of the panel's control arrays, Nothing when it has none.</summary>
    Private Function ControlAt(ByVal controls As Array, ByVal k As Integer) As System.Windows.Forms.Control
        If controls Is Nothing OrElse k > controls.GetUpperBound(0) Then Return Nothing
        Return CType(controls.GetValue(k), System.Windows.Forms.Control)
    End Function

    ''' <summary>The same call as CalibratePanels: an opened template's records shown on the panel.</summary>
    Public Sub DisplayTemplate(ByRef records() As PlotData.VariableInfo, ByVal count As Integer, ByVal panel As BRAVATRO.PanelFrm)
        CalibratePanels(records, count, panel)
    End Sub

    ''' <summary>The same call as CalibratePanels: the records' values (the defaults, or those just read) shown on a new panel.</summary>
    Public Sub GetDefaultFields(ByRef records() As PlotData.VariableInfo, ByVal count As Integer, ByVal panel As BRAVATRO.PanelFrm)
        CalibratePanels(records, count, panel)
    End Sub

    ''' <summary>Gives each record a value slot (Values(0), blank) where it has none, so that reading a file can fill it.</summary>
    Public Sub GetUserFields(ByRef records() As PlotData.VariableInfo, ByVal count As Integer)
        Dim k As Integer
        For k = 1 To count
            If records(k).Values Is Nothing Then
                ReDim records(k).Values(0)
                records(k).Values(0) = ""
            End If
        Next
    End Sub

    ''' <summary>
    ''' Puts the default value code in each record whose value is blank, so that the inputs of a
    ''' design start from their defaults (CalibratePanels then shows them).
    ''' </summary>
    Public Sub DesignInputs(ByRef records() As PlotData.VariableInfo, ByVal count As Integer)
        Dim k As Integer
        GetUserFields(records, count)
        For k = 1 To count
            If IsBlank(CStr(records(k).Values(0))) Then records(k).Values(0) = ValueModule.DefaultCode
        Next
    End Sub

    ''' <summary>True when a setting's text is the default value code.</summary>
    Public Function IsDefaultValue(ByVal text As String) As Boolean
        Return VB.Trim(text) = ValueModule.DefaultCode
    End Function

    ''' <summary>The value of a list record from its record field: the rows it lists, as written.</summary>
    Public Function ChangeListofRowsD(ByVal text As String) As String
        Return VB.Trim(text)
    End Function

    ''' <summary>The text stored for a tool button's menu item: the position (top) of its label.</summary>
    Public Function PositionLabel(ByVal position As Integer) As String
        Return CStr(position)
    End Function

    ''' <summary>Asks for a value with prompt (ReportSettings.Message2 is the box's title); a cancelled box gives an empty response.</summary>
    Public Sub ShowInput(ByVal kind As Integer, ByRef response As String, ByVal prompt As String, ByVal owner As System.Windows.Forms.Form)
        response = Microsoft.VisualBasic.Interaction.InputBox(prompt, ReportSettings.Message2)
    End Sub

End Module
End Namespace
