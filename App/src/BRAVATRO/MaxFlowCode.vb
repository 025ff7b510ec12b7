' Reads a "to" node value, a "from" node value and a capacity from each usable data row, turns the
' rows into directed arcs between sorted node indices, solves a maximum-flow linear program over
' them and writes two reports. Run sets the order: CheckData fills OptimalArcs, JCount, NoOfRows
' and ItoJ, or sets ErrorMessage and the run stops. DataSolver turns the arcs into an incidence
' matrix and LP whose results land in OptSolution, Objective and Status. Outputs prints the arcs
' carrying flow and Outputs2 prints every arc. All state lives in class fields, so each method
' depends on fields set by the methods run before it.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.CompilerServices
Imports Charting

Namespace BRAVATRO
Public NotInheritable Class MaxFlowCode

#Region "Expanded Variables"
    ''' <summary>
    ''' Incidence matrix built by DataSolver, with one column per arc (1..JCount). Row 0 holds each
    ''' arc's capacity, and row n holds +1 where the arc leaves node n and -1 where it enters it.
    ''' Column 0 is not written in this class, so the constraint right-hand sides read from it stay
    ''' at zero.
    ''' </summary>
    Dim Adjacency(,) As Double
    Dim VarNameA() As String
    Dim NoNodes As Integer
    Dim ErrorMessage As String
    Dim Form1 As PanelFrm
    Dim Section2 As PlotData.HeType
    ''' <summary>
    ''' One entry per usable row, filled from index 1 by CheckData's second pass; only entries
    ''' 1..JCount are used afterwards.
    ''' </summary>
    Dim OptimalArcs() As Network.Arc
    Dim NoVarsI As Integer
    Dim NoVarsJ As Integer
    Dim Units As Integer
    Dim Col7 As Integer
    ''' <summary>
    ''' Sorted node values: row 1 serves the "to" variable and row 2 the "from" variable. Row 2 is
    ''' copied from row 1, so a node value gets the same index in either role.
    ''' </summary>
    Dim ItoJ(,) As Object
    ''' <summary>
    ''' Node index of the sink: arcs entering it get objective coefficient 1, its balance row is
    ''' skipped, and the reports mark its value.
    ''' </summary>
    Dim ToNode As Integer
    ''' <summary>
    ''' Node index of the source: its balance row is skipped and the reports mark its value.
    ''' </summary>
    Dim FromNode As Integer
    Dim List() As StatisticalTypes.FactorType
    Dim NoVars As Integer
    ''' <summary>
    ''' Number of arcs stored in OptimalArcs, which is also the number of LP variables.
    ''' </summary>
    Dim JCount As Integer
    ''' <summary>
    ''' Value counts per factor in slots 1 and 2; CheckData copies slot 1 into slot 2, so both roles
    ''' share one node count, which is also the number of balance rows.
    ''' </summary>
    Dim NoOfRows() As Integer
    Dim NextRow As Integer
    Dim Arcs As Integer
    ''' <summary>
    ''' Slot of the capacity variable in Variables and VarNameA, one past the factor variables.
    ''' </summary>
    Dim Col6 As Integer
    Dim NextCol As Integer
    Dim FieldTable() As PlotData.VariableInfo
    Dim WorkArray() As Object
    Dim Objective As Double
    Dim MessageTable() As String
    Dim RulerStops() As PlotData.RulerType
    Dim Section As Integer
    Dim SectionList() As PlotData.SectionListType
    Dim Counter1 As Integer
    Dim Counter2 As Integer
    Dim Status As Integer
    Dim StatusText As String
    ''' <summary>
    ''' Flow per arc, 1-based to line up with OptimalArcs.
    ''' </summary>
    Dim OptSolution() As Double
    ''' <summary>
    ''' Raw node values gathered by the first pass; only row 1 is read when sorting them into ItoJ.
    ''' </summary>
    Dim IStart(,) As Object
    ''' <summary>
    ''' Despite its name, this counts rows that passed the checks; fewer than two ends the run.
    ''' </summary>
    Dim Problems As Integer
    Dim Counter3 As Integer
    Dim Variables() As ValueModule.ValueType
    ''' <summary>
    ''' Per-row values indexed directly by variable number, which is why it is sized to the largest
    ''' VarNo.
    ''' </summary>
    Dim WorkFlow() As Object
    Dim XCapacity As Object
    Dim NextJ() As Integer
    Dim Nodes() As StatisticalTypes.FactorType
#End Region

#Region "Main Code"
    Private Sub CheckData()

        '------------------------------------------------------------------------------------
        ' This reports on the status of the data.
        ' On the first pass, check for missing values.
        ' On the second pass, calculate the statistics.
        '------------------------------------------------------------------------------------

        'Variable declarations - All variables must be declared below this line
        'Use Dim, Static, Redim, Redim Preserve etc.

        Dim I As Integer '--- loop counter
        Dim J As Integer '--- counter of X columns
        Dim N As Integer '--- number of rows
        Dim Sample() As Integer '--- stores sample ID
        Dim ConstantOn As Boolean
        Dim Col As Integer
        Dim Result As Integer
        Dim ToIndex As Integer
        Dim FromIndex As Integer

        'First pass - Check for missing values

        RichTextHelper.AppendNote(Form1.RichTextBox_Notes, StringTable2.GetText(713585))
        Problems = 0

        ' Starting sizes only; ItoJ is resized once the node count is known.
        ItoJ = New Object(0, 0) {}
        NoOfRows = New Integer(2) {}
        Units = 100
        IStart = New Object(1, Units) {}

        ' Factor variables take slots 1..NoVars and the capacity variable from Nodes(1) the next
        ' slot, so with two factors Col6 is 3; the reports rely on VarNameA(3) being the capacity
        ' label.
        Col6 = NoVars + 1
        ReDim Variables(Col6)
        For I = 1 To NoVars
            Variables(I).VarNo = List(I).Var.VarNo
            Variables(I).InternalType = Enums._InternalType.Text
        Next I
        Variables(Col6).VarNo = Nodes(1).Var.VarNo

        NoVarsI = 0

        ReDim VarNameA(Col6)
        For J = 1 To Col6
            VarNameA(J) = Trim(ExportHelpers.BuildLabel(0, 0, 0, Variables(J).VarNo))
            If NoVarsI < Variables(J).VarNo Then NoVarsI = Variables(J).VarNo
        Next J

        ReDim WorkFlow(NoVarsI)

        Problems = 0

        'Check data to ensure it is present
        For I = 1 To Arcs
            ' Every 1000th row yields to the interface and reports progress.
            If I Mod 1000 = 0 Then
                AppHelpers.Tick()
                RichTextHelper.AppendNote(Form1.RichTextBox_Notes, StringTable2.GetText(268331) & I)
            End If
            If ConditionChecker.TryAdvance(I) = True Then
                Result = 0
                ' Result stays 0 only for a usable row; such rows are counted and their factor
                ' values merged into IStart and NoOfRows.
                ExportHelpers.ApplyRowValues(I, Col6, Variables, WorkFlow, Result)
                If Result = 0 Then
                    Problems = Problems + 1
                    RankStatistics.MergeTwoFactors(NoVars, Units, List, NoOfRows, WorkFlow, IStart)
                End If
            End If
        Next I

        ' Fewer than two usable rows or two distinct nodes cannot form a network; a non-empty
        ' ErrorMessage makes Run stop.
        If Problems < 2 Then
            ErrorMessage = StringTable2.GetText(1007484)
            Exit Sub
        End If

        If (NoOfRows(1) < 2) Then
            ErrorMessage = StringTable2.GetText(1007539)
            Exit Sub
        End If

        ' Both roles index into one node list, so the "from" count is forced to equal the "to"
        ' count.
        NoOfRows(2) = NoOfRows(1)
        ReDim ItoJ(2, NoOfRows(1))

        J = 1
        ' The loop body runs once, for J = 1: only factor 1's gathered values are sorted, and the
        ' result serves both node roles.
        Do
            N = NoOfRows(1)
            ReDim Sample(N)
            If N > 0 Then
                ' Text and numeric values pass through a late-bound Strings member named by the
                ' string table; CopyBack lets a changed ByRef argument flow back into IStart
                ' before the order is computed into Sample.
                Select Case List(J).Var.DataType
                    Case ValueModule.DataKind.Ascending2, _
                    ValueModule.DataKind.Text2
                        Dim Numeric(N) As Object '--- Stores numeric values
                        For I = 1 To N
                            Dim LateArgs() As Object = {IStart(J, I)}
                            Dim CopyBack() As Boolean = {True}
                            Numeric(I) = NewLateBinding.LateGet(Nothing, GetType(Strings), StringTable2.GetText(291663), LateArgs, Nothing, Nothing, CopyBack)
                            If CopyBack(0) Then IStart(J, I) = LateArgs(0)
                        Next I
                        Col = 1
                        RankUtilities.OrderObjectValues(Col, N, Numeric, Sample, _
                                        ValueModule.DataKind.Ascending2)
                    ' Values that read as dates become OLE Automation doubles so they sort
                    ' numerically; others take the same late-bound path as text.
                    Case ValueModule.DataKind.Date2
                        Dim DateTime(N) As Object '--- numeric rep of date time
                        For I = 1 To N
                            If ExportHelpers.IsDateText(IStart(J, I)) Then
                                DateTime(I) = CDate(IStart(J, I)).ToOADate()
                            Else
                                Dim LateArgs() As Object = {IStart(J, I)}
                                Dim CopyBack() As Boolean = {True}
                                DateTime(I) = NewLateBinding.LateGet(Nothing, GetType(Strings), StringTable2.GetText(291663), LateArgs, Nothing, Nothing, CopyBack)
                                If CopyBack(0) Then IStart(J, I) = LateArgs(0)
                            End If
                        Next I
                        Col = 1
                        RankUtilities.OrderObjectValues(Col, N, DateTime, Sample, _
                                        ValueModule.DataKind.Ascending2)
                End Select

                ' Sample(I) is the IStart position of the I-th value in ascending order, so ItoJ
                ' row 1 ends up sorted.
                For I = 1 To N
                    ItoJ(1, I) = IStart(1, Sample(I))
                Next I

                StorageHelper.ApplyOrderToRow(J, N, ItoJ, List(J).Var)

                For I = 1 To N
                    ItoJ(2, I) = ItoJ(1, I)
                Next I
            End If
            J = J + 1
        Loop While J <= 1

        ' Sized so every row could become an arc; JCount counts those actually stored.
        ReDim OptimalArcs(Arcs)
        JCount = 0

        ' Second pass - Calculate statistics.  These are the main computations.
        For I = 1 To Arcs
            If I Mod 1000 = 0 Then
                RichTextHelper.AppendNote(Form1.RichTextBox_Notes, StringTable2.GetText(268331) & I)
            End If

            'Determine if row of data contains valid values.  If so, calculate
            'the statistics.
            If ConditionChecker.TryAdvance(I) = True Then
                Result = 0
                ExportHelpers.ApplyRowValues(I, Col6, Variables, WorkFlow, Result)
                If Result = 0 Then
                    ' Each endpoint value is mapped to its position in the sorted node list.
                    ' Example: nodes sorted as A, B, C give a row from B to C FromNode 2 and
                    ' ToNode 3.
                    ToIndex = RankStatistics.FindValueIndex(WorkFlow(List(1).Var.VarNo), NoOfRows(1), 1, List(1).Var.DataType, ItoJ)
                    FromIndex = RankStatistics.FindValueIndex(WorkFlow(List(2).Var.VarNo), NoOfRows(2), 2, List(2).Var.DataType, ItoJ)
                    ' ConstantOn is always False here, so every usable row becomes an arc with
                    ' zero starting flow.
                    ConstantOn = False

                    If Not ConstantOn Then
                        JCount = JCount + 1
                        With OptimalArcs(JCount)
                            .ParentRow = I
                            ' CDbl throws if the capacity value cannot be converted to a number.
                            .Capacity = CDbl(WorkFlow(Nodes(1).Var.VarNo))
                            .ToValue = WorkFlow(List(1).Var.VarNo)
                            .FromValue = WorkFlow(List(2).Var.VarNo)
                            .ToNode = ToIndex
                            .FromNode = FromIndex
                            .Flow = 0
                        End With
                    End If
                End If
            End If
        Next I
    End Sub

    ''' <summary>
    ''' Parses the variable named in the first list entry of DidNow(Col). A positive result appends
    ''' a factor at c(JCount + 1) with that variable number, Fixed 0 and the data type looked up for
    ''' it, then initialises it. JCount is ByRef, so the caller sees the new count; a zero or
    ''' negative result leaves c and JCount unchanged.
    ''' </summary>
    Private Sub CounterFunction(ByRef c() As StatisticalTypes.FactorType, ByRef Col As Integer, ByRef JCount As Integer, ByRef DidNow() As PlotData.VariableInfo)

        Dim Result As Integer
        Dim Sample1 As Integer

        Sample1 = 0
        Result = ParserHelpers.ParseVariable(Sample1, DidNow(Col).List(0))

        Select Case Result
            Case Is > 0
                JCount = JCount + 1
                c(JCount).Var.VarNo = Result
                c(JCount).Fixed = 0
                c(JCount).Var.DataType = CType(ExportHelpers.GetFieldValue(ImportSettings.VariableField.ColumnSpan, Result), ValueModule.DataKind)
                ExportHelpers.InitFactor(c(JCount))
        End Select
    End Sub

    Private Sub DataSolver()
        Dim I As Integer
        Dim J As Integer
        Dim X As Double
        Dim UpperBound As Double
        Dim LowerBound As Double
        Dim varName As String
        Dim Coeff() As Double
        Dim Values() As Double
        Dim L As Integer

        ' Rows 0..node count, columns 0..JCount; ReDim zeroes every cell.
        ReDim Adjacency(NoOfRows(1), JCount)

        ' Example: arc 1 from node 2 to node 3 with capacity 5 gives Adjacency(0,1)=5,
        ' Adjacency(2,1)=1 and Adjacency(3,1)=-1. If both ends are the same node, the +1
        ' overwrites the -1.
        For I = 1 To JCount
            With OptimalArcs(I)
                Adjacency(0, I) = .Capacity
                Adjacency(.ToNode, I) = -1
                Adjacency(.FromNode, I) = 1
            End With
        Next I

        'Create LP object
        Dim lp As New Extreme.Mathematics.Optimization.LinearProgram()
        lp.ExtremumType = Extreme.Mathematics.Optimization.ExtremumType.Maximum

        'Create variables
        For J = 1 To JCount
            ' Each arc's flow lies between 0 and its capacity, and X is 1 only for arcs entering
            ' ToNode, so the LP maximises total flow into the sink.
            LowerBound = 0
            UpperBound = Adjacency(0, J)
            X = 0
            If OptimalArcs(J).ToNode = ToNode Then X = 1
            Dim var As _
            Extreme.Mathematics.Optimization.LinearProgramVariable = lp.AddVariable(StringTable2.GetText(413408) & J.ToString, X, LowerBound, UpperBound)
        Next J

        'Create constraints
        For I = 1 To NoOfRows(1)

            ' LP variables are 0-based, so row I's columns 1..JCount are copied into
            ' Coeff(0..JCount-1).
            ReDim Coeff(JCount - 1)
            For L = 1 To JCount
                Coeff(L - 1) = Adjacency(I, L)
            Next L
            varName = StringTable2.GetText(2584) & I.ToString

            ' Source and sink get no constraint. Every other node gets outflow minus inflow <=
            ' Adjacency(I,0), which is zero, so no node passes on more than it receives.
            Select Case I
                Case ToNode 'Excluding
                Case FromNode
                Case Else
                    lp.AddLinearConstraint(varName, Extreme.Mathematics.Vector.Create(Coeff), Extreme.Mathematics.Optimization.ConstraintType.LessThanOrEqual, Adjacency(I, 0))

            End Select

        Next I

        'Solve LP
        Dim solution As Extreme.Mathematics.Vector = lp.Solve()
        ' Codes 1 to 5 each get their own message and any other code a general one; Outputs2 also
        ' tests for 4.
        Status = lp.Status

        StatusText = ""
        Select Case Status
            Case 1
                StatusText = StringTable2.GetText(1004771)
            Case 2
                StatusText = StringTable2.GetText(1004856)
            Case 3
                StatusText = StringTable2.GetText(1005006)
            Case 4
                StatusText = StringTable2.GetText(1005087)
            Case 5
                StatusText = StringTable2.GetText(1005156)
            Case Else
                StatusText = StringTable2.GetText(1005229)
        End Select

        ' Solution index L-1 belongs to arc L.
        Values = solution.ToArray()
        ReDim OptSolution(JCount)
        For L = 1 To JCount
            OptSolution(L) = Values(L - 1)
        Next L

        ' Total flow into the sink, printed by Outputs.
        Objective = lp.OptimalValue

    End Sub
    ''' <summary>
    ''' Lists only arcs with positive flow, followed by the objective value. If no arc carries flow,
    ''' it prints the headers and a fixed message instead.
    ''' </summary>
    Private Sub Outputs()
        ReportSettings.LayoutSettings.ReportStyle = 7 + NoOfRows(1)

        'Initialize reports
        Section2.FirstSectionTitle = 1

        Dim I As Integer
        Dim ChainStart As Integer
        Dim Chain As Integer
        Dim Flow As Double

        Flow = 0.0
        ChainStart = 0
        Chain = 0

        ' ChainStart = 0 means column titles are due: on the first flowing arc and again once
        ' CurrentCount reaches MaxCount. Chain counts the printed arcs.
        For I = 1 To JCount
            With OptimalArcs(I)
                If OptSolution(I) > 0 Then
                    Chain = Chain + 1
                    If ChainStart = 0 Then
                        ChainStart = 1
                        Section2.TitleRuler = RulerStops(1)
                        Call ReportPrinter.PrintReport(Section2)
                        ' The Col7 thresholds 9 and 16 move the fifth tab stop to 4.7, 5.1 or 5.5.
                        If Col7 <= 9 Then
                            Call ReportPrinter.SetTabStops(RulerStops(2), 7, 0.5, 1.3, 2.3, 3.3, 4.7, 6.2, 7, 0, 0, 0, 0, 0, 0, 0)
                        ElseIf Col7 <= 16 Then
                            Call ReportPrinter.SetTabStops(RulerStops(2), 7, 0.5, 1.3, 2.3, 3.3, 5.1, 6.2, 7, 0, 0, 0, 0, 0, 0, 0)
                        Else
                            ReportPrinter.SetTabStops(RulerStops(2), 7, 0.5, 1.3, 2.3, 3.3, 5.5, 6.2, 7, 0, 0, 0, 0, 0, 0, 0)
                        End If
                        ReportPrinter.ApplyTabsToSelection(RulerStops(2), Section2)
                        ReportPrinter.SetPosition(Section2, 1, 1)
                        ReportPrinter.WriteLabel(StringTable2.GetText(1007580), StringTable2.GetText(1007580), 0, Section2)
                        ReportPrinter.Commit(Section2)
                        Call ReportPrinter.AddSection(66, 14, Section, SectionList)
                        ReportPrinter.WriteCell("", 0, StringTable2.GetText(81901), 0, Section2)
                        ReportPrinter.WriteCell("", 0, StringTable2.GetText(1007605), 0, Section2)
                        ' With two factors, VarNameA 3, 1 and 2 are the capacity, "to" and "from"
                        ' labels.
                        ReportPrinter.WriteCell(StringTable2.GetText(884190), 0, StringTable2.GetText(1007614), 0, VarNameA(3), 0, VarNameA(1), 0, VarNameA(2), 0, Section2)
                        ReportPrinter.WriteCell(StringTable2.GetText(1007629), 0, StringTable2.GetText(1007640), 0, StringTable2.GetText(1007647), 0, StringTable2.GetText(1007668), 0, StringTable2.GetText(1007683), 0, Section2)
                        ReportPrinter.SetPosition(Section2, 0, 0)
                    End If

                    ReDim WorkArray(7)

                    Flow = Flow + OptSolution(I)
                    WorkArray(1) = .ParentRow.ToString()
                    WorkArray(2) = OptSolution(I).ToString()
                    WorkArray(3) = .Capacity.ToString()
                    WorkArray(4) = .ToValue
                    WorkArray(5) = .FromValue

                    ' Endpoints that are the sink or source get a string-table suffix appended to
                    ' their value.
                    If .ToNode = ToNode Then
                        WorkArray(4) = WorkArray(4) & StringTable2.GetText(1007698)
                    End If
                    If .FromNode = FromNode Then
                        WorkArray(5) = WorkArray(5) & StringTable2.GetText(1007717)
                    End If

                    Call ReportPrinter.WriteCell(WorkArray(1), 0, WorkArray(2), 0, WorkArray(3), 0, WorkArray(4), 0, WorkArray(5), 0, Section2)

                    If ReportSettings.LayoutSettings.CurrentCount >= ReportSettings.LayoutSettings.MaxCount Then ChainStart = 0
                End If
            End With
        Next I


        ' With no flowing arc, headers are printed with a different layout and a message replaces
        ' the objective.
        If Chain = 0 Then
            Section2.TitleRuler = RulerStops(1)
            Call ReportPrinter.PrintReport(Section2)
            Call ReportPrinter.SetTabStops(RulerStops(2), 7, 0.5, 1.3, 2.3, 3.4, 3.8, 6.2, 7, 0, 0, 0, 0, 0, 0, 0)
            Call ReportPrinter.ApplyTabsToSelection(RulerStops(2), Section2)
            Call ReportPrinter.SetPosition(Section2, 1, 1)
            Call ReportPrinter.WriteLabel(StringTable2.GetText(1007580), StringTable2.GetText(1007580), 0, Section2)
            Call ReportPrinter.Commit(Section2)
            ReportPrinter.AddSection(66, 14, Section, SectionList)
            ReportPrinter.WriteCell(StringTable2.GetText(884190), 0, VarNameA(3), 0, VarNameA(1), 0, VarNameA(2), 0, Section2)
            ReportPrinter.WriteCell(StringTable2.GetText(1007629), 0, StringTable2.GetText(1007647), 0, StringTable2.GetText(1007668), 0, StringTable2.GetText(1007683), 0, Section2)
            ReportPrinter.SetPosition(Section2, 0, 0)
            Call ReportPrinter.Commit(Section2)
            ReportPrinter.WriteCell(StringTable2.GetText(1007732), 0, Section2)
        Else
            ReportPrinter.Commit(Section2)
            ReportPrinter.WriteCell(StringTable2.GetText(505461), 0, Objective.ToString(), 0, Section2)
        End If

        'Finish off reports
        Call ReportPrinter.Commit(Section2)
        Call ReportPrinter.Commit(Section2)
    End Sub
    ''' <summary>
    ''' Lists every arc whether or not it carries flow, with headers repeated whenever CurrentCount
    ''' reaches MaxCount. The closing message depends on whether Status is 4.
    ''' </summary>
    Private Sub Outputs2()
        ' Report style is sized by arc count here, rather than by node count as in Outputs.
        ReportSettings.LayoutSettings.ReportStyle = 7 + JCount

        'Initialize reports
        Section2.FirstSectionTitle = 1

        Dim J As Integer
        Dim ChainStart As Integer

        ChainStart = 0

        For J = 1 To JCount
            If ChainStart = 0 Then
                ChainStart = 1
                Section2.TitleRuler = RulerStops(1)
                Call ReportPrinter.PrintReport(Section2)
                If Col7 <= 9 Then
                    ReportPrinter.SetTabStops(RulerStops(2), 7, 0.5, 1.3, 2.3, 3.7, 3.8, 6.2, 7, 0, 0, 0, 0, 0, 0, 0)
                ElseIf Col7 <= 16 Then
                    ReportPrinter.SetTabStops(RulerStops(2), 7, 0.5, 1.3, 2.3, 4.2, 4.8, 6.2, 7, 0, 0, 0, 0, 0, 0, 0)
                Else
                    ReportPrinter.SetTabStops(RulerStops(2), 7, 0.5, 1.3, 2.3, 5.0, 5.8, 6.2, 7, 0, 0, 0, 0, 0, 0, 0)
                End If
                ReportPrinter.ApplyTabsToSelection(RulerStops(2), Section2)
                ReportPrinter.SetPosition(Section2, 1, 1)
                ReportPrinter.WriteLabel(StringTable2.GetText(681080), StringTable2.GetText(681080), 0, Section2)
                ReportPrinter.Commit(Section2)
                Call ReportPrinter.AddSection(66, 14, Section, SectionList)
                ReportPrinter.WriteCell(StringTable2.GetText(1007640), 0, VarNameA(3), 0, VarNameA(1), 0, VarNameA(2), 0, Section2)
                ReportPrinter.WriteCell(StringTable2.GetText(1007629), 0, StringTable2.GetText(1007647), 0, StringTable2.GetText(1007668), 0, StringTable2.GetText(1007823), 0, Section2)
                ReportPrinter.SetPosition(Section2, 0, 0)
            End If

            ReDim WorkArray(7)

            With OptimalArcs(J)
                WorkArray(1) = .ParentRow.ToString()
                WorkArray(2) = .Capacity.ToString()
                WorkArray(3) = .ToValue
                WorkArray(4) = .FromValue

                If .ToNode = ToNode Then
                    WorkArray(3) = WorkArray(3) & StringTable2.GetText(1007698)
                End If
                If .FromNode = FromNode Then
                    WorkArray(4) = WorkArray(4) & StringTable2.GetText(1007717)
                End If

                ' Arcs given positive flow by the LP get a suffix on their capacity text.
                If OptSolution(J) > 0 Then
                    WorkArray(2) &= StringTable2.GetText(181313)
                End If
            End With

            Call ReportPrinter.WriteCell(WorkArray(1), 0, WorkArray(2), 0, WorkArray(3), 0, WorkArray(4), 0, Section2)

            If ReportSettings.LayoutSettings.CurrentCount >= ReportSettings.LayoutSettings.MaxCount Then
                ChainStart = 0
            End If
        Next J

        ' Status 4 selects a different closing message from every other code.
        If Status <> 4 Then
            ReportPrinter.Commit(Section2)
            ReportPrinter.WriteCell(StringTable2.GetText(1007834), 0, Section2)
        Else
            ReportPrinter.Commit(Section2)
            ReportPrinter.WriteCell(StringTable2.GetText(1007881), 0, Section2)
        End If

        'Finish off reports
        ReportPrinter.Commit(Section2)
        ReportPrinter.Commit(Section2)
    End Sub

#End Region


    ''' <summary>
    ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
    ''' the panel, from which the steps read their inputs, and runs the steps the fragments hold in
    ''' their order (reading and set-up first).
    ''' </summary>
    Friend Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
        ' Frm supplies the notes box that every step writes progress and errors to.
        FieldTable = Records
        Form1 = Frm
        ' RulerStops(1) is the title ruler and RulerStops(2) the tab ruler used by both reports.
        ReDim RulerStops(2)
        CheckData()
        ' Too few usable rows or nodes end the run with CheckData's message.
        If Len(ErrorMessage) > 0 Then
            RichTextHelper.AppendNote(Form1.RichTextBox_Notes, ErrorMessage)
            Exit Sub
        End If
        ' DataSolver reads the arcs stored by CheckData, Outputs reads OptSolution and Objective,
        ' and Outputs2 reads Status, so this order must hold.
        DataSolver()
        Outputs()
        Outputs2()
    End Sub
End Class


End Namespace
