' Solves a transshipment problem as a linear program and prints three reports on the result.
' ReadData makes two passes over the rows: the first collects the distinct location values and
' sorts them into a node list, and the second turns each usable row into an arc with a cost. It
' then reads a second pair of variables into a signed net supply per node. Solve builds a node-arc
' incidence matrix and solves for one flow per arc. PrintNodeSummary, PrintFlows and PrintArcs
' then report from the shared fields Arcs, Flow, RHS and TData2, so Run must call them in that
' order.
Imports Extreme.Mathematics
Imports Extreme.Mathematics.Optimization
Imports Microsoft.VisualBasic.CompilerServices
Imports Charting

Namespace BRAVATRO
    Public NotInheritable Class TransshipmentCode
        Dim Incidence As Double(,)

        ' Global Variables
        Dim NumPer As Integer
        Dim Caption As String()
        Dim VLabel As String()
        Dim KVarCost As Integer
        Dim KVarTo As Integer
        Dim ErrorMessage As String
        Dim PanelFrm As PanelFrm
        Dim Section2 As PlotData.HeType
        Dim StartRow As Integer
        ''' <summary>
        ''' One entry per accepted data row, filled from index 1 up to NArcs; each entry keeps its
        ''' source row, raw endpoint values, node indices and cost.
        ''' </summary>
        Dim Arcs As Network.Arc()
        Dim Factors As StatisticalTypes.FactorType()
        Dim MaxW As Integer
        Dim MaxR As Integer
        Dim TotalPeriods As Integer
        Dim MaxFV As Integer
        Dim TotalArrows As Integer
        ''' <summary>
        ''' Net supply per node, indexed like TData2 columns; positive values send out, negative
        ''' values take in, and zero marks a pass-through node.
        ''' </summary>
        Dim RHS As Double()
        Dim KVarFrom As Integer
        Dim KVarCap As Integer
        Dim TData2 As Object(,)
        Dim FromObs As Integer
        Dim ToObs As Integer
        Dim NFactor As Integer
        Dim NArcs As Integer
        Dim NNegative As Integer
        Dim NPositive As Integer
        ''' <summary>
        ''' Distinct-value counts per factor; after ReadData, NT(1) is the node count and NT(2) is
        ''' forced equal to it.
        ''' </summary>
        Dim NT As Integer()
        Dim TotalDataRows As Integer
        Dim FirstP As Integer
        Dim N As Integer
        Dim MaxVN As Integer
        Dim NVar As Integer
        Dim TotalObservations As Integer
        Dim FieldTable As PlotData.VariableInfo()
        Dim XoutItem As Object()
        Dim OptimalValue As Double
        ''' <summary>
        ''' 0 makes Solve minimise and any other value maximises; this class never assigns it, so
        ''' its default of zero gives minimisation.
        ''' </summary>
        Dim ObjectiveType As Integer
        Dim MessageTable As String()
        Dim RulerStops As PlotData.RulerType()
        Dim NPicSections As Integer
        Dim PicSection As PlotData.SectionListType()
        Dim NReceive As Integer
        Dim NSend As Integer
        Dim SolutionStatus As Integer
        Dim StatusMessage As String
        ''' <summary>
        ''' Solved flow per arc, 1-based to line up with Arcs.
        ''' </summary>
        Dim Flow As Double()
        ''' <summary>
        ''' Raw distinct factor values, stored in the order RankStatistics.MergeTwoFactors gathers
        ''' them; row J belongs to factor J.
        ''' </summary>
        Dim TData As Object(,)
        Dim NResultRows As Integer
        ''' <summary>
        ''' Slots 1 to 3 hold the origin, destination and cost variables for the arc pass; slot 0 is
        ''' not used.
        ''' </summary>
        Dim Result As ValueModule.ValueType()
        ''' <summary>
        ''' Slots 1 and 2 hold the node-label and net-supply variables read in the supply pass.
        ''' </summary>
        Dim Table As ValueModule.ValueType()
        ''' <summary>
        ''' Row buffer indexed by variable number, which is why ReadData sizes it to the largest
        ''' VarNo among the Result entries.
        ''' </summary>
        Dim Value As Object()
        Dim RecData As Object()
        Dim MissingResults As Object
        Dim NRemove As Integer()

        ''' <summary>
        ''' Fills every field that Solve and the print routines need, or sets ErrorMessage and
        ''' returns early. Factors, KVarCost, KVarFrom and KVarCap must already be set when it runs,
        ''' because nothing here assigns them.
        ''' </summary>
        Private Sub ReadData()
            RichTextHelper.AppendNote(PanelFrm.RichTextBox_Notes, StringTable2.GetText(713585))
            ReDim TData2(0, 0)
            ReDim NT(2)
            MaxFV = 100
            ReDim TData(1, MaxFV)
            ' Set up storage for results
            MaxVN = 3
            ' The array has four slots, but only indices 1 to MaxVN are used, matching the 1-based
            ' loops below.
            ReDim Result(MaxVN)
            Result(1).VarNo = Factors(1).Var.VarNo
            Result(1).InternalType = Enums._InternalType.Text
            Result(2).VarNo = Factors(2).Var.VarNo
            Result(2).InternalType = Enums._InternalType.Text
            Result(3).VarNo = KVarCost
            Result(3).InternalType = Enums._InternalType.Numeric
            Dim VarType As Integer = ExportHelpers.GetMaxMissingAllowed()
            FirstP = 0
            MaxW = 0
            ' Set up captions
            ReDim Caption(MaxVN)
            For J As Integer = 1 To MaxVN
                Caption(J) = Trim(ExportHelpers.BuildLabel(0, 0.0, 0, Result(J).VarNo))
                If MaxW < Result(J).VarNo Then
                    MaxW = Result(J).VarNo
                End If
                ' FirstP becomes the deepest last-filled row across the three variables, so both
                ' passes scan far enough to cover the longest column.
                Dim LastRow As Integer = ExportHelpers.FindLastFilledRow(Result(J).VarNo, VarType)
                If FirstP < LastRow Then
                    FirstP = LastRow
                End If
            Next
            ReDim Value(MaxW)
            Dim Size As Integer = 0
            ' First pass: it only counts usable rows and merges their factor values into TData and
            ' NT; no arcs are made yet.
            For P As Integer = 1 To FirstP
                ' Get next value
                If P Mod 10 = 0 Then
                    AppHelpers.Tick()
                    RichTextHelper.AppendNote(PanelFrm.RichTextBox_Notes, StringTable2.GetText(268331) & CType(P, String))
                End If
                If ConditionChecker.TryAdvance(P) Then
                    Dim Row As Integer = 0
                    ExportHelpers.ApplyRowValues(P, MaxVN, Result, Value, Row)
                    ' A row needs both endpoints to count; a missing cost is allowed and later
                    ' becomes zero.
                    If Result(1).IsMissing = False And Result(2).IsMissing = False Then
                        Size = Size + 1
                        RankStatistics.MergeTwoFactors(NFactor, MaxFV, Factors, NT, Value, TData)
                    End If
                End If
            Next
            ' Did we find any?
            If Size < 1 Then
                ErrorMessage = StringTable2.GetText(1007484)
                Exit Sub
            End If
            ' A network needs at least two distinct locations; with one, no arc can join different
            ' nodes.
            If NT(1) < 2 Then
                ErrorMessage = StringTable2.GetText(1007539)
                Exit Sub
            End If
            ' Only the first factor's values become the node list, and row 2 of TData2 is later
            ' filled as a copy of row 1. Destinations are therefore looked up in the same list as
            ' origins, so one location gets the same node index whether it sends or receives.
            NT(2) = NT(1)
            ReDim TData2(2, NT(1))
            ' The loop runs once, for factor 1 only; the J index keeps the ranking code in the
            ' per-factor form it uses.
            For J As Integer = 1 To 1
                Dim TemNobs As Integer = NT(1)
                Dim TemRank(TemNobs) As Integer
                If TemNobs > 0 Then
                    Select Case Factors(J).Var.DataType
                        Case ValueModule.DataKind.Ascending2, ValueModule.DataKind.Text2
                            ' Text-like values are passed through a member of the VisualBasic
                            ' Strings module, invoked late-bound by the name the string table
                            ' returns. The returned value is used as the sort key, and any
                            ' by-reference change to the argument is copied back into TData.
                            Dim TempData(TemNobs) As Object
                            For I As Integer = 1 To TemNobs
                                Dim Args() As Object = {TData(J, I)}
                                Dim CopyBack() As Boolean = {True}
                                Dim Item As Object = NewLateBinding.LateGet(Nothing, GetType(Strings), StringTable2.GetText(291663), Args, Nothing, Nothing, CopyBack)
                                If CopyBack(0) Then
                                    TData(J, I) = Args(0)
                                End If
                                TempData(I) = Item
                            Next
                            RankUtilities.OrderObjectValues(1, TemNobs, TempData, TemRank, ValueModule.DataKind.Ascending2)
                        Case ValueModule.DataKind.Date2
                            Dim TempData(TemNobs) As Object
                            For I As Integer = 1 To TemNobs
                                ' Values that read as dates are ranked by their OLE Automation
                                ' serial number, so they sort by time rather than as text; other
                                ' values take the same late-bound path as text.
                                If ExportHelpers.IsDateText(TData(J, I)) Then
                                    TempData(I) = CDate(TData(J, I)).ToOADate
                                Else
                                    Dim Args() As Object = {TData(J, I)}
                                    Dim CopyBack() As Boolean = {True}
                                    Dim Item As Object = NewLateBinding.LateGet(Nothing, GetType(Strings), StringTable2.GetText(291663), Args, Nothing, Nothing, CopyBack)
                                    If CopyBack(0) Then
                                        TData(J, I) = Args(0)
                                    End If
                                    TempData(I) = Item
                                End If
                            Next
                            RankUtilities.OrderObjectValues(1, TemNobs, TempData, TemRank, ValueModule.DataKind.Ascending2)
                    End Select
                    ' TemRank(I) is the TData column of the I-th value in ascending order, so
                    ' TData2 row 1 becomes the sorted node list. For example, if the values
                    ' gathered were C, A and B, the ranks 2, 3 and 1 give A, B, C.
                    For I As Integer = 1 To TemNobs
                        TData2(1, I) = TData(1, TemRank(I))
                    Next
                    StorageHelper.ApplyOrderToRow(J, TemNobs, TData2, Factors(J).Var)
                    For I As Integer = 1 To TemNobs
                        TData2(2, I) = TData2(1, I)
                    Next
                End If
            Next
            ' At most one arc per scanned row, so FirstP slots always suffice.
            ReDim Arcs(FirstP)
            NArcs = 0
            ' Second pass: it re-reads the same rows under the same condition as the first pass,
            ' so every row counted there becomes an arc here.
            For P As Integer = 1 To FirstP
                If P Mod 1000 = 0 Then
                    RichTextHelper.AppendNote(PanelFrm.RichTextBox_Notes, StringTable2.GetText(268331) & CType(P, String))
                End If
                If ConditionChecker.TryAdvance(P) Then
                    Dim Row As Integer = 0
                    ExportHelpers.ApplyRowValues(P, MaxVN, Result, Value, Row)
                    If Result(1).IsMissing = False And Result(2).IsMissing = False Then
                        ' Node indices are positions in the sorted TData2 list, and Solve uses
                        ' them as rows of Incidence.
                        Dim KFrom As Integer = RankStatistics.FindValueIndex(Value(Factors(1).Var.VarNo), NT(1), 1, Factors(1).Var.DataType, TData2)
                        Dim KTo As Integer = RankStatistics.FindValueIndex(Value(Factors(2).Var.VarNo), NT(2), 2, Factors(2).Var.DataType, TData2)
                        NArcs = NArcs + 1
                        With Arcs(NArcs)
                            .RowNumber = P
                            .FromK = Value(Factors(1).Var.VarNo)
                            .ToK = Value(Factors(2).Var.VarNo)
                            .FromObs = KFrom
                            .ToObs = KTo
                            If Result(3).IsMissing Then
                                .Cost = 0.0
                            Else
                                .Cost = CDbl(Value(KVarCost))
                            End If
                            ' Bounds are stored per arc, and the upper bound is effectively
                            ' unlimited.
                            .UpperLimit = 1.0E+308
                            .LowerLimit = 0.0
                        End With
                    End If
                End If
            Next

            NVar = 2
            ReDim Table(NVar)
            Table(1).VarNo = KVarFrom
            Table(1).InternalType = Enums._InternalType.Text
            Table(2).VarNo = KVarCap
            Table(2).InternalType = Enums._InternalType.Numeric
            ' Every node starts at zero net supply, so a node with no row in the supply pass is a
            ' pure transshipment point.
            ReDim RHS(NT(1))
            For NW As Integer = 1 To NT(1)
                RHS(NW) = 0.0
            Next
            N = 0
            MaxR = 0
            ReDim VLabel(NVar)
            For J As Integer = 1 To NVar
                VLabel(J) = Trim(ExportHelpers.BuildLabel(0, 0.0, 0, Table(J).VarNo))
                If MaxR < Table(J).VarNo Then
                    MaxR = Table(J).VarNo
                End If
                Dim LastRow As Integer = ExportHelpers.FindLastFilledRow(Table(J).VarNo, VarType)
                If N < LastRow Then
                    N = LastRow
                End If
            Next
            ReDim RecData(MaxR)
            Size = 0
            ' Supply pass: it scans up to the deepest last-filled row of the label and supply
            ' variables.
            For Period As Integer = 1 To N
                If ConditionChecker.TryAdvance(Period) Then
                    Dim Row As Integer = 0
                    ExportHelpers.ApplyRowValues(Period, NVar, Table, RecData, Row)
                    ' Rows are used only when ApplyRowValues leaves Row below 2.
                    If Row < 2 Then
                        If Table(1).IsMissing = False Then
                            Dim KF As Integer = RankStatistics.FindValueIndex(RecData(KVarFrom), NT(1), 1, Table(1).DataType, TData2)
                            ' The range check keeps labels that fall outside the node list from
                            ' writing past RHS.
                            If KF > 0 And KF <= NT(1) AndAlso Table(2).IsMissing = False Then
                                ' A later row for the same node overwrites the earlier value, but
                                ' the sign counters below still count both rows. For example, rows
                                ' giving 5 and then -3 for one node leave RHS at -3 with one
                                ' positive and one negative counted.
                                RHS(KF) = CDbl(RecData(KVarCap))
                                If RHS(KF) < 0.0 Then NNegative = NNegative + 1
                                If RHS(KF) > 0.0 Then NPositive = NPositive + 1
                            End If
                        End If
                    End If
                End If
            Next
            ' A feasible transshipment needs both senders and receivers. If both counts are zero,
            ' the second message is the one that remains, because it is assigned last.
            If NNegative = 0 Then
                ErrorMessage = StringTable2.GetText(1023018)
            End If
            If NPositive = 0 Then
                ErrorMessage = StringTable2.GetText(1023121)
            End If
        End Sub

        ''' <summary>
        ''' Parses the name in Fields(I) into a variable number. Only when that number is positive
        ''' does it append a factor at NF+1, taking the data kind from the variable's stored field
        ''' value. NF is passed by reference, so the caller's factor count grows with each appended
        ''' factor.
        ''' </summary>
        Private Sub AddFactor(ByRef Factor As StatisticalTypes.FactorType(), ByRef I As Integer, ByRef NF As Integer, ByRef Fields As PlotData.VariableInfo())
            Dim FV As Integer = ParserHelpers.ParseVariable(0, Fields(I).Names(0))
            If FV > 0 Then
                NF = NF + 1
                Factor(NF).Var.VarNo = FV
                Factor(NF).Fixed = 0
                Factor(NF).Var.DataType = CType(ExportHelpers.GetFieldValue(ImportSettings.VariableField.ColumnSpan, FV), ValueModule.DataKind)
                ExportHelpers.InitFactor(Factor(NF))
            End If
        End Sub

        ''' <summary>
        ''' Builds and solves the LP using Arcs, NArcs, NT(1) and RHS from ReadData, and leaves
        ''' Flow, OptimalValue, SolutionStatus and StatusMessage for the print routines.
        ''' </summary>
        Private Sub Solve()
            ReDim Incidence(NT(1), NArcs)
            For I As Integer = 1 To NArcs
                With Arcs(I)
                    Incidence(.FromObs, I) = 1.0
                    Incidence(.ToObs, I) = -1.0
                End With
            Next
            Dim LP As New LinearProgram()
            Select Case ObjectiveType
                Case 0
                    LP.ExtremumType = ExtremumType.Minimum
                Case Else
                    LP.ExtremumType = ExtremumType.Maximum
            End Select
            ' Variables are added in arc order, so LP variable M-1 in zero-based terms is arc M,
            ' and the Flow copy below depends on this.
            For M As Integer = 1 To NArcs
                Dim Cost As Double = Arcs(M).Cost
                LP.AddVariable(StringTable2.GetText(413408) & M.ToString(), Cost)
            Next
            ' Each node row reads outflow minus inflow equal to RHS. For example, a node with RHS
            ' 5, arcs out carrying 7 and arcs in carrying 2 satisfies 7 - 2 = 5. A node with RHS
            ' -4 must take in 4 more than it sends.
            For Node As Integer = 1 To NT(1)
                Dim Row(NArcs - 1) As Double
                For X As Integer = 1 To NArcs
                    Row(X - 1) = Incidence(Node, X)
                Next
                Dim ConstraintName As String = StringTable2.GetText(2584) & Node.ToString()
                ' A node whose index matches the FromObs or ToObs field gets no balance row. This
                ' class never assigns those fields, so at zero they exclude none of the nodes
                ' numbered 1 upward.
                If Node <> FromObs AndAlso Node <> ToObs Then
                    LP.AddLinearConstraint(ConstraintName, Vector.Create(Row), ConstraintType.Equal, RHS(Node))
                End If
            Next
            Dim Solution As Vector = LP.Solve()
            ' The library status is reduced to an integer, and only codes 1 to 5 get their own
            ' message; every other code shares the last message.
            SolutionStatus = CInt(LP.Status)
            StatusMessage = ""
            Select Case SolutionStatus
                Case 1
                    StatusMessage = StringTable2.GetText(1023224)
                Case 2
                    StatusMessage = StringTable2.GetText(1023289)
                Case 3
                    StatusMessage = StringTable2.GetText(1023414)
                Case 4
                    StatusMessage = StringTable2.GetText(1023471)
                Case 5
                    StatusMessage = StringTable2.GetText(1023520)
                Case Else
                    StatusMessage = StringTable2.GetText(1023573)
            End Select
            ' The solution vector is zero-based while arcs are 1-based, hence the Y-1 shift.
            Dim Values() As Double = Solution.ToArray()
            ReDim Flow(NArcs)
            For Y As Integer = 1 To NArcs
                Flow(Y) = Values(Y - 1)
            Next
            OptimalValue = LP.OptimalValue
        End Sub

        ''' <summary>
        ''' Prints one line per node with its label, total inflow, total outflow and net supply, all
        ''' computed from Arcs and Flow after Solve.
        ''' </summary>
        Private Sub PrintNodeSummary()
            ReportSettings.LayoutSettings.ReportStyle = 7 + NT(1)
            Section2.FirstSectionTitle = 1
            Dim BoxFirstLine As Integer = 0
            ' BoxFirstLine is 0 before the first line and again whenever the page count reaches
            ' its maximum, so the title, tab stops and column headings are reprinted at the top of
            ' each new box.
            For J As Integer = 1 To NT(1)
                If BoxFirstLine = 0 Then
                    BoxFirstLine = 1
                    Section2.TitleRuler = RulerStops(1)
                    ReportPrinter.PrintReport(Section2)
                    ReportPrinter.SetTabStopsWide(RulerStops(2), 8, 0.5, 1.7, 3.5, 4.5, 5.5, 5.9, 6.0, 6.5, 0, 0, 1, 1, 1, 1, 0, 0)
                    ReportPrinter.ApplyTabsToSelection(RulerStops(2), Section2)
                    ReportPrinter.SetPosition(Section2, 1, 1)
                    ReportPrinter.WriteLabel(StringTable2.GetText(1023646), StringTable2.GetText(1023646), 0, Section2)
                    ReportPrinter.Commit(Section2)
                    ReportPrinter.AddSection(66, 14, NPicSections, PicSection)
                    ReportPrinter.WriteCell(StringTable2.GetText(529827), 0, StringTable2.GetText(529827), 0, StringTable2.GetText(1007605), 0, StringTable2.GetText(1007605), 0, StringTable2.GetText(1023669), 0, Section2)
                    ReportPrinter.WriteCell(StringTable2.GetText(290665), 0, StringTable2.GetText(1023686), 0, StringTable2.GetText(1023695), 0, StringTable2.GetText(1023704), 0, StringTable2.GetText(1023713), 0, Section2)
                    ReportPrinter.SetPosition(Section2, 0, 0)
                End If
                XoutItem = New Object(8) {}
                ' The first column classes the node by the sign of its net supply, and exactly one
                ' of the three tests matches any number.
                If RHS(J) < 0.0 Then XoutItem(1) = StringTable2.GetText(1023730)
                If RHS(J) > 0.0 Then XoutItem(1) = StringTable2.GetText(527158)
                If RHS(J) = 0.0 Then XoutItem(1) = StringTable2.GetText(1023753)
                XoutItem(2) = TData2(1, J)
                XoutItem(5) = RHS(J)
                Dim Inflow As Double = 0.0
                Dim Outflow As Double = 0.0
                ' Inflow sums flows on arcs ending at node J, and outflow sums flows on arcs
                ' starting there. When the solve succeeds, outflow minus inflow equals the node's
                ' RHS.
                For K As Integer = 1 To NArcs
                    If Arcs(K).ToObs = J Then
                        Inflow += Flow(K)
                    End If
                    If Arcs(K).FromObs = J Then
                        Outflow += Flow(K)
                    End If
                Next
                XoutItem(3) = Inflow
                XoutItem(4) = Outflow
                ReportPrinter.WriteCell(XoutItem(1), 0, XoutItem(2), 0, XoutItem(3), 0, XoutItem(4), 0, XoutItem(5), 0, Section2)
                If ReportSettings.LayoutSettings.CurrentCount >= ReportSettings.LayoutSettings.MaxCount Then
                    BoxFirstLine = 0
                End If
            Next
            ReportPrinter.Commit(Section2)
            ReportPrinter.Commit(Section2)
        End Sub

        ''' <summary>
        ''' Lists only arcs with positive flow, giving each one's row, flow, cost, flow times cost
        ''' and endpoints, and then prints totals and the solver status message.
        ''' </summary>
        Private Sub PrintFlows()
            ReportSettings.LayoutSettings.ReportStyle = 7 + NT(1)
            Section2.FirstSectionTitle = 1
            Dim NLines As Integer
            Dim TotalCost As Double
            Dim TotalFlow As Double = 0.0
            TotalCost = 0.0
            Dim BoxFirstLine As Integer = 0
            NLines = 0
            For J As Integer = 1 To NArcs
                If Flow(J) > 0.0 Then
                    NLines = NLines + 1
                    If BoxFirstLine = 0 Then
                        BoxFirstLine = 1
                        Section2.TitleRuler = RulerStops(1)
                        ReportPrinter.PrintReport(Section2)
                        ReportPrinter.SetTabStopsWide(RulerStops(2), 8, 0.5, 1.6, 2.5, 3.4, 3.7, 5.1, 6.0, 6.5, 0, 1, 1, 1, 0, 0, 0, 0)
                        ReportPrinter.ApplyTabsToSelection(RulerStops(2), Section2)
                        ReportPrinter.SetPosition(Section2, 1, 1)
                        ReportPrinter.WriteLabel(StringTable2.GetText(749789), StringTable2.GetText(749789), 0, Section2)
                        ReportPrinter.Commit(Section2)
                        ReportPrinter.AddSection(66, 14, NPicSections, PicSection)
                        ReportPrinter.WriteCell(StringTable2.GetText(1007640), 0, StringTable2.GetText(749789), 0, "", 0, StringTable2.GetText(505461), 0, Section2)
                        ReportPrinter.WriteCell(StringTable2.GetText(505454), 0, StringTable2.GetText(1007605), 0, Caption(3), 0, StringTable2.GetText(758819), 0, Caption(1), 0, Caption(2), 0, Section2)
                        ReportPrinter.SetPosition(Section2, 0, 0)
                    End If
                    XoutItem = New Object(8) {}
                    TotalFlow += Flow(J)
                    XoutItem(1) = Arcs(J).RowNumber.ToString
                    XoutItem(2) = Flow(J).ToString
                    ' The cost contribution is flow times unit cost; for example, a flow of 3 at
                    ' cost 2.5 adds 7.5 to TotalCost.
                    Dim Prod As Double = Flow(J) * Arcs(J).Cost
                    TotalCost += Prod
                    XoutItem(3) = Arcs(J).Cost.ToString
                    XoutItem(4) = Prod.ToString
                    XoutItem(5) = Arcs(J).FromK
                    XoutItem(6) = Arcs(J).ToK
                    ReportPrinter.WriteCell(XoutItem(1), 0, XoutItem(2), 0, XoutItem(3), 0, XoutItem(4), 0, XoutItem(5), 0, XoutItem(6), 0, Section2)
                    If ReportSettings.LayoutSettings.CurrentCount >= ReportSettings.LayoutSettings.MaxCount Then
                        BoxFirstLine = 0
                    End If
                End If
            Next
            ' If no arc carries flow, a fixed message block replaces the table and no totals line
            ' is printed.
            If NLines = 0 Then
                Section2.TitleRuler = RulerStops(1)
                ReportPrinter.PrintReport(Section2)
                ReportPrinter.SetTabStops(RulerStops(2), 7, 0.5, 1.3, 2.3, 3.4, 3.8, 6.2, 7.0, 0, 0, 0, 0, 0, 0, 0)
                ReportPrinter.ApplyTabsToSelection(RulerStops(2), Section2)
                ReportPrinter.SetPosition(Section2, 1, 1)
                ReportPrinter.WriteLabel(StringTable2.GetText(749789), StringTable2.GetText(749789), 0, Section2)
                ReportPrinter.Commit(Section2)
                ReportPrinter.AddSection(66, 14, NPicSections, PicSection)
                ReportPrinter.WriteCell(StringTable2.GetText(1023780), 0, Section2)
                ReportPrinter.WriteCell(StringTable2.GetText(1007629), 0, Section2)
                ReportPrinter.SetPosition(Section2, 0, 0)
                ReportPrinter.Commit(Section2)
                ReportPrinter.WriteCell(StringTable2.GetText(1007732), 0, Section2)
            Else
                ReportPrinter.Commit(Section2)
                ReportPrinter.WriteCell(StringTable2.GetText(505461), 0, TotalFlow.ToString, 0, "", 0, TotalCost.ToString, 0, Section2)
            End If
            ReportPrinter.Commit(Section2)
            ' The status message from Solve is printed in both cases, so an infeasible or failed
            ' solve still reports why.
            ReportPrinter.WriteCell(StatusMessage, 0, Section2)
            ReportPrinter.Commit(Section2)
            ReportPrinter.Commit(Section2)
        End Sub

        ''' <summary>
        ''' Lists every arc with its row and cost, whatever its flow, and tags each endpoint by the
        ''' sign of that node's net supply.
        ''' </summary>
        Private Sub PrintArcs()
            ReportSettings.LayoutSettings.ReportStyle = 7 + NArcs
            Section2.FirstSectionTitle = 1
            Dim BoxFirstLine As Integer = 0
            For E As Integer = 1 To NArcs
                If BoxFirstLine = 0 Then
                    BoxFirstLine = 1
                    Section2.TitleRuler = RulerStops(1)
                    ReportPrinter.PrintReport(Section2)
                    ReportPrinter.SetTabStopsWide(RulerStops(2), 8, 0.5, 1.8, 2.2, 3.7, 4.3, 4.6, 6.0, 6.5, 0, 1, 0, 0, 0, 0, 0, 0)
                    ReportPrinter.ApplyTabsToSelection(RulerStops(2), Section2)
                    ReportPrinter.SetPosition(Section2, 1, 1)
                    ReportPrinter.WriteLabel(StringTable2.GetText(682278), StringTable2.GetText(682278), 0, Section2)
                    ReportPrinter.Commit(Section2)
                    ReportPrinter.AddSection(66, 14, NPicSections, PicSection)
                    ReportPrinter.WriteCell(StringTable2.GetText(1007640), 0, Section2)
                    ReportPrinter.WriteCell(StringTable2.GetText(505454), 0, Caption(3), 0, Caption(1), 0, Caption(2), 0, Section2)
                    ReportPrinter.SetPosition(Section2, 0, 0)
                End If
                XoutItem = New Object(7) {}
                With Arcs(E)
                    XoutItem(1) = .RowNumber.ToString
                    XoutItem(2) = .Cost.ToString
                    XoutItem(5) = .FromK
                    XoutItem(6) = .ToK
                    ' The two tags are appended according to the sign of the node's net supply,
                    ' positive or negative; a node with zero supply gets neither tag.
                    If RHS(.FromObs) > 0.0 Then
                        XoutItem(5) = XoutItem(5) & StringTable2.GetText(1023791)
                    End If
                    If RHS(.ToObs) > 0.0 Then
                        XoutItem(6) = XoutItem(6) & StringTable2.GetText(1023791)
                    End If
                    If RHS(.FromObs) < 0.0 Then
                        XoutItem(5) = XoutItem(5) & StringTable2.GetText(536809)
                    End If
                    If RHS(.ToObs) < 0.0 Then
                        XoutItem(6) = XoutItem(6) & StringTable2.GetText(536809)
                    End If
                End With
                ReportPrinter.WriteCell(XoutItem(1), 0, XoutItem(2), 0, XoutItem(5), 0, XoutItem(6), 0, Section2)
                If ReportSettings.LayoutSettings.CurrentCount >= ReportSettings.LayoutSettings.MaxCount Then
                    BoxFirstLine = 0
                End If
            Next
            ReportPrinter.Commit(Section2)
            ReportPrinter.WriteCell(StringTable2.GetText(1023794), 0, Section2)
            ReportPrinter.WriteCell(StringTable2.GetText(1023839), 0, Section2)
            ReportPrinter.Commit(Section2)
            ReportPrinter.Commit(Section2)
        End Sub


        ''' <summary>
        ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
        ''' the panel, from which the steps read their inputs, and runs the steps the fragments hold in
        ''' their order (reading and set-up first).
        ''' </summary>
        Friend Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
            ' The panel and records are stored in fields first, because ReadData and the print
            ' routines read them from there.
            FieldTable = Records
            PanelFrm = Frm
            ' Slots 1 and 2 hold the title ruler and the table ruler that every print routine
            ' uses; slot 0 is unused.
            ReDim RulerStops(2)
            ReadData()
            ' Too few arcs or locations, or no supply or no demand, end the run with the message.
            If Len(ErrorMessage) > 0 Then
                RichTextHelper.AppendNote(PanelFrm.RichTextBox_Notes, ErrorMessage)
                Exit Sub
            End If
            ' Solve must run before any printing, because all three reports read Flow and
            ' StatusMessage.
            Solve()
            PrintNodeSummary()
            PrintFlows()
            PrintArcs()
        End Sub
    End Class
End Namespace
