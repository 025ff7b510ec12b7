' Finds a shortest route through a network whose arcs are rows of the panel's data, then writes
' two reports. Run drives the steps in order. CalcMain reads the rows twice: first to collect and
' rank the distinct node values, then to build one arc for each distinct directed pair, with its
' distance. SolveLinearProgram turns those arcs into a minimum-cost flow linear program and solves
' it with Extreme.Mathematics. PrintRouteReport lists the arcs the solution picks and their total,
' while PrintArcReport lists every arc and marks the picked ones. The steps share state through
' class fields, chiefly RankList, Repeats, BigMatrix, counter and Sol, so they must run in that
' order.
Imports Charting
Imports Microsoft.VisualBasic.CompilerServices

Namespace BRAVATRO
Public NotInheritable Class ShortestRouteCode

#Region "Symbols"
    ''' <summary>
    ''' Cost and constraint table for the program: row 0 holds arc distances, column 0 holds the
    ''' right-hand sides, and every other cell holds the +1, -1 or 0 incidence of a node row on an
    ''' arc column.
    ''' </summary>
    Private C As Double(,)
    ''' <summary>
    ''' Arcs kept by CalcMain, used from index 1 to counter; slot 0 stays unused.
    ''' </summary>
    Private BigMatrix As Charting.Network.Arc()
    Private ArrColName As String()
    Private M As Integer
    Private ErrorMessage As String
    Private Pan As PanelFrm
    Private Section2 As PlotData.HeType
    Private MaxNs As Integer
    Private CpFac As Integer
    Private CpWidth As Integer
    Private ResSigDig As Integer
    ''' <summary>
    ''' Ordered distinct node values. Row 1 is the sorted list and row 2 is a copy of it, so start
    ''' and end values resolve to the same node numbers, 1 to Repeats(1).
    ''' </summary>
    Private RankList(,) As Object
    ''' <summary>
    ''' Rank positions of the route's source and sink; they are compared with arc node numbers and
    ''' used as row indexes into C.
    ''' </summary>
    Private StartNode As Integer
    Private EndNode As Integer
    Private TopFac() As StatisticalTypes.FactorType
    Private IFac As Integer
    ''' <summary>
    ''' Number of arcs stored in BigMatrix, which is also the number of variables in the program.
    ''' </summary>
    Private counter As Integer
    ''' <summary>
    ''' Repeats(1) counts the distinct node values found by the first pass; Repeats(2) is set equal
    ''' to it.
    ''' </summary>
    Private Repeats() As Integer
    Private NTimes As Integer
    Private EndRes As Integer
    Private NumCols As Integer
    Private NumRows As Integer
    Private FieldTable() As PlotData.VariableInfo
    Private Notes() As Object
    Private OptimalValue As Double
    Private MessageTable() As String
    Private RulerStops() As PlotData.RulerType
    Private BCount As Integer
    Private SectionList() As PlotData.SectionListType
    Private Filled As Integer
    Private Done As Integer
    ''' <summary>
    ''' Status code from the solver; PrintArcReport picks its closing message by whether it equals
    ''' 4.
    ''' </summary>
    Private SolStatus As Integer
    Private OptimalValueString As String
    ''' <summary>
    ''' Solution value for each arc, 1-based so it lines up with BigMatrix.
    ''' </summary>
    Private Sol() As Double
    ''' <summary>
    ''' Distinct values gathered by MergeTwoFactors during the first pass; ranking reads them from
    ''' row 1.
    ''' </summary>
    Private DataLine(,) As Object
    Private PCount As Integer
    Private NumVars As Integer
    Private AllFullyQualifiedType() As ValueModule.ValueType
    Private AllMembers() As Object
    Private const1 As Object
    Private CountStore() As Integer
    Private AllFactors() As StatisticalTypes.FactorType
#End Region

#Region "Linear Programming Code"
    ''' <summary>
    ''' Reads the data twice. The first pass keeps rows that pass TryAdvance and load without error,
    ''' counts them in PCount and hands each to MergeTwoFactors, which fills DataLine and Repeats.
    ''' After checking for at least two usable rows and two distinct values, it sorts the values
    ''' into RankList. The second pass maps each usable row's two factor values to rank positions
    ''' and stores a new arc for each unseen directed pair. On failure it sets ErrorMessage and
    ''' returns before any arc is built.
    ''' </summary>
    Private Sub CalcMain()
        '1. & 2. start and end vertices
        '3. Distance

        Dim rr As Integer
        Dim I As Integer
        Dim J As Integer
        Dim L As Integer
        Dim K As Integer
        Dim M As Integer
        Dim ErrorFound As Integer
        Dim Codes() As Integer
        Dim Labels() As Object
        Dim LabelsB() As Object
        Dim FromNode As Integer
        Dim ToNode As Integer
        Dim Exist As Boolean

        'Initialise
        Call Charting.RichTextHelper.AppendNote(Pan.RichTextBox_Notes, Charting.StringTable2.GetText(713585))
        PCount = 0
        ReDim RankList(0, 0)
        ReDim Repeats(2)
        CpWidth = 100
        ReDim DataLine(1, CpWidth)
        '20080312
        NumCols = IFac + 1

        ' Columns 1 to IFac are the factor variables, read as text; the extra last column carries
        ' the distance variable from AllFactors(1). The report headings use columns 1 to 3, so
        ' with two factors column 3 is the distance.
        ReDim AllFullyQualifiedType(NumCols)
        For I = 1 To IFac
            AllFullyQualifiedType(I).VarNo = TopFac(I).Var.VarNo
            AllFullyQualifiedType(I).InternalType = Enums._InternalType.Text
        Next
        AllFullyQualifiedType(NumCols).VarNo = AllFactors(1).Var.VarNo  'Next variable

        ' MaxNs ends as the largest variable number among the columns, which sizes AllMembers so
        ' it can be indexed directly by variable number.
        MaxNs = 0
        ReDim ArrColName(NumCols)

        For J = 1 To NumCols
            ArrColName(J) = Trim(Charting.ExportHelpers.BuildLabel(0, 0, 0, AllFullyQualifiedType(J).VarNo))
            If MaxNs < AllFullyQualifiedType(J).VarNo Then MaxNs = AllFullyQualifiedType(J).VarNo
        Next
        ReDim AllMembers(MaxNs)
        PCount = 0
        For L = 1 To EndRes
            ' Every 1000th row yields to the UI through Tick and notes progress with the row
            ' number, so at 1000, 2000 and so on.
            If L Mod 1000 = 0 Then
                Call Charting.AppHelpers.Tick()
                Call Charting.RichTextHelper.AppendNote(Pan.RichTextBox_Notes, Charting.StringTable2.GetText(268331) & L)
            End If


            'Checks the satatus of the missing values and puts the data values in the right Variable
            If Charting.ConditionChecker.TryAdvance(L) = True Then
                ErrorFound = 0
                ' ApplyRowValues fills AllMembers by variable number for row L and raises
                ' ErrorFound when a value can't be used. Such rows are skipped here and again in
                ' the second pass, because both passes apply the same two checks.
                Call Charting.ExportHelpers.ApplyRowValues(L, NumCols, AllFullyQualifiedType, AllMembers, ErrorFound)

                'Storing the Variables in the Storage Array
                If ErrorFound = 0 Then
                    PCount = PCount + 1
                    Call Charting.RankStatistics.MergeTwoFactors(IFac, CpWidth, TopFac, Repeats, AllMembers, DataLine)
                End If
            End If
        Next   ' L

        ' Fewer than two usable rows, or fewer than two distinct node values, can't form a route,
        ' so the message is set and the arc list is never built.
        If PCount < 2 Then
            ErrorMessage = Charting.StringTable2.GetText(1007484)
            Exit Sub
        Else
            If Repeats(1) < 2 Then
                ErrorMessage = Charting.StringTable2.GetText(1007539)
                Exit Sub
            Else
                ' Both ends share one node list, so the second count is forced to equal the first;
                ' FindValueIndex for end values then searches the same number of entries.
                Repeats(2) = Repeats(1)
            End If
            'Force the number of values to be kept in the first column = Repeats (2)
        End If
        ReDim RankList(2, Repeats(1))
        ' Only the first list is ranked; the second row of RankList is filled below as a copy of
        ' it.
        For I = 1 To 1

            rr = Repeats(1)
            ReDim Codes(rr)
            If rr > 0 Then
                ' Text-like values are sorted through labels built by a Strings function named in
                ' the string table. Values that parse as dates sort by their OLE Automation
                ' number, so they order by time rather than as text; other values fall back to the
                ' label. OrderObjectValues writes the sorted order into Codes as indexes.
                Select Case TopFac(I).Var.DataType
                    Case Charting.ValueModule.DataKind.Ascending2, Charting.ValueModule.DataKind.Text2
                        ReDim Labels(rr)
                        For M = 1 To rr
                            Labels(M) = NewLateBinding.LateGet(Nothing, GetType(Strings), Charting.StringTable2.GetText(291663), New Object() {DataLine(I, M)}, Nothing, Nothing, Nothing)
                        Next
                        Call Charting.RankUtilities.OrderObjectValues(1, rr, Labels, Codes, Charting.ValueModule.DataKind.Ascending2)
                    Case Charting.ValueModule.DataKind.Date2
                        ReDim LabelsB(rr)
                        For M = 1 To rr
                            If Charting.ExportHelpers.IsDateText(DataLine(I, M)) = True Then
                                LabelsB(M) = CDate(DataLine(I, M)).ToOADate
                            Else
                                LabelsB(M) = NewLateBinding.LateGet(Nothing, GetType(Strings), Charting.StringTable2.GetText(291663), New Object() {DataLine(I, M)}, Nothing, Nothing, Nothing)
                            End If
                        Next
                        Call Charting.RankUtilities.OrderObjectValues(1, rr, LabelsB, Codes, Charting.ValueModule.DataKind.Ascending2)
                End Select
                ' Codes(L) is the DataLine column of the L-th smallest value. For values c, a, b,
                ' Codes is 2, 3, 1 and RankList row 1 becomes a, b, c.
                For L = 1 To rr
                    RankList(1, L) = DataLine(1, Codes(L))
                Next
                'DataLine is copied into RankList


                'Call the subroutine that puts them into the variables
                Call Charting.StorageHelper.ApplyOrderToRow(I, rr, RankList, TopFac(I).Var)


                'Setting up a dataBase copy of Ranklist
                For K = 1 To rr
                    RankList(2, K) = RankList(1, K)
                Next
            End If
        Next

        'Sets up Block Contents
        ReDim BigMatrix(EndRes)
        ' counter restarts at zero. BigMatrix is sized to EndRes because each stored arc comes
        ' from a distinct row.
        counter = 0


        For J = 1 To EndRes
            If J Mod 1000 = 0 Then
                Call Charting.RichTextHelper.AppendNote(Pan.RichTextBox_Notes, Charting.StringTable2.GetText(268331) & J)
            End If
            If Charting.ConditionChecker.TryAdvance(J) = True Then
                ErrorFound = 0
                Call Charting.ExportHelpers.ApplyRowValues(J, NumCols, AllFullyQualifiedType, AllMembers, ErrorFound)

                If ErrorFound = 0 Then
                    ' The start and end values become their 1-based positions in RankList rows 1
                    ' and 2. With RankList a, b, c, a row from b to c gives FromNode 2 and ToNode
                    ' 3.
                    FromNode = Charting.RankStatistics.FindValueIndex(AllMembers(TopFac(1).Var.VarNo), Repeats(1), 1, TopFac(1).Var.DataType, RankList)
                    ToNode = Charting.RankStatistics.FindValueIndex(AllMembers(TopFac(2).Var.VarNo), Repeats(2), 2, TopFac(2).Var.DataType, RankList)

                    'Check whether element already exists
                    Exist = False
                    ' A pair already stored in the same direction is skipped. Only the first row for
                    ' each direction of a pair is kept, with that row's distance.
                    For K = 1 To counter
                        ' The scan grows with the number of arcs stored so far; a reverse pair
                        ' (ToNode, FromNode) does not match and is stored as a separate arc.
                        If FromNode = BigMatrix(K).StartNode And ToNode = BigMatrix(K).EndNode Then
                            Exist = True
                            Exit For
                        End If
                    Next K

                    If Exist = False Then
                        counter = counter + 1
                        ' RowNumber keeps the source row for both reports, and Distance is read
                        ' from the last column's variable.
                        BigMatrix(counter).RowNumber = J
                        BigMatrix(counter).Distance = AllMembers(AllFactors(1).Var.VarNo)
                        BigMatrix(counter).StartLabel = AllMembers(TopFac(1).Var.VarNo)
                        BigMatrix(counter).EndLabel = AllMembers(TopFac(2).Var.VarNo)
                        BigMatrix(counter).StartNode = FromNode
                        BigMatrix(counter).EndNode = ToNode
                        BigMatrix(counter).Used = 0
                    End If
                End If
            End If
        Next J
    End Sub

    'Returns the Value for the second variable if it can work it out
    '20080312
    Private Sub AllSelAreText(ByRef TopF() As StatisticalTypes.FactorType, ByRef LF As Integer, ByRef CountB As Integer, ByRef RulerArray() As PlotData.VariableInfo)
        ' Looks up a variable from the first value listed for record LF. When the lookup gives a
        ' number above 0, that variable is appended as factor CountB + 1, with Fixed cleared and
        ' its data type read from the ColumnSpan field, and CountB is raised so the caller sees
        ' the new count. TopF must already have room for that slot. Nothing changes when the
        ' lookup gives 0 or less.
        Dim MyDT As Integer
        Dim TempArray() As Object
        MyDT = 0
        TempArray = RulerArray(LF).Values
        Dim varNo As Integer = Charting.ParserHelpers.ParseVariable(MyDT, TempArray(0))
        If varNo > 0 Then
            CountB = CountB + 1
            TopF(CountB).Var.VarNo = varNo
            TopF(CountB).Fixed = 0
            TopF(CountB).Var.DataType = Charting.ExportHelpers.GetFieldValue(Charting.ImportSettings.VariableField.ColumnSpan, varNo)
            Call Charting.ExportHelpers.InitFactor(TopF(CountB))
        End If

    End Sub

#End Region


#Region "End Code"
    ''' <summary>
    ''' Builds a minimum-cost flow program with one variable per arc, costed at its distance, and
    ''' one equality per node stating that outflow minus inflow equals its right-hand side: 1 at
    ''' StartNode, -1 at EndNode and 0 elsewhere. Example: arcs 1→2 cost 4, 2→3 cost 7.5 and 1→3
    ''' cost 20, with StartNode 1 and EndNode 3, give node 2 the row x1 - x2 = 0, and the minimum
    ''' picks x1 = x2 = 1, x3 = 0 for 11.5.
    ''' </summary>
    Private Sub SolveLinearProgram()
        Dim I As Integer
        Dim J As Integer
        Dim TempArray() As Double
        Dim DMaxArray As Extreme.Mathematics.Vector

        ' Row 0 and column 0 are reserved for costs and right-hand sides, so nodes and arcs start
        ' at 1; unset cells stay 0.
        ReDim C(Repeats(1), counter)

        For J = 1 To counter
            C(0, J) = BigMatrix(J).Distance
            C(BigMatrix(J).StartNode, J) = 1
            C(BigMatrix(J).EndNode, J) = -1
        Next J
        ' Every other node keeps a right-hand side of 0, so any flow entering it must also leave
        ' it.
        C(StartNode, 0) = 1
        C(EndNode, 0) = -1


        'try out the Extreme.Mathematics Routine
        Dim Newx As Extreme.Mathematics.Optimization.LinearProgram
        Newx = New Extreme.Mathematics.Optimization.LinearProgram


        'Variables
        Newx.ExtremumType = Extreme.Mathematics.Optimization.ExtremumType.Minimum

        For J = 1 To counter
            ' Variable J costs C(0, J), the arc's distance; its name is a string-table prefix plus
            ' the arc number.
            Newx.AddVariable(Charting.StringTable2.GetText(413408) & J.ToString, C(0, J))
        Next

        'Constraints
        Dim tempStr As String
        ' Arc columns 1 to counter shift to 0 to counter - 1 in the constraint vector, and C(I, 0)
        ' supplies the right-hand side.
        For I = 1 To Repeats(1)
            ReDim TempArray(counter - 1)
            For J = 1 To counter
                TempArray(J - 1) = C(I, J)
            Next J
            tempStr = Charting.StringTable2.GetText(2584) & I.ToString
            Newx.AddLinearConstraint(tempStr, Extreme.Mathematics.Vector.Create(TempArray), Extreme.Mathematics.Optimization.ConstraintType.Equal, C(I, 0))

        Next

        ' Solve returns variable values in the order they were added, so index J - 1 belongs to
        ' arc J.
        DMaxArray = Newx.Solve
        SolStatus = Newx.Status
        OptimalValueString = ""
        ' Status codes 1 to 5 each get their own message, and any other code gets a shared
        ' fallback.
        Select Case SolStatus
            Case 1
                OptimalValueString = Charting.StringTable2.GetText(1004771)
            Case 2
                OptimalValueString = Charting.StringTable2.GetText(1004856)
            Case 3
                OptimalValueString = Charting.StringTable2.GetText(1005006)
            Case 4
                OptimalValueString = Charting.StringTable2.GetText(1005087)
            Case 5
                OptimalValueString = Charting.StringTable2.GetText(1005156)
            Case Else
                OptimalValueString = Charting.StringTable2.GetText(1005229)
        End Select

        Dim SolutionArray() As Double
        SolutionArray = DMaxArray.ToArray
        ReDim Sol(counter)
        For J = 1 To counter
            Sol(J) = SolutionArray(J - 1)
        Next J

        OptimalValue = Newx.OptimalValue
    End Sub
    ''' <summary>
    ''' Prints only the arcs the solution uses. The header block (title, tab stops, section and
    ''' column titles) is written before the first chosen arc and again after a page fills. Each row
    ''' shows the source row, the distance and the start and end labels, with a suffix on a label
    ''' where the arc leaves StartNode or enters EndNode. The report ends with a total line, or with
    ''' a notice after an empty header when no arc was chosen.
    ''' </summary>
    Private Sub PrintRouteReport()
        'Setting the minimum number of elements in the table
        'Setting Title of the report
        'Setting Titles of each column
        'Setting the first paper to TRUE
        Charting.ReportSettings.LayoutSettings.ReportStyle = 7 + Repeats(1)
        Section2.FirstSectionTitle = 1
        'Setup for Text
        Dim I As Integer
        Dim Total As Double = 0
        Dim Two As Integer = 0
        Dim KinK As Integer = 0
        ' Math.Round uses banker's rounding, so 0.5 gives 0 and 1.5 gives 2; neither counts as
        ' chosen, while 0.9999 does.
        For I = 1 To counter
            ' Only legs whose solution value rounds to 1 count as chosen. Total adds their
            ' distances, so legs of 4 and 7.5 print 11.5.
            If Math.Round(Sol(I)) = 1 Then
                KinK = KinK + 1
                If Two = 0 Then
                    Two = 1
                    'Setup Matrix
                    Section2.TitleRuler = RulerStops(1)
                    Call Charting.ReportPrinter.PrintReport(Section2)
                    'Determine the width of the left hand column
                    If ResSigDig <= 9 Then
                        'Sig Digits column should be 0.5
                        Call Charting.ReportPrinter.SetTabStops(RulerStops(2), 7, 0.5, 1.3, 2.3, 3.4, 3.8, 6.2, 7, 0, 0, 0, 0, 0, 0, 0)
                    ElseIf ResSigDig <= 16 Then
                        ' Only the fourth and fifth tab stops move with ResSigDig: 3.4 and 3.8 up
                        ' to 9, 3.9 and 4.8 from 10 to 16, and 5 and 5.8 beyond that.
                        Call Charting.ReportPrinter.SetTabStops(RulerStops(2), 7, 0.5, 1.3, 2.3, 3.9, 4.8, 6.2, 7, 0, 0, 0, 0, 0, 0, 0)
                    Else
                        Call Charting.ReportPrinter.SetTabStops(RulerStops(2), 7, 0.5, 1.3, 2.3, 5, 5.8, 6.2, 7, 0, 0, 0, 0, 0, 0, 0)
                    End If
                    Call Charting.ReportPrinter.ApplyTabsToSelection(RulerStops(2), Section2)

                    Call Charting.ReportPrinter.SetPosition(Section2, 1, 1)
                    'Name Section 1
                    Call Charting.ReportPrinter.WriteLabel(Charting.StringTable2.GetText(1199192), Charting.StringTable2.GetText(1199192), 0, Section2)
                    Call Charting.ReportPrinter.Commit(Section2)

                    Call Charting.ReportPrinter.AddSection(66, 14, BCount, SectionList)

                    'Titles of the first 6 columns
                    Call Charting.ReportPrinter.WriteCell(Charting.StringTable2.GetText(884190), 0, ArrColName(3), 0, ArrColName(1), 0, ArrColName(2), 0, Section2)
                    Call Charting.ReportPrinter.WriteCell(Charting.StringTable2.GetText(1007629), 0, Charting.StringTable2.GetText(1024102), 0, Charting.StringTable2.GetText(1007668), 0, Charting.StringTable2.GetText(1007683), 0, Section2)
                    Call Charting.ReportPrinter.SetPosition(Section2, 0, 0)
                End If
                ' Notes is rebuilt for each row, and only slots 1 to 4 are written.
                ReDim Notes(7)
                Total = Total + BigMatrix(I).Distance 'Distance

                Notes(1) = BigMatrix(I).RowNumber.ToString
                Notes(2) = BigMatrix(I).Distance.ToString
                Notes(3) = BigMatrix(I).StartLabel
                Notes(4) = BigMatrix(I).EndLabel
                ' The suffixes mark legs touching the route's ends; an arc straight from StartNode
                ' to EndNode gets both.
                If BigMatrix(I).StartNode = StartNode Then
                    Notes(3) = Notes(3) & Charting.StringTable2.GetText(1199219)
                End If
                If BigMatrix(I).EndNode = EndNode Then
                    Notes(4) = Notes(4) & Charting.StringTable2.GetText(1199236)
                End If
                Call Charting.ReportPrinter.WriteCell(Notes(1), 0, Notes(2), 0, Notes(3), 0, Notes(4), 0, Section2)
                ' Once the page count reaches its limit, clearing Two makes the next chosen arc
                ' reprint the header block.
                If Charting.ReportSettings.LayoutSettings.CurrentCount >= Charting.ReportSettings.LayoutSettings.MaxCount Then
                    Two = 0
                End If
            End If
        Next I
        ' With no chosen arc the header is still printed, using the narrowest tab layout whatever
        ' ResSigDig is, followed by a notice in place of the total.
        If KinK = 0 Then
            Section2.TitleRuler = RulerStops(1)
            Call Charting.ReportPrinter.PrintReport(Section2)
            Call Charting.ReportPrinter.SetTabStops(RulerStops(2), 7, 0.5, 1.3, 2.3, 3.4, 3.8, 6.2, 7, 0, 0, 0, 0, 0, 0, 0)
            Call Charting.ReportPrinter.ApplyTabsToSelection(RulerStops(2), Section2)

            Call Charting.ReportPrinter.SetPosition(Section2, 1, 1)

            'Name Section 1
            Call Charting.ReportPrinter.WriteLabel(Charting.StringTable2.GetText(1199192), Charting.StringTable2.GetText(1199192), 0, Section2)
            Call Charting.ReportPrinter.Commit(Section2)

            Call Charting.ReportPrinter.AddSection(66, 14, BCount, SectionList)

            'Titles of the first 6 columns
            Call Charting.ReportPrinter.WriteCell(Charting.StringTable2.GetText(884190), 0, ArrColName(3), 0, ArrColName(1), 0, ArrColName(2), 0, Section2)
            Call Charting.ReportPrinter.WriteCell(Charting.StringTable2.GetText(1007629), 0, Charting.StringTable2.GetText(1024102), 0, Charting.StringTable2.GetText(1007668), 0, Charting.StringTable2.GetText(1007683), 0, Section2)
            Call Charting.ReportPrinter.SetPosition(Section2, 0, 0)

            Call Charting.ReportPrinter.Commit(Section2)
            Call Charting.ReportPrinter.WriteCell(Charting.StringTable2.GetText(1199249), 0, Section2)
        Else

            Call Charting.ReportPrinter.Commit(Section2)
            Call Charting.ReportPrinter.WriteCell(Charting.StringTable2.GetText(505461), 0, Total.ToString, 0, Section2)
        End If

        Call Charting.ReportPrinter.Commit(Section2)
        Call Charting.ReportPrinter.Commit(Section2)
    End Sub
    ''' <summary>
    ''' Lists every stored arc in BigMatrix order, using the same header and page-break scheme as
    ''' the route report but its own title and heading texts. Chosen arcs get a marker appended to
    ''' their distance, and the closing line depends on whether SolStatus equals 4.
    ''' </summary>
    Private Sub PrintArcReport()
        'Setting the minimum number of elements in the table
        'Setting Title of the report
        'Setting Titles of each column
        'Setting the first paper to TRUE
        Charting.ReportSettings.LayoutSettings.ReportStyle = 7 + counter
        ' ReportStyle grows with the arc count here, where the route report grows it with the node
        ' count.
        Section2.FirstSectionTitle = 1
        'Setup for Text
        Dim I As Integer
        Dim Two As Integer = 0
        For I = 1 To counter
            If Two = 0 Then
                Two = 1
                'Setup Matrix
                Section2.TitleRuler = RulerStops(1)
                Call Charting.ReportPrinter.PrintReport(Section2)
                'Determine the width of the left hand column
                If ResSigDig <= 9 Then
                    'Sig Digits column should be 0.5
                    Call Charting.ReportPrinter.SetTabStops(RulerStops(2), 7, 0.5, 1.3, 2.3, 3.4, 3.8, 6.2, 7, 0, 0, 0, 0, 0, 0, 0)
                ElseIf ResSigDig <= 16 Then
                    Call Charting.ReportPrinter.SetTabStops(RulerStops(2), 7, 0.5, 1.3, 2.3, 3.9, 4.8, 6.2, 7, 0, 0, 0, 0, 0, 0, 0)
                Else
                    Call Charting.ReportPrinter.SetTabStops(RulerStops(2), 7, 0.5, 1.3, 2.3, 5, 5.8, 6.2, 7, 0, 0, 0, 0, 0, 0, 0)
                End If
                Call Charting.ReportPrinter.ApplyTabsToSelection(RulerStops(2), Section2)

                Call Charting.ReportPrinter.SetPosition(Section2, 1, 1)
                'Name Section 1
                Call Charting.ReportPrinter.WriteLabel(Charting.StringTable2.GetText(681080), Charting.StringTable2.GetText(681080), 0, Section2)
                Call Charting.ReportPrinter.Commit(Section2)

                Call Charting.ReportPrinter.AddSection(66, 14, BCount, SectionList)

                'Titles of the first 6 columns
                Call Charting.ReportPrinter.WriteCell(Charting.StringTable2.GetText(1007640), 0, ArrColName(3), 0, ArrColName(1), 0, ArrColName(2), 0, Section2)
                Call Charting.ReportPrinter.WriteCell(Charting.StringTable2.GetText(1007629), 0, Charting.StringTable2.GetText(1024102), 0, Charting.StringTable2.GetText(1007668), 0, Charting.StringTable2.GetText(1007823), 0, Section2)
                Call Charting.ReportPrinter.SetPosition(Section2, 0, 0)
            End If

            ReDim Notes(7)
            Notes(1) = BigMatrix(I).RowNumber.ToString
            Notes(2) = BigMatrix(I).Distance.ToString
            Notes(3) = BigMatrix(I).StartLabel
            Notes(4) = BigMatrix(I).EndLabel
            If BigMatrix(I).StartNode = StartNode Then
                Notes(3) = Notes(3) & Charting.StringTable2.GetText(1199219)
            End If
            If BigMatrix(I).EndNode = EndNode Then
                Notes(4) = Notes(4) & Charting.StringTable2.GetText(1199236)
            End If
            ' Chosen arcs are marked the same way the route report selects them, by a solution
            ' value that rounds to 1.
            If Math.Round(Sol(I)) = 1 Then
                Notes(2) = Notes(2) & Charting.StringTable2.GetText(181313)
            End If
            Call Charting.ReportPrinter.WriteCell(Notes(1), 0, Notes(2), 0, Notes(3), 0, Notes(4), 0, Section2)
            If Charting.ReportSettings.LayoutSettings.CurrentCount >= Charting.ReportSettings.LayoutSettings.MaxCount Then
                Two = 0
            End If
        Next I
        ' The closing message follows the solver status alone, not whether any arc was marked.
        If SolStatus <> 4 Then
            Call Charting.ReportPrinter.Commit(Section2)
            Call Charting.ReportPrinter.WriteCell(Charting.StringTable2.GetText(1007834), 0, Section2)

        Else

            Call Charting.ReportPrinter.Commit(Section2)
            Call Charting.ReportPrinter.WriteCell(Charting.StringTable2.GetText(1199340), 0, Section2)
        End If
        Call Charting.ReportPrinter.Commit(Section2)
        Call Charting.ReportPrinter.Commit(Section2)
    End Sub
#End Region

    ''' <summary>
    ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
    ''' the panel, from which the steps read their inputs, and runs the steps the fragments hold in
    ''' their order (reading and set-up first).
    ''' </summary>
    Friend Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
        FieldTable = Records
        Pan = Frm
        ' RulerStops needs indexes 1 and 2 for the title ruler and the tab-stop ruler used by both
        ' reports.
        ReDim RulerStops(2)
        ' CalcMain fills the RankList, Repeats, BigMatrix and counter fields that the solver
        ' reads, and the reports then read Sol, so these calls can't be reordered.
        CalcMain()
        ' Too few usable rows or nodes end the run with CalcMain's message.
        If Len(ErrorMessage) > 0 Then
            ' Len of an unset string is 0, so only a message set by CalcMain stops the run here.
            Charting.RichTextHelper.AppendNote(Pan.RichTextBox_Notes, ErrorMessage)
            Exit Sub
        End If
        SolveLinearProgram()
        PrintRouteReport()
        PrintArcReport()
    End Sub
End Class
End Namespace
