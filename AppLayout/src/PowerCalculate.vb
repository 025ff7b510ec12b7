''' <summary>
''' The Calculate command of a procedure panel (its Calculate menu entry, F9). The panel's entry
''' fields are first checked by the panel's own validation (LabelLayout.ValidateEntry against each
''' field's range): a refused entry is named and nothing is calculated. Then the procedure's
''' calculation takes each entry's list of values (LabelLayout.ResolveEntryType), one scenario per
''' combination of them, and its report goes to the main output window: the procedure's message
''' lines (MessageDispatcher.Dispatch), a row per scenario under the fields' captions, and the
''' notes of the power report (PowerReport2). The one-proportion page 370 (P0 in item 2, P1 in 3,
''' N in 6, alpha in 8) runs PowerCalculator2's exact binomial test; the two-means page 149 (means
''' in items 2 and 3, standard deviations in 4 and 112, alpha in 8, group sizes in 317 and 117)
''' runs HypothesisMath's two-sided t test. The files hold no calculation of the other procedures:
''' they start nothing, as an id with no case.
''' </summary>
Module PowerCalculate

    ''' <summary>Joins the panel's Calculate menu entry to Calculate.</summary>
    Public Sub Attach(ByVal panel As BRAVATRO.PanelFrm)
        If panel.MainMenuStrip Is Nothing Then Exit Sub
        Dim item As ToolStripItem = FindMenuItem(panel.MainMenuStrip.Items, "Menu_Panel_Calculate")
        If item IsNot Nothing Then AddHandler item.Click, Sub(sender As Object, e As EventArgs) Calculate(panel)
    End Sub

    Friend Function FindMenuItem(ByVal items As ToolStripItemCollection, ByVal name As String) As ToolStripItem
        For Each item As ToolStripItem In items
            If item.Name = name Then Return item
            If TypeOf item Is ToolStripDropDownItem Then
                Dim found As ToolStripItem = FindMenuItem(DirectCast(item, ToolStripDropDownItem).DropDownItems, name)
                If found IsNot Nothing Then Return found
            End If
        Next
        Return Nothing
    End Function

    Public Sub Calculate(ByVal panel As BRAVATRO.PanelFrm)
        Dim errorMsg As String = "", bad As Integer
        If Not CheckPanel(panel, errorMsg, bad) Then
            MsgBox(CType(panel.Field(bad), SharedTypes.PanelObjType).LblCaption & " " & errorMsg, MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        Dim report As String = Run(panel.ProcIdNum, PanelItems(panel))
        If report = "" OrElse SharedState.MainOutputForm Is Nothing Then Exit Sub
        SharedState.MainOutputForm.WriteNewLineColor(0, report, Drawing.Color.Black, 0)
        SharedState.MainOutputForm.ShowOutputFrm()
    End Sub

    ''' <summary>
    ''' The item records of the panel's fields, 1 to NumFields, each entry field with the entry its
    ''' box holds (as the panel's validation reads it, MarkFieldValidity), also one still being typed;
    ''' a field that the restricted trial holds (TrialDisable) keeps its held value.
    ''' </summary>
    Friend Function PanelItems(ByVal panel As BRAVATRO.PanelFrm) As SharedTypes.PanelObjType()
        Dim items(panel.NumFields) As SharedTypes.PanelObjType
        For k As Integer = 1 To panel.NumFields
            items(k) = CType(panel.Field(k), SharedTypes.PanelObjType)
            If items(k).TrialDisable Then Continue For
            Select Case items(k).Type
                Case 43, 44, 45, 80, 83
                    items(k).V = New Object() {panel.Textbox1(k).Text}
                Case 81, 82
                    items(k).V = New Object() {panel.Combobox1(k).Text}
            End Select
        Next
        Return items
    End Function

    Friend Function CheckPanel(ByVal panel As BRAVATRO.PanelFrm, ByRef errorMsg As String, ByRef bad As Integer) As Boolean
        Return CheckEntries(PanelItems(panel), panel.ProcIdNum, errorMsg, bad)
    End Function

    ''' <summary>
    ''' False, with the refused part in errorMsg and the item in bad, at the first entry field
    ''' whose entry its validation refuses.
    ''' </summary>
    Friend Function CheckEntries(ByVal items() As SharedTypes.PanelObjType, ByVal procId As Integer, ByRef errorMsg As String, ByRef bad As Integer) As Boolean
        For k As Integer = 1 To UBound(items)
            Select Case items(k).Type
                Case 43, 44, 45, 80, 81, 82, 83
                    If Not LabelLayout.ValidateEntry(CStr(items(k).V(0)), items(k), errorMsg, procId) Then
                        bad = k
                        Return False
                    End If
            End Select
        Next
        Return True
    End Function

    ''' <summary>Calculates procedure procId from its items; the report text, or "" when it has no calculation.</summary>
    Friend Function Run(ByVal procId As Integer, ByVal items() As SharedTypes.PanelObjType) As String
        Dim layout As New SharedTypes.PageLayoutType
        Select Case procId
            Case 370, 149
            Case Else
                Return ""
        End Select
        ReportWriter.TakeText()
        Dim lines() As String = Nothing
        MessageDispatcher.Dispatch(procId, lines)
        If lines IsNot Nothing Then
            For Each line As String In lines
                If line <> "" Then ReportWriter.AddLine(line, 0, layout)
            Next
        End If
        ReportWriter.NewParagraph(layout)
        Select Case procId
            Case 370
                OneProportion(items, procId, layout)
            Case 149
                TwoMeans(items, procId, layout)
        End Select
        Return ReportWriter.TakeText()
    End Function

    ''' <summary>The values of an entry (a list or a series), from index 1.</summary>
    Private Function EntryValues(ByVal item As SharedTypes.PanelObjType, ByVal procId As Integer) As Double()
        Dim count As Integer, texts() As String = Nothing, errorMsg As String = ""
        LabelLayout.ResolveEntryType(CStr(item.V(0)), item, count, texts, errorMsg, procId)
        Dim values(count) As Double
        For k As Integer = 1 To count
            values(k) = CDbl(texts(k))
        Next
        Return values
    End Function

    ''' <summary>
    ''' The scenarios of the value lists: one column per combination, the first list varying
    ''' slowest. Row r of column c holds a value of list r.
    ''' </summary>
    Private Function Scenarios(ByVal lists()() As Double) As Double(,)
        Dim count As Integer = 1
        For Each values() As Double In lists
            count *= UBound(values)
        Next
        Dim grid(lists.Length, count) As Double
        For c As Integer = 0 To count - 1
            Dim rest As Integer = c
            For r As Integer = lists.Length - 1 To 0 Step -1
                Dim size As Integer = UBound(lists(r))
                grid(r + 1, c + 1) = lists(r)(rest Mod size + 1)
                rest \= size
            Next
        Next
        Return grid
    End Function

    Private Function Row(ByVal ParamArray cells() As Object) As String
        Row = ""
        For k As Integer = 0 To UBound(cells)
            Row &= If(k > 0, vbTab, "") & CStr(cells(k))
        Next
    End Function

    ''' <summary>
    ''' Power of the exact binomial test of P0 against P1 (two-sided) for each scenario of P0, P1,
    ''' N and alpha: PowerCalculator2's rows 1 P0, 2 P1, 3 N, 4 alpha (5 beta and 6 the shared
    ''' parameter stay 0: both proportions are entered as they are).
    ''' </summary>
    Private Sub OneProportion(ByVal items() As SharedTypes.PanelObjType, ByVal procId As Integer, ByVal layout As SharedTypes.PageLayoutType)
        Dim lists()() As Double = {EntryValues(items(2), procId), EntryValues(items(3), procId), EntryValues(items(6), procId), EntryValues(items(8), procId)}
        Dim grid(,) As Double = Scenarios(lists)
        Dim values(6, grid.GetUpperBound(1)) As Double
        For c As Integer = 1 To grid.GetUpperBound(1)
            For r As Integer = 1 To 4
                values(r, c) = grid(r, c)
            Next
        Next
        Dim settings As New Global.PassTypes.PassProp1Type
        settings.AltHypo = BRAVATRO.Enums._AltHypo.TwoSided
        settings.ComputeAllTests = True
        ReportWriter.AddLine(Row(items(2).LblCaption, items(3).LblCaption, items(6).LblCaption, items(8).LblCaption, items(9).LblCaption), 0, layout)
        For c As Integer = 1 To values.GetUpperBound(1)
            Dim result As New Global.PassTypes.PASSProp1aType
            result.NumTests = 5
            ReDim result.T(5)
            PowerCalculator2.LoadTrialParameters(c, values, result, settings)
            PowerCalculator2.ComputeTrialPower(result, settings)
            ReportWriter.AddLine(Row(result.P0, result.P1, result.N, result.Alpha, Format(result.PowerTrial, "0.000000")), 0, layout)
        Next
        Dim notes As New PassTypes.PassP2Type
        notes.CalcApproxPower = settings.CalcApproxPower
        notes.ApproxUsedForExact = settings.ApproxUsedForExact
        PowerReport2.WriteExactPowerNotes(0, notes, layout)
    End Sub

    ''' <summary>
    ''' Power of the two-sided t test of two means (unequal variances) for each scenario of the
    ''' means, standard deviations, alpha and group sizes: HypothesisMath's rows 1 and 2 the means,
    ''' 3 and 4 the standard deviations, 5 alpha, 7 n1 and 8 n2 (6, the power sought, stays 0).
    ''' </summary>
    Private Sub TwoMeans(ByVal items() As SharedTypes.PanelObjType, ByVal procId As Integer, ByVal layout As SharedTypes.PageLayoutType)
        Dim slots() As Integer = {2, 3, 4, 112, 8, 317, 117}
        Dim lists(slots.Length - 1)() As Double
        For k As Integer = 0 To slots.Length - 1
            lists(k) = EntryValues(items(slots(k)), procId)
        Next
        Dim grid(,) As Double = Scenarios(lists)
        Dim data(8, grid.GetUpperBound(1)) As Double
        For c As Integer = 1 To grid.GetUpperBound(1)
            For r As Integer = 1 To 5
                data(r, c) = grid(r, c)
            Next
            data(7, c) = grid(6, c)
            data(8, c) = grid(7, c)
        Next
        Dim options As New SharedTypes.LargeOptionsType
        options.AltHypoType = PASS_15.Enums._AltHypo2.TwoSided
        ReportWriter.AddLine(Row(items(317).LblCaption, items(117).LblCaption, items(2).LblCaption, items(3).LblCaption, items(4).LblCaption, items(112).LblCaption, items(8).LblCaption, items(9).LblCaption), 0, layout)
        For c As Integer = 1 To data.GetUpperBound(1)
            Dim errorCode, warningCode, testType As Integer
            Dim s1, s2, m1, m2, sd1, sd2, alpha, target, n1, n2, se, beta, df, crit, lower, upper As Double
            Dim z, power, lowerZ, upperZ, ncp As Double, factor As Double = 1
            HypothesisMath.LoadRowWithDirection(errorCode, warningCode, c, s1, s2, m1, m2, sd1, sd2, alpha, target, n1, n2, data, factor, se, beta, df, crit, lower, upper, options)
            testType = 4
            HypothesisMath.ComputePower(testType, m1, m2, df, n1, n2, ncp, sd1, sd2, z, crit, lower, upper, se, power, beta, lowerZ, upperZ, options)
            ReportWriter.AddLine(Row(n1, n2, m1, m2, sd1, sd2, alpha, Format(power, "0.000000")), 0, layout)
        Next
    End Sub

End Module
