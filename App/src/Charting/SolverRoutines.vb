' Pools and ranks paired column data, solves a minimum-cost flow problem built from a distance
' matrix, and accumulates means and cross-products of deviations. SolveNetworkFlow turns a
' row-by-column distance matrix into a bipartite network and fills a shared FlowState. It then
' calls BuildAdjacencyLists and RunOptimization; RunOptimization may call ApplyCostScaling first
' and later calls PivotForward or PivotBackward. These solver routines all read and write the same
' FlowState arrays, so the supplies, flows, reduced costs and linked chains one routine leaves are
' the next routine's input. Nodes, arcs, rows and variables are indexed from 1, and a 0 link ends
' a chain.
Namespace Charting
Module SolverRoutines
    ''' <summary>
    ''' Ranks each column over both row sets together. For each column 1..columnCount, the values of
    ''' firstSet and secondSet are pooled, ordered and ranked, and the ranks go into firstRanks and
    ''' secondRanks at the same row positions. Ranks run from 1 to firstCount + secondCount, so a
    ''' row's rank depends on rows from both sets. Each row's predictedSums must hold at least
    ''' columnCount + 1 entries, and the rank arrays need at least as many rows as their value sets.
    ''' </summary>
    Public Sub ComputeRankScores(ByRef firstSet() As FlowTypes.Column2, ByRef secondSet() As FlowTypes.Column2, ByRef firstRanks() As FlowTypes.Column2, ByRef secondRanks() As FlowTypes.Column2, ByRef firstCount As Integer, ByRef secondCount As Integer, ByRef columnCount As Integer)
        'Replaces each value with its rank within its column.
        'Tied values get the average of their ranks.
        Dim total As Integer = firstCount + secondCount
        Dim order() As Integer
        Dim rankSum As Integer
        Dim ranks() As Double
        Dim values() As Double
        Dim previous As Double
        Dim tieCount As Integer
        Dim runStart As Integer
        Dim runEnd As Integer
        Dim t As Integer

        ' Sizing the buffers to total makes index total valid, and index 0 is never used. The
        ' buffers serve every column because each column overwrites positions 1..total before
        ' reading them.
        ReDim ranks(total)
        ReDim values(total)
        ReDim order(total)

        For col As Integer = 1 To columnCount
            'Copy column to be ordered
            For row As Integer = 1 To firstCount
                ' First-set values fill pooled positions 1..firstCount.
                values(row) = firstSet(row).predictedSums(col)
            Next row
            For row As Integer = 1 To secondCount
                ' Second-set values follow the first set, so both sets are ranked against each
                ' other.
                values(firstCount + row) = secondSet(row).predictedSums(col)
            Next row

            'Order the column now
            Call RankUtilities.SortIndices2(total, values, order)

            'Now we handle any ties
            previous = 0
            runStart = 1
            ' Walks the ordering run by run. runStart is the first position not yet ranked. When
            ' pos lies inside a run that is already ranked, the inner loop stops at once at
            ' runStart, because that position begins the next, different run. tieCount stays 0 and
            ' nothing is assigned, so each run is ranked once, when pos reaches its first member.
            For pos As Integer = 1 To total
                tieCount = 0
                rankSum = 0
                For runEnd = runStart To total
                    ' Exit For leaves runEnd on the first position of the next run. If the run
                    ' reaches the end, the For loop leaves runEnd at total + 1. Either way, runEnd
                    ' - 1 is the run's last position.
                    If values(order(runEnd)) <> values(order(pos)) Then Exit For
                    tieCount += 1
                    rankSum += runEnd
                Next runEnd
                For t = runStart To runEnd - 1
                    ' Each member of a run gets the mean of the positions the run covers. Example:
                    ' the ordered values 3, 5, 5, 8 have a run at positions 2 and 3, so rankSum is
                    ' 5, tieCount is 2, and both 5s get 2.5. rankSum is an Integer, but / returns
                    ' a Double, so half ranks are kept.
                    ranks(order(t)) = rankSum / tieCount
                Next t
                runStart = runEnd
            Next pos

            'Copy ranks back into matrix
            For row As Integer = 1 To firstCount
                ' Splits the pooled ranks back into two parts: positions 1..firstCount go to
                ' firstRanks and the rest go to secondRanks, reversing the layout used when
                ' copying in.
                firstRanks(row).predictedSums(col) = ranks(row)
            Next row

            For row As Integer = 1 To secondCount
                secondRanks(row).predictedSums(col) = ranks(firstCount + row)
            Next row
        Next col
    End Sub

    ''' <summary>
    ''' Builds and solves a flow network from a rowCount by colCount distance matrix. Nodes
    ''' 1..rowCount are rows and rowCount+1..rowCount+colCount are columns; two extra nodes follow,
    ''' called A (rowCount+colCount+1) and B (rowCount+colCount+2) here. Each observed distance
    ''' gives a capacity-1 arc from row to column, costed by the scaled distance. Every row and
    ''' column also has a zero-cost arc to A, and every column has a capacity-1 arc to B. Results
    ''' stay in state, and failed only reports whether an exception was thrown.
    ''' </summary>
    Public Sub SolveNetworkFlow(ByRef distances(,) As Double, ByRef rowCount As Integer, ByRef colCount As Integer, ByRef clusterSize As Integer, ByRef maxDistance As Double, ByRef mode As Integer, ByRef scalingMode As Integer, ByRef state As FlowTypes.FlowState, ByRef panel As BRAVATRO.PanelFrm, ByRef failed As Boolean)

        Dim arcIndex As Integer, costLimit As Integer
        Dim remainFraction As Double
        Dim costFlag As Integer, capFlag As Integer, costFlag2 As Integer
        Dim col As Integer, row As Integer
        Dim maxInt As Integer, capOffset As Integer, sourceCap As Integer, superCap As Integer
        Dim cellCount As Integer, nodeTotal As Integer
        Dim fraction As Double, scale As Double, tolerance As Double, tolScaled As Double
        Dim arcTotal As Integer

        Try

            ' Later notes in this routine use StatusText as their prefix; RunOptimization replaces
            ' it with its own text.
            state.StatusText = StringTable2.GetText(883442)

            RichTextHelper.AppendNote(panel.RichTextBox_Notes, state.StatusText & StringTable2.GetText(883529))
            AppHelpers.Tick()

            'Initialization
            cellCount = rowCount * colCount
            ' tolerance times the node total gives tolScaled, the denominator of the second bound
            ' on scale below.
            tolerance = 0.001
            nodeTotal = colCount + rowCount
            tolScaled = tolerance * nodeTotal
            maxInt = Integer.MaxValue
            ' Turns distances into integer costs. With a positive maxDistance, the largest
            ' distance maps to about Integer.MaxValue / 64 (roughly 33.5 million), far below the
            ' LargeValue (MaxValue / 4) that costs are compared with later. A nonpositive
            ' maxDistance leaves scale at 1.7E+308, so the next bound decides the value alone.
            If maxDistance > 0.0 Then
                scale = (maxInt / 64.0 - 2) / maxDistance
            Else
                scale = Math.Abs(-1.7E+308)
            End If
            ' Combines scale with the bound (nodeTotal - 2) / tolScaled through MinReal. For 2
            ' rows and 10 columns that bound is 10 / 0.012 ≈ 833.3; at that scale a distance of
            ' 0.5 costs Int(416.7) + 1 = 417.
            scale = MathHelper.MinReal(scale, (colCount + rowCount - 2) / tolScaled)
            ' arcTotal counts one arc per matrix cell, plus rowCount + colCount arcs into A and
            ' colCount arcs into B. It has the same value as state.ArcCount set below.
            arcTotal = cellCount + rowCount + (2 * colCount)
            ' Mode 0: each row gets supply -clusterSize and zero capacity into A, so all its units
            ' must leave through separate capacity-1 column arcs. fraction is the share of columns
            ' left unassigned. Example: 2 rows, 10 columns and clusterSize 3 give fraction (10 -
            ' 6) / 10 = 0.4.
            If mode = 0 Then
                sourceCap = clusterSize
                capOffset = clusterSize
                superCap = 1
                fraction = (colCount - clusterSize * rowCount) / colCount
            Else
                ' Other modes: each row gets supply -colCount and capacity colCount - 1 into A.
                ' With fraction 0, B must take colCount units, and its only entering arcs are the
                ' colCount capacity-1 column arcs, so each column sends exactly one unit to B.
                sourceCap = colCount
                capOffset = 1
                superCap = 1
                fraction = 0.0
            End If
            ' remainFraction * colCount is the amount B must receive: 0.6 × 10 = 6 in the mode-0
            ' example, and colCount in other modes.
            remainFraction = 1.0 - fraction

            ' The node count includes the two extra nodes A and B after the rows and columns.
            state.NodeCount = colCount + rowCount + 2
            state.ArcCount = cellCount + rowCount + (2 * colCount)
            state.ScalingMode = scalingMode
            ' LargeValue is 536870911 and stands for "unbounded" in capacity, cost and step
            ' comparisons throughout the solver. Two such values still add up to less than
            ' Integer.MaxValue.
            state.LargeValue = CInt(Int(maxInt / 4))
            state.Feasible = 1
            state.IterationLimit = 10000
            state.PivotLimit = 10000000
            ' Each array is sized by the count it is indexed by: node arrays by NodeCount, arc
            ' arrays by ArcCount.
            state.StartNodeSize = state.ArcCount
            state.EndNodeSize = state.ArcCount
            state.CostSize = state.ArcCount
            state.CapacitySize = state.ArcCount
            state.SupplySize = state.NodeCount
            state.PredictedSumsSize = state.ArcCount
            state.FirstBalancedOutSize = state.NodeCount
            state.NextBalancedOutSize = state.ArcCount
            state.FirstBalancedInSize = state.NodeCount
            state.NextBalancedInSize = state.ArcCount
            state.ScannedSize = state.NodeCount
            state.MarkedSize = state.NodeCount
            state.ReducedCostSize = state.ArcCount
            state.OriginalCapacitySize = state.ArcCount
            state.FirstOutSize = state.NodeCount
            state.NextOutSize = state.ArcCount
            state.FirstInSize = state.NodeCount
            state.NextInSize = state.ArcCount
            state.NodeLabelSize = state.NodeCount
            state.PredArcSize = state.NodeCount
            state.QueueNextSize = state.NodeCount
            state.SaveListSize = state.ArcCount
            state.BestArcSize = state.NodeCount
            state.SecondBestValueSize = state.NodeCount
            state.SecondBestArcSize = state.NodeCount
            state.OutDeltaSize = state.NodeCount
            state.InDeltaSize = state.NodeCount
            state.LastInSize = state.NodeCount
            state.LastOutSize = state.NodeCount

            ' ReDim without Preserve gives fresh zero-filled arrays, so nothing from an earlier
            ' solve on the same state survives. ReDim x(n) allows indexes 0..n, and the solver
            ' uses 1..n.
            ReDim state.StartNode(state.StartNodeSize)
            ReDim state.EndNode(state.EndNodeSize)
            ReDim state.Cost(state.CostSize)
            ReDim state.Capacity(state.CapacitySize)
            ReDim state.Supply(state.SupplySize)
            ReDim state.predictedSums(state.PredictedSumsSize)
            ReDim state.FirstBalancedOut(state.FirstBalancedOutSize)
            ReDim state.NextBalancedOut(state.NextBalancedOutSize)
            ReDim state.FirstBalancedIn(state.FirstBalancedInSize)
            ReDim state.NextBalancedIn(state.NextBalancedInSize)
            ReDim state.Scanned(state.ScannedSize)
            ReDim state.Marked(state.MarkedSize)
            ReDim state.ReducedCost(state.ReducedCostSize)
            ReDim state.OriginalCapacity(state.OriginalCapacitySize)
            ReDim state.FirstOut(state.FirstOutSize)
            ReDim state.NextOut(state.NextOutSize)
            ReDim state.FirstIn(state.FirstInSize)
            ReDim state.NextIn(state.NextInSize)
            ReDim state.NodeLabel(state.NodeLabelSize)
            ReDim state.PredArc(state.PredArcSize)
            ReDim state.QueueNext(state.QueueNextSize)
            ReDim state.SaveList(state.SaveListSize)
            ReDim state.BestArc(state.BestArcSize)
            ReDim state.SecondBestValue(state.SecondBestValueSize)
            ReDim state.SecondBestArc(state.SecondBestArcSize)
            ReDim state.OutDelta(state.OutDeltaSize)
            ReDim state.InDelta(state.InDeltaSize)
            ReDim state.LastIn(state.LastInSize)
            ReDim state.LastOut(state.LastOutSize)

            'One arc for each observed distance
            arcIndex = 0
            ' Arcs are numbered column by column. A cell holding -1.7E+308, the missing-value
            ' marker also tested in ComputeCovariance, gets no arc, so arcIndex ends as the number
            ' of observed cells.
            For col = 1 To colCount
                For row = 1 To rowCount
                    If distances(row, col) <> -1.7E+308 Then
                        arcIndex = arcIndex + 1
                        ' Int rounds toward negative infinity before 1 is added, so any distance
                        ' in [0, 1/scale) costs 1, and nonnegative distances never cost less than
                        ' 1.
                        state.Cost(arcIndex) = CInt(Int(distances(row, col) * scale) + 1)
                        state.StartNode(arcIndex) = row
                        state.EndNode(arcIndex) = rowCount + col
                        state.Capacity(arcIndex) = 1
                    End If
                Next row
            Next col

            ' Every arc after the observed ones, up to arcTotal, costs 0.
            For col = arcIndex + 1 To arcTotal
                state.Cost(col) = 0
            Next col

            ' Arcs arcIndex+1 .. arcIndex+rowCount+colCount run from each row node and each column
            ' node to A; the next two loops set their capacities.
            For col = 1 To rowCount + colCount
                state.StartNode(arcIndex + col) = col
                state.EndNode(arcIndex + col) = rowCount + colCount + 1
            Next col

            ' The arcs after those run from each column node to B with capacity 1, so B can
            ' receive at most colCount units.
            For col = 1 To colCount
                state.StartNode(arcIndex + rowCount + colCount + col) = rowCount + col
                state.EndNode(arcIndex + rowCount + colCount + col) = rowCount + colCount + 2
                state.Capacity(arcIndex + rowCount + colCount + col) = 1
                ' superCap is 1 in both modes, so every column-to-A arc gets capacity 0.
                state.Capacity(arcIndex + rowCount + col) = superCap - 1
            Next col

            'Source and sink
            For col = 1 To rowCount
                ' Row supplies are negative. Here a negative Supply is flow a node still has to
                ' send out: putting one unit on an arc raises the tail's Supply by 1 and lowers
                ' the head's by 1. Row-to-A capacity is 0 in mode 0 and colCount - 1 otherwise.
                state.Supply(col) = -sourceCap
                state.Capacity(arcIndex + col) = sourceCap - capOffset
            Next col
            For col = rowCount + 1 To rowCount + colCount
                state.Supply(col) = 0
            Next col
            ' Supplies add up to zero. Rows give -sourceCap*rowCount, A gets sourceCap*rowCount -
            ' R and B gets R, where R is RoundInt of remainFraction * colCount. In the mode-0
            ' example R is 6 and A gets 0; in other modes A gets colCount*(rowCount - 1).
            state.Supply(rowCount + colCount + 1) = sourceCap * rowCount - MathHelper.RoundInt(remainFraction * colCount)
            state.Supply(rowCount + colCount + 2) = MathHelper.RoundInt(remainFraction * colCount)

            ' costLimit is a tenth of LargeValue, which CInt rounds to 53687091.
            costLimit = CInt(state.LargeValue / 10)

            costFlag = 0
            capFlag = 0
            costFlag2 = 0
            For col = 1 To state.ArcCount
                If Math.Abs(state.Cost(col)) > state.LargeValue Then costFlag = 1
                If state.Capacity(col) > state.LargeValue Then capFlag = 1
                If Math.Abs(state.Cost(col)) > costLimit Then costFlag2 = 1
            Next col

            RichTextHelper.AppendNote(panel.RichTextBox_Notes, state.StatusText & StringTable2.GetText(883572))
            AppHelpers.Tick()

            ' RunOptimization reaches arcs only through the FirstOut/NextOut and FirstIn/NextIn
            ' chains, so these chains must exist before it runs.
            Call BuildAdjacencyLists(state)

            For col = 1 To state.ArcCount
                ' Reduced costs start equal to the costs, as if every node price were zero.
                state.ReducedCost(col) = state.Cost(col)
            Next col
            ' WarmStart 0 makes RunOptimization run its full initialization instead of reusing
            ' balanced chains.
            state.WarmStart = 0

            For col = 1 To state.ArcCount
                ' Keeps the capacities from before RunOptimization, whose first phase lowers
                ' capacities and later stores leftover room in Capacity.
                state.OriginalCapacity(col) = state.Capacity(col)
            Next col

            Call RunOptimization(state, panel)

            ' Reached whether or not RunOptimization found the problem infeasible. Callers learn
            ' that from state.Feasible, which starts at 1 and is set to 0 on infeasibility.
            failed = False

        Catch ex As Exception
            ' Any exception ends up here, for example an index outside an array or an Integer
            ' overflow, which VB checks by default. state may be only partly filled.
            failed = True
        End Try

    End Sub

    ''' <summary>
    ''' Builds forward-star chains. For each node, FirstOut/NextOut link its leaving arcs and
    ''' FirstIn/NextIn its entering arcs. Arcs are appended at the tail, tracked by LastOut and
    ''' LastIn, so each chain lists arcs in increasing index order. A 0 link ends a chain, which
    ''' works because arcs are numbered from 1.
    ''' </summary>
    Public Sub BuildAdjacencyLists(ByRef state As FlowTypes.FlowState)

        Dim arc As Integer
        Dim tail As Integer, head As Integer

        'Resets the head and last pointer arrays
        For arc = 1 To state.NodeCount
            ' Clearing the heads and tails lets the chains be rebuilt on a state that already had
            ' them.
            state.FirstIn(arc) = 0
            state.FirstOut(arc) = 0
            state.LastIn(arc) = 0
            state.LastOut(arc) = 0
        Next arc

        'Forms head and last lists of all nodes
        For arc = 1 To state.ArcCount
            ' An arc's link is cleared before it is appended, so the arc ends its chain until a
            ' later arc is attached after it.
            state.NextIn(arc) = 0
            state.NextOut(arc) = 0
            tail = state.StartNode(arc)
            head = state.EndNode(arc)
            ' A nonzero head means the chain already exists, so the arc is linked after the
            ' current last arc; otherwise the arc becomes the head.
            If state.FirstOut(tail) <> 0 Then
                state.NextOut(state.LastOut(tail)) = arc
            Else
                state.FirstOut(tail) = arc
            End If

            state.LastOut(tail) = arc
            If state.FirstIn(head) <> 0 Then
                state.NextIn(state.LastIn(head)) = arc
            Else
                state.FirstIn(head) = arc
            End If

            state.LastIn(head) = arc
        Next arc

    End Sub

    ''' <summary>
    ''' Solves the flow problem by dual ascent on reduced costs. For each arc, predictedSums holds
    ''' the flow and Capacity the room left. The initialization and single-node steps keep a sign
    ''' rule: an arc with negative reduced cost is full (Capacity 0), one with positive reduced cost
    ''' is empty, and zero-cost ("balanced") arcs may carry any split. Nodes with nonzero Supply are
    ''' visited round-robin; each one settles through balanced arcs and shifts its price when those
    ''' run out, or grows a tree and pivots. The Return statements keep Feasible; every other exit
    ''' sets it to 0.
    ''' </summary>
    Public Sub RunOptimization(ByRef state As FlowTypes.FlowState, ByRef panel As BRAVATRO.PanelFrm)

        state.StatusText = StringTable2.GetText(883623)

        Dim arc, targetNode, excessIn, excessOut, supply, delta, capSum, treeSupply, priceStep, augAmount As Integer
        Dim pivotStatus, scanNode, pathNode, startSupply, k, lastNode, maxCap, revArc, saveCount, listCount As Integer
        Dim treeSize, currentNode, otherNode, nodeSupply, treePos, passCount, lastPassNodes, passNodes, sweepCount, nextArc As Integer
        Dim nextDelta, nextNode, sweep, listChanged, isSource, prevNode, prevArc, improved, newCost, inSum As Integer
        Dim outSum, augmentFlag, arcCap, work, work2, removedArc, smallLimit, cost, treeLimit As Integer

        RichTextHelper.AppendNote(panel.RichTextBox_Notes, state.StatusText)
        AppHelpers.Tick()

        ' Initialization runs only on a cold start; SolveNetworkFlow sets WarmStart to 0 before
        ' calling here.
        If state.WarmStart = 0 Then
            For currentNode = 1 To state.NodeCount
                If currentNode Mod 100 = 0 Then
                    RichTextHelper.AppendNote(panel.RichTextBox_Notes, state.StatusText & StringTable2.GetText(883732) & currentNode)
                    AppHelpers.Tick()
                End If
                ' OutDelta starts at Supply and InDelta at -Supply. The sweeps below add
                ' balanced-arc capacities to them, and a node's price is moved in one direction
                ' only while the matching value is nonpositive.
                nodeSupply = state.Supply(currentNode)
                state.OutDelta(currentNode) = nodeSupply
                state.InDelta(currentNode) = -nodeSupply
                maxCap = 0
                outSum = 0
                arc = state.FirstOut(currentNode)
                Do While arc > 0
                    ' Continue For jumps to the next node, so a node whose leaving capacities
                    ' would add up past LargeValue gets no capacity tightening at all.
                    If outSum > state.LargeValue - state.Capacity(arc) Then Continue For
                    outSum = outSum + state.Capacity(arc)
                    arc = state.NextOut(arc)
                Loop
                ' excessOut is leaving capacity plus Supply, the most the node can pass on beyond
                ' what it must send. Example: a row with Supply -3 and ten capacity-1 column arcs
                ' gets 10 - 3 = 7. A negative value means the node cannot send what it must, so
                ' the problem is infeasible.
                If outSum <= state.LargeValue - nodeSupply Then
                    excessOut = outSum + nodeSupply
                    If excessOut < 0 Then GoTo Infeasible
                    inSum = 0
                    arc = state.FirstIn(currentNode)
                    Do While arc > 0
                        ' Entering capacities are limited by excessOut through MinInt, and the
                        ' largest one is tracked in maxCap.
                        state.Capacity(arc) = CInt(MathHelper.MinInt(state.Capacity(arc), excessOut))
                        If maxCap < state.Capacity(arc) Then
                            maxCap = state.Capacity(arc)
                        End If
                        If inSum > state.LargeValue - state.Capacity(arc) Then Continue For
                        inSum = inSum + state.Capacity(arc)
                        arc = state.NextIn(arc)
                    Loop
                    ' excessIn is entering capacity minus Supply, and it limits the leaving
                    ' capacities in the same way. Example: B with Supply 6 and ten capacity-1
                    ' entering arcs gets 10 - 6 = 4. A negative value means the node cannot
                    ' receive what it needs.
                    If inSum <= state.LargeValue + nodeSupply Then
                        excessIn = inSum - nodeSupply
                        If excessIn < 0 Then GoTo Infeasible
                        arc = state.FirstOut(currentNode)
                        Do While arc > 0
                            state.Capacity(arc) = CInt(MathHelper.MinInt(state.Capacity(arc), excessIn))
                            arc = state.NextOut(arc)
                        Loop
                    End If
                End If
            Next currentNode

            ' ScalingMode 1, set by SolveNetworkFlow from its scalingMode argument, starts from
            ' the flow and prices produced by ApplyCostScaling. Any other value uses the
            ' single-node sweeps below.
            If state.ScalingMode = 1 Then
                RichTextHelper.AppendNote(panel.RichTextBox_Notes, state.StatusText & StringTable2.GetText(883769))
                AppHelpers.Tick()
                state.ScanCount = 0
                Call ApplyCostScaling(state, panel)
            Else
                ' Starting flow: arcs with negative reduced cost are filled to capacity and all
                ' others are emptied, so the sign rule holds from the start. Supplies move by the
                ' filled amounts.
                For arc = 1 To state.ArcCount
                    If arc Mod 10000 = 0 Then
                        RichTextHelper.AppendNote(panel.RichTextBox_Notes, state.StatusText & StringTable2.GetText(883822) & arc)
                        AppHelpers.Tick()
                    End If
                    state.predictedSums(arc) = 0
                    ' An arc at or below zero reduced cost counts toward OutDelta at its tail and
                    ' InDelta at its head. A filled negative arc then takes its capacity back out
                    ' of the opposite sides.
                    If state.ReducedCost(arc) <= 0 Then
                        arcCap = state.Capacity(arc)
                        work = state.StartNode(arc)
                        work2 = state.EndNode(arc)
                        state.OutDelta(work) = state.OutDelta(work) + arcCap
                        state.InDelta(work2) = state.InDelta(work2) + arcCap
                        If state.ReducedCost(arc) < 0 Then
                            state.predictedSums(arc) = arcCap
                            state.Capacity(arc) = 0
                            state.Supply(work) = state.Supply(work) + arcCap
                            state.Supply(work2) = state.Supply(work2) - arcCap
                            state.InDelta(work) = state.InDelta(work) - arcCap
                            state.OutDelta(work2) = state.OutDelta(work2) - arcCap
                        End If
                    End If
                Next arc

                ' Dense networks, with more than ten arcs per node, get two sweeps; others get
                ' three.
                If state.ArcCount > state.NodeCount * 10 Then
                    sweepCount = 2
                Else
                    sweepCount = 3
                End If

                For sweep = 1 To sweepCount
                    For currentNode = 1 To state.NodeCount
                        If currentNode Mod 100 = 0 Then
                            RichTextHelper.AppendNote(panel.RichTextBox_Notes, state.StatusText & StringTable2.GetText(883857) & sweep & StringTable2.GetText(883868) & currentNode)
                            AppHelpers.Tick()
                        End If
                        ' Only nodes with nonzero Supply are worked. When OutDelta ≤ 0 the node's
                        ' price rises: leaving reduced costs fall and entering ones rise.
                        ' Otherwise, when InDelta ≤ 0, the price falls.
                        If state.Supply(currentNode) <> 0 Then
                            If state.OutDelta(currentNode) <= 0 Then
                                ' delta is the smallest step that balances another arc: the
                                ' smallest positive reduced cost among leaving arcs, or the
                                ' smallest magnitude among negative entering arcs.
                                delta = state.LargeValue
                                arc = state.FirstOut(currentNode)
                                Do While arc > 0
                                    cost = state.ReducedCost(arc)
                                    If cost > 0 And cost < delta Then
                                        delta = cost
                                    End If
                                    arc = state.NextOut(arc)
                                Loop
                                arc = state.FirstIn(currentNode)
                                Do While arc > 0
                                    cost = state.ReducedCost(arc)
                                    If cost < 0 And cost > -delta Then
                                        delta = -cost
                                    End If
                                    arc = state.NextIn(arc)
                                Loop
                                ' No arc can become balanced. If OutDelta is also nonzero, the
                                ' routine ends as infeasible.
                                If delta >= state.LargeValue Then
                                    If state.OutDelta(currentNode) <> 0 Then GoTo Infeasible
                                Else
                                    ' Each round shifts the node's price by delta. Arcs that were
                                    ' balanced before the shift are settled first. A leaving arc
                                    ' with room is filled, since its reduced cost is about to turn
                                    ' negative, and the node's InDelta and the head's OutDelta
                                    ' drop by the arc's amount.
                                    Do
                                        nextDelta = state.LargeValue
                                        arc = state.FirstOut(currentNode)
                                        Do While arc > 0
                                            cost = state.ReducedCost(arc)
                                            If cost = 0 Then
                                                work = state.EndNode(arc)
                                                arcCap = state.Capacity(arc)
                                                If arcCap > 0 Then
                                                    state.Supply(currentNode) = state.Supply(currentNode) + arcCap
                                                    state.Supply(work) = state.Supply(work) - arcCap
                                                    state.predictedSums(arc) = arcCap
                                                    state.Capacity(arc) = 0
                                                Else
                                                    arcCap = state.predictedSums(arc)
                                                End If
                                                state.InDelta(currentNode) = state.InDelta(currentNode) - arcCap
                                                state.OutDelta(work) = state.OutDelta(work) - arcCap
                                            End If
                                            ' Leaving reduced costs fall by delta. An arc that
                                            ' reaches 0 becomes balanced and adds its remaining
                                            ' room to this OutDelta and to its head's InDelta. The
                                            ' next-smallest positive value becomes nextDelta.
                                            cost = cost - delta
                                            If cost > 0 And cost < nextDelta Then
                                                nextDelta = cost
                                            ElseIf cost = 0 Then
                                                state.OutDelta(currentNode) = state.OutDelta(currentNode) + state.Capacity(arc)
                                                state.InDelta(state.EndNode(arc)) = state.InDelta(state.EndNode(arc)) + state.Capacity(arc)
                                            End If
                                            state.ReducedCost(arc) = cost
                                            arc = state.NextOut(arc)
                                        Loop
                                        ' Entering arcs mirror this. A balanced entering arc is
                                        ' emptied before its reduced cost rises to delta, so the
                                        ' tail's Supply falls by its flow and this node's Supply
                                        ' rises.
                                        arc = state.FirstIn(currentNode)
                                        Do While arc > 0
                                            cost = state.ReducedCost(arc)
                                            If cost = 0 Then
                                                work = state.StartNode(arc)
                                                arcCap = state.predictedSums(arc)
                                                If arcCap > 0 Then
                                                    state.Supply(currentNode) = state.Supply(currentNode) + arcCap
                                                    state.Supply(work) = state.Supply(work) - arcCap
                                                    state.Capacity(arc) = arcCap
                                                    state.predictedSums(arc) = 0
                                                Else
                                                    arcCap = state.Capacity(arc)
                                                End If
                                                state.OutDelta(work) = state.OutDelta(work) - arcCap
                                                state.InDelta(currentNode) = state.InDelta(currentNode) - arcCap
                                            End If
                                            cost = cost + delta
                                            If cost < 0 And cost > -nextDelta Then
                                                nextDelta = -cost
                                            ElseIf cost = 0 Then
                                                state.InDelta(state.StartNode(arc)) = state.InDelta(state.StartNode(arc)) + state.predictedSums(arc)
                                                state.OutDelta(currentNode) = state.OutDelta(currentNode) + state.predictedSums(arc)
                                            End If
                                            state.ReducedCost(arc) = cost
                                            arc = state.NextIn(arc)
                                        Loop
                                        ' Stepping goes on while OutDelta stays nonpositive and
                                        ' another breakpoint exists.
                                        If Not (state.OutDelta(currentNode) <= 0 And nextDelta < state.LargeValue) Then
                                            Exit Do
                                        End If
                                        delta = nextDelta
                                    Loop
                                End If
                            ElseIf state.InDelta(currentNode) <= 0 Then
                                ' Mirror of the branch above for a falling price, driven by
                                ' InDelta: entering reduced costs fall and leaving ones rise.
                                delta = state.LargeValue
                                arc = state.FirstOut(currentNode)
                                Do While arc > 0
                                    cost = state.ReducedCost(arc)
                                    If cost < 0 And cost > -delta Then
                                        delta = -cost
                                    End If
                                    arc = state.NextOut(arc)
                                Loop
                                arc = state.FirstIn(currentNode)
                                Do While arc > 0
                                    cost = state.ReducedCost(arc)
                                    If cost > 0 And cost < delta Then
                                        delta = cost
                                    End If
                                    arc = state.NextIn(arc)
                                Loop
                                ' This branch tests equality with LargeValue, because delta only
                                ' ever shrinks from LargeValue here.
                                If delta = state.LargeValue Then
                                    If state.InDelta(currentNode) <> 0 Then GoTo Infeasible
                                Else
                                    Do
                                        nextDelta = state.LargeValue
                                        arc = state.FirstOut(currentNode)
                                        Do While arc > 0
                                            cost = state.ReducedCost(arc)
                                            If cost = 0 Then
                                                work = state.EndNode(arc)
                                                arcCap = state.predictedSums(arc)
                                                If arcCap > 0 Then
                                                    state.Supply(currentNode) = state.Supply(currentNode) - arcCap
                                                    state.Supply(work) = state.Supply(work) + arcCap
                                                    state.Capacity(arc) = arcCap
                                                    state.predictedSums(arc) = 0
                                                Else
                                                    arcCap = state.Capacity(arc)
                                                End If
                                                state.OutDelta(currentNode) = state.OutDelta(currentNode) - arcCap
                                                state.InDelta(work) = state.InDelta(work) - arcCap
                                            End If
                                            cost = cost + delta
                                            If cost < 0 And cost > -nextDelta Then
                                                nextDelta = -cost
                                            ElseIf cost = 0 Then
                                                state.InDelta(currentNode) = state.InDelta(currentNode) + state.predictedSums(arc)
                                                state.OutDelta(state.EndNode(arc)) = state.OutDelta(state.EndNode(arc)) + state.predictedSums(arc)
                                            End If
                                            state.ReducedCost(arc) = cost
                                            arc = state.NextOut(arc)
                                        Loop
                                        arc = state.FirstIn(currentNode)
                                        Do While arc > 0
                                            cost = state.ReducedCost(arc)
                                            If cost = 0 Then
                                                work = state.StartNode(arc)
                                                arcCap = state.Capacity(arc)
                                                If arcCap > 0 Then
                                                    state.Supply(currentNode) = state.Supply(currentNode) - arcCap
                                                    state.Supply(work) = state.Supply(work) + arcCap
                                                    state.predictedSums(arc) = arcCap
                                                    state.Capacity(arc) = 0
                                                Else
                                                    arcCap = state.predictedSums(arc)
                                                End If
                                                state.InDelta(work) = state.InDelta(work) - arcCap
                                                state.OutDelta(currentNode) = state.OutDelta(currentNode) - arcCap
                                            End If
                                            cost = cost - delta
                                            If cost > 0 And cost < nextDelta Then
                                                nextDelta = cost
                                            ElseIf cost = 0 Then
                                                state.OutDelta(state.StartNode(arc)) = state.OutDelta(state.StartNode(arc)) + state.Capacity(arc)
                                                state.InDelta(currentNode) = state.InDelta(currentNode) + state.Capacity(arc)
                                            End If
                                            state.ReducedCost(arc) = cost
                                            arc = state.NextIn(arc)
                                        Loop
                                        If Not (state.InDelta(currentNode) <= 0 And nextDelta < state.LargeValue) Then
                                            Exit Do
                                        End If
                                        delta = nextDelta
                                    Loop
                                End If
                            End If
                        End If
                    Next currentNode
                Next sweep
            End If

            ' Builds the balanced chains used from here on. Every arc with reduced cost 0 is
            ' pushed onto the front of its tail's FirstBalancedOut chain and its head's
            ' FirstBalancedIn chain.
            For scanNode = 1 To state.NodeCount
                If scanNode Mod 100 = 0 Then
                    RichTextHelper.AppendNote(panel.RichTextBox_Notes, state.StatusText & StringTable2.GetText(883905) & scanNode)
                    AppHelpers.Tick()
                End If
                state.FirstBalancedOut(scanNode) = 0
                state.FirstBalancedIn(scanNode) = 0
            Next scanNode

            For scanNode = 1 To state.ArcCount
                If scanNode Mod 10000 = 0 Then
                    RichTextHelper.AppendNote(panel.RichTextBox_Notes, state.StatusText & StringTable2.GetText(883960) & scanNode)
                    AppHelpers.Tick()
                End If
                ' A link of -1 marks an arc that is in no balanced chain, and 0 ends a chain.
                ' Later code tests for a negative link before linking an arc, which keeps an arc
                ' from entering a chain twice.
                state.NextBalancedIn(scanNode) = -1
                state.NextBalancedOut(scanNode) = -1
                If state.ReducedCost(scanNode) = 0 Then
                    state.NextBalancedOut(scanNode) = state.FirstBalancedOut(state.StartNode(scanNode))
                    state.FirstBalancedOut(state.StartNode(scanNode)) = scanNode
                    state.NextBalancedIn(scanNode) = state.FirstBalancedIn(state.EndNode(scanNode))
                    state.FirstBalancedIn(state.EndNode(scanNode)) = scanNode
                End If
            Next scanNode
        End If

        ' State for the main phase. pivotStatus -1 lets pivots go on, and the counters feed the
        ' progress notes and the eight-to-one visits-per-augmentation test further down.
        pivotStatus = -1
        state.IterationCount = 0
        state.TreeCount = 0
        state.AugmentCount = 0
        state.PivotCount = 0
        passCount = 0
        lastPassNodes = state.NodeCount
        passNodes = 0
        augmentFlag = 0
        ' Marked flags tree members and Scanned flags tree nodes whose arcs have been examined;
        ' both use -1 for "set".
        For scanNode = 1 To state.NodeCount
            state.Marked(scanNode) = 0
            state.Scanned(scanNode) = 0
        Next scanNode
        treeSize = 0
        smallLimit = 10
        ' treeLimit is a fifteenth of the node count, truncated: 14 nodes give 0 and 150 give 10.
        ' Together with smallLimit it decides when tree growth switches to augmenting.
        treeLimit = CInt(Int(state.NodeCount / 15))
        ' QueueNext starts as a ring through all nodes, 1 → 2 → … → N → 1. A QueueNext of 0 means
        ' the node is out of the ring; nodes whose Supply changes are put back just before
        ' currentNode.
        For currentNode = 1 To state.NodeCount - 1
            state.QueueNext(currentNode) = currentNode + 1
        Next currentNode
        state.QueueNext(state.NodeCount) = 1
        ' Starting at N makes node 1 the first one visited.
        currentNode = state.NodeCount
        lastNode = state.NodeCount
        state.StatusText = StringTable2.GetText(884013)
        RichTextHelper.AppendNote(panel.RichTextBox_Notes, state.StatusText)
        AppHelpers.Tick()

        Do
            prevNode = currentNode
            currentNode = state.QueueNext(currentNode)
            supply = state.Supply(currentNode)
            ' Reaching lastNode closes a pass. passNodes, the nodes worked this pass, moves to
            ' lastPassNodes and passCount grows, and the node visited just before becomes the next
            ' end marker.
            If currentNode = lastNode Then
                lastPassNodes = passNodes
                passNodes = 0
                lastNode = prevNode
                passCount = passCount + 1
            End If

            ' A node with zero Supply is unlinked from the ring.
            If supply = 0 Then
                nextNode = state.QueueNext(currentNode)
                ' The node points at itself, so it is the last one in the ring. Nodes leave the
                ' ring only with Supply 0, so the routine ends with Feasible untouched.
                If currentNode = nextNode Then
                    Return
                End If
                state.QueueNext(prevNode) = nextNode
                state.QueueNext(currentNode) = 0
                currentNode = nextNode
            Else
                If supply > 0 Then
                    isSource = -1
                Else
                    isSource = 0
                End If

                state.IterationCount = state.IterationCount + 1
                ' Ends the routine, with Feasible untouched, once IterationCount passes
                ' state.MaxIterations.
                If state.IterationCount > state.MaxIterations Then
                    Return
                End If

                ' Writes a progress note every 100 visits for the first 10000 visits, and every 10
                ' visits after that.
                If state.IterationCount < 10000 Then
                    If state.IterationCount Mod 100 = 0 Then
                        RichTextHelper.AppendNote(panel.RichTextBox_Notes, state.StatusText & StringTable2.GetText(884118) & state.IterationCount)
                        AppHelpers.Tick()
                    End If
                ElseIf state.IterationCount Mod 10 = 0 Then
                    RichTextHelper.AppendNote(panel.RichTextBox_Notes, state.StatusText & StringTable2.GetText(884118) & state.IterationCount)
                    AppHelpers.Tick()
                End If

                passNodes = passNodes + 1

                ' isSource is -1 for positive Supply. Such a node lowers its Supply by taking flow
                ' off balanced leaving arcs and putting more flow on balanced entering arcs; both
                ' moves raise the neighbors' Supply.
                If isSource <> 0 Then
                    listChanged = 0
                    startSupply = supply
                    capSum = 0
                    listCount = 0
                    ' SaveList records the usable balanced arcs. A positive entry is a leaving arc
                    ' with flow; a negative entry is the negated index of an entering arc with
                    ' room. capSum is their total amount.
                    arc = state.FirstBalancedOut(currentNode)
                    Do While arc > 0
                        If state.ReducedCost(arc) = 0 And state.predictedSums(arc) > 0 Then
                            capSum = capSum + state.predictedSums(arc)
                            listCount = listCount + 1
                            state.SaveList(listCount) = arc
                        End If
                        arc = state.NextBalancedOut(arc)
                    Loop
                    arc = state.FirstBalancedIn(currentNode)
                    Do While arc > 0
                        If state.ReducedCost(arc) = 0 And state.Capacity(arc) > 0 Then
                            capSum = capSum + state.Capacity(arc)
                            listCount = listCount + 1
                            state.SaveList(listCount) = -arc
                        End If
                        arc = state.NextBalancedIn(arc)
                    Loop

                    While True
                        ' There is enough room through balanced arcs, so the price stays. improved
                        ' records whether earlier price steps in this visit already cut the
                        ' Supply.
                        If capSum > supply Then
                            If supply < startSupply Then
                                improved = -1
                            Else
                                improved = 0
                            End If
                        Else
                            ' Not enough room, so this finds the smallest price drop that balances
                            ' another arc: a leaving arc with negative reduced cost, or an
                            ' entering arc with positive reduced cost.
                            delta = state.LargeValue
                            arc = state.FirstOut(currentNode)
                            Do While arc > 0
                                newCost = state.ReducedCost(arc)
                                If newCost < 0 And newCost > -delta Then
                                    delta = -newCost
                                End If
                                arc = state.NextOut(arc)
                            Loop
                            arc = state.FirstIn(currentNode)
                            Do While arc > 0
                                newCost = state.ReducedCost(arc)
                                If newCost > 0 And newCost < delta Then
                                    delta = newCost
                                End If
                                arc = state.NextIn(arc)
                            Loop
                            ' The balanced arcs cannot carry the whole Supply, and no price change
                            ' would add arcs, so the problem is infeasible.
                            If capSum < supply And delta = state.LargeValue Then GoTo Infeasible
                            ' Before the price moves, every listed balanced arc is used to the
                            ' full: leaving arcs are emptied and entering arcs filled. After the
                            ' step, the leaving arcs will have positive and the entering arcs
                            ' negative reduced cost, so this keeps the sign rule. Supply shrinks
                            ' by capSum.
                            If capSum <> 0 Then
                                For k = 1 To listCount
                                    arc = state.SaveList(k)
                                    If arc > 0 Then
                                        otherNode = state.EndNode(arc)
                                        work = state.predictedSums(arc)
                                        state.Supply(otherNode) = state.Supply(otherNode) + work
                                        ' A neighbor that is out of the ring is spliced in between
                                        ' prevNode and currentNode and becomes the new prevNode,
                                        ' so it comes up before the ring returns to this node.
                                        If state.QueueNext(otherNode) = 0 Then
                                            state.QueueNext(prevNode) = otherNode
                                            state.QueueNext(otherNode) = currentNode
                                            prevNode = otherNode
                                        End If
                                        state.Capacity(arc) = state.Capacity(arc) + work
                                        state.predictedSums(arc) = 0
                                    Else
                                        revArc = -arc
                                        otherNode = state.StartNode(revArc)
                                        work = state.Capacity(revArc)
                                        state.Supply(otherNode) = state.Supply(otherNode) + work
                                        If state.QueueNext(otherNode) = 0 Then
                                            state.QueueNext(prevNode) = otherNode
                                            state.QueueNext(otherNode) = currentNode
                                            prevNode = otherNode
                                        End If
                                        state.predictedSums(revArc) = state.predictedSums(revArc) + work
                                        state.Capacity(revArc) = 0
                                    End If
                                Next k
                                supply = supply - capSum
                            End If
                            ' With no breakpoint, this point is reached only when capSum equaled
                            ' supply, because a smaller capSum went to Infeasible. Supply is
                            ' therefore now 0.
                            If delta = state.LargeValue Then
                                improved = -1
                                GoTo SetSourceSupply
                            End If
                            ' Lowers the node's price by priceStep: leaving reduced costs rise and
                            ' entering ones fall. Arcs that reach 0 form the new SaveList and
                            ' capSum. Newly balanced leaving arcs were negative and so full, so
                            ' their flow counts; entering ones were positive and so empty, so
                            ' their room counts. delta becomes the next breakpoint.
                            listCount = 0
                            listChanged = -1
                            priceStep = delta
                            delta = state.LargeValue
                            capSum = 0
                            arc = state.FirstOut(currentNode)
                            Do While arc > 0
                                newCost = state.ReducedCost(arc) + priceStep
                                state.ReducedCost(arc) = newCost
                                If newCost = 0 Then
                                    listCount = listCount + 1
                                    state.SaveList(listCount) = arc
                                    capSum = capSum + state.predictedSums(arc)
                                End If
                                If newCost < 0 And newCost > -delta Then
                                    delta = -newCost
                                End If
                                arc = state.NextOut(arc)
                            Loop
                            arc = state.FirstIn(currentNode)
                            Do While arc > 0
                                newCost = state.ReducedCost(arc) - priceStep
                                state.ReducedCost(arc) = newCost
                                If newCost = 0 Then
                                    listCount = listCount + 1
                                    state.SaveList(listCount) = -arc
                                    capSum = capSum + state.Capacity(arc)
                                End If
                                If newCost > 0 And newCost < delta Then
                                    delta = newCost
                                End If
                                arc = state.NextIn(arc)
                            Loop
                            Continue While
                        End If
                        Exit While
                    End While

                    ' Pushes along the listed arcs into neighbors with negative Supply. Each
                    ' amount comes from MinInt of the remaining supply, the neighbor's shortfall
                    ' and the arc's flow or room, and the loop stops once supply reaches 0.
                    For k = 1 To listCount
                        arc = state.SaveList(k)
                        If arc > 0 Then
                            otherNode = state.EndNode(arc)
                            work = state.Supply(otherNode)
                            If work < 0 Then
                                improved = -1
                                work2 = state.predictedSums(arc)
                                augAmount = CInt(MathHelper.MinInt(supply, -work))
                                augAmount = CInt(MathHelper.MinInt(augAmount, work2))
                                supply = supply - augAmount
                                state.Supply(otherNode) = work + augAmount
                                If state.QueueNext(otherNode) = 0 Then
                                    state.QueueNext(prevNode) = otherNode
                                    state.QueueNext(otherNode) = currentNode
                                    prevNode = otherNode
                                End If
                                state.predictedSums(arc) = work2 - augAmount
                                state.Capacity(arc) = state.Capacity(arc) + augAmount
                                If supply = 0 Then
                                    Exit For
                                End If
                            End If
                        Else
                            revArc = -arc
                            otherNode = state.StartNode(revArc)
                            work = state.Supply(otherNode)
                            If work < 0 Then
                                improved = -1
                                work2 = state.Capacity(revArc)
                                augAmount = CInt(MathHelper.MinInt(supply, -work))
                                augAmount = CInt(MathHelper.MinInt(augAmount, work2))
                                supply = supply - augAmount
                                state.Supply(otherNode) = work + augAmount
                                If state.QueueNext(otherNode) = 0 Then
                                    state.QueueNext(prevNode) = otherNode
                                    state.QueueNext(otherNode) = currentNode
                                    prevNode = otherNode
                                End If
                                state.predictedSums(revArc) = state.predictedSums(revArc) + augAmount
                                state.Capacity(revArc) = work2 - augAmount
                                If supply = 0 Then
                                    Exit For
                                End If
                            End If
                        End If
                    Next k
' Landing point shared by the single-node step: the final Supply is written back here.
SetSourceSupply:
                    state.Supply(currentNode) = supply
                    ' After a price step, the node's old balanced chains are stale, so they are
                    ' emptied (links set to -1) and rebuilt from the arcs in SaveList.
                    If listChanged <> 0 Then
                        arc = state.FirstBalancedOut(currentNode)
                        state.FirstBalancedOut(currentNode) = 0
                        Do While arc > 0
                            nextArc = state.NextBalancedOut(arc)
                            state.NextBalancedOut(arc) = -1
                            arc = nextArc
                        Loop
                        arc = state.FirstBalancedIn(currentNode)
                        state.FirstBalancedIn(currentNode) = 0
                        Do While arc > 0
                            nextArc = state.NextBalancedIn(arc)
                            state.NextBalancedIn(arc) = -1
                            arc = nextArc
                        Loop
                        For k = 1 To listCount
                            arc = state.SaveList(k)
                            If arc <= 0 Then
                                arc = -arc
                            End If
                            ' An arc may still sit in the chain of its other endpoint, which was
                            ' not emptied; the negative-link test keeps it from being linked
                            ' twice.
                            If state.NextBalancedOut(arc) < 0 Then
                                state.NextBalancedOut(arc) = state.FirstBalancedOut(state.StartNode(arc))
                                state.FirstBalancedOut(state.StartNode(arc)) = arc
                            End If
                            If state.NextBalancedIn(arc) < 0 Then
                                state.NextBalancedIn(arc) = state.FirstBalancedIn(state.EndNode(arc))
                                state.FirstBalancedIn(state.EndNode(arc)) = arc
                            End If
                        Next k
                    End If
                Else
                    ' Negative Supply, the mirror case. supply is negated so the code can work
                    ' with a positive amount. The node raises its Supply by emptying balanced
                    ' entering arcs and filling balanced leaving arcs, and the value is negated
                    ' back at SetSinkSupply.
                    listChanged = 0
                    supply = -supply
                    startSupply = supply
                    capSum = 0
                    listCount = 0
                    arc = state.FirstBalancedIn(currentNode)
                    Do While arc > 0
                        If state.ReducedCost(arc) = 0 And state.predictedSums(arc) > 0 Then
                            capSum = capSum + state.predictedSums(arc)
                            listCount = listCount + 1
                            state.SaveList(listCount) = arc
                        End If
                        arc = state.NextBalancedIn(arc)
                    Loop
                    arc = state.FirstBalancedOut(currentNode)
                    Do While arc > 0
                        If state.ReducedCost(arc) = 0 And state.Capacity(arc) > 0 Then
                            capSum = capSum + state.Capacity(arc)
                            listCount = listCount + 1
                            state.SaveList(listCount) = -arc
                        End If
                        arc = state.NextBalancedOut(arc)
                    Loop

                    While True
                        ' This side stops once capSum ≥ supply. CInt of True is -1 in VB, so
                        ' improved is -1 when supply dropped and 0 otherwise.
                        If capSum >= supply Then
                            improved = CInt(supply < startSupply)
                        Else
                            delta = state.LargeValue
                            arc = state.FirstIn(currentNode)
                            Do While arc > 0
                                newCost = state.ReducedCost(arc)
                                If newCost < 0 And newCost > -delta Then
                                    delta = -newCost
                                End If
                                arc = state.NextIn(arc)
                            Loop
                            arc = state.FirstOut(currentNode)
                            Do While arc > 0
                                newCost = state.ReducedCost(arc)
                                If newCost > 0 And newCost < delta Then
                                    delta = newCost
                                End If
                                arc = state.NextOut(arc)
                            Loop
                            ' The same infeasibility test as in the positive case.
                            If capSum < supply And delta = state.LargeValue Then GoTo Infeasible
                            If capSum <> 0 Then
                                For k = 1 To listCount
                                    arc = state.SaveList(k)
                                    If arc > 0 Then
                                        otherNode = state.StartNode(arc)
                                        work = state.predictedSums(arc)
                                        state.Supply(otherNode) = state.Supply(otherNode) - work
                                        If state.QueueNext(otherNode) = 0 Then
                                            state.QueueNext(prevNode) = otherNode
                                            state.QueueNext(otherNode) = currentNode
                                            prevNode = otherNode
                                        End If
                                        state.Capacity(arc) = state.Capacity(arc) + work
                                        state.predictedSums(arc) = 0
                                    Else
                                        revArc = -arc
                                        otherNode = state.EndNode(revArc)
                                        work = state.Capacity(revArc)
                                        state.Supply(otherNode) = state.Supply(otherNode) - work
                                        If state.QueueNext(otherNode) = 0 Then
                                            state.QueueNext(prevNode) = otherNode
                                            state.QueueNext(otherNode) = currentNode
                                            prevNode = otherNode
                                        End If
                                        state.predictedSums(revArc) = state.predictedSums(revArc) + work
                                        state.Capacity(revArc) = 0
                                    End If
                                Next k
                                supply = supply - capSum
                            End If
                            If delta = state.LargeValue Then
                                improved = -1
                                GoTo SetSinkSupply
                            End If
                            listCount = 0
                            listChanged = -1
                            priceStep = delta
                            delta = state.LargeValue
                            capSum = 0
                            arc = state.FirstIn(currentNode)
                            Do While arc > 0
                                newCost = state.ReducedCost(arc) + priceStep
                                state.ReducedCost(arc) = newCost
                                If newCost = 0 Then
                                    listCount = listCount + 1
                                    state.SaveList(listCount) = arc
                                    capSum = capSum + state.predictedSums(arc)
                                End If
                                If newCost < 0 And newCost > -delta Then
                                    delta = -newCost
                                End If
                                arc = state.NextIn(arc)
                            Loop
                            arc = state.FirstOut(currentNode)
                            Do While arc > 0
                                newCost = state.ReducedCost(arc) - priceStep
                                state.ReducedCost(arc) = newCost
                                If newCost = 0 Then
                                    listCount = listCount + 1
                                    state.SaveList(listCount) = -arc
                                    capSum = capSum + state.Capacity(arc)
                                End If
                                If newCost > 0 And newCost < delta Then
                                    delta = newCost
                                End If
                                arc = state.NextOut(arc)
                            Loop
                            Continue While
                        End If
                        Exit While
                    End While

                    ' Draws from neighbors with positive Supply, in SaveList order, until this
                    ' node's shortfall is gone.
                    For k = 1 To listCount
                        arc = state.SaveList(k)
                        If arc > 0 Then
                            otherNode = state.StartNode(arc)
                            work = state.Supply(otherNode)
                            If work > 0 Then
                                improved = -1
                                work2 = state.predictedSums(arc)
                                augAmount = CInt(MathHelper.MinInt(supply, work))
                                augAmount = CInt(MathHelper.MinInt(augAmount, work2))
                                supply = supply - augAmount
                                state.Supply(otherNode) = work - augAmount
                                If state.QueueNext(otherNode) = 0 Then
                                    state.QueueNext(prevNode) = otherNode
                                    state.QueueNext(otherNode) = currentNode
                                    prevNode = otherNode
                                End If
                                state.predictedSums(arc) = work2 - augAmount
                                state.Capacity(arc) = state.Capacity(arc) + augAmount
                                If supply = 0 Then
                                    Exit For
                                End If
                            End If
                        Else
                            revArc = -arc
                            otherNode = state.EndNode(revArc)
                            work = state.Supply(otherNode)
                            If work > 0 Then
                                improved = -1
                                work2 = state.Capacity(revArc)
                                augAmount = CInt(MathHelper.MinInt(supply, work))
                                augAmount = CInt(MathHelper.MinInt(augAmount, work2))
                                supply = supply - augAmount
                                state.Supply(otherNode) = work - augAmount
                                If state.QueueNext(otherNode) = 0 Then
                                    state.QueueNext(prevNode) = otherNode
                                    state.QueueNext(otherNode) = currentNode
                                    prevNode = otherNode
                                End If
                                state.predictedSums(revArc) = state.predictedSums(revArc) + augAmount
                                state.Capacity(revArc) = work2 - augAmount
                                If supply = 0 Then
                                    Exit For
                                End If
                            End If
                        End If
                    Next k
SetSinkSupply:
                    ' Stores the Supply negated, undoing the sign flip made at the start of this
                    ' branch.
                    state.Supply(currentNode) = -supply
                    If listChanged <> 0 Then
                        arc = state.FirstBalancedOut(currentNode)
                        state.FirstBalancedOut(currentNode) = 0
                        Do While arc > 0
                            nextArc = state.NextBalancedOut(arc)
                            state.NextBalancedOut(arc) = -1
                            arc = nextArc
                        Loop
                        arc = state.FirstBalancedIn(currentNode)
                        state.FirstBalancedIn(currentNode) = 0
                        Do While arc > 0
                            nextArc = state.NextBalancedIn(arc)
                            state.NextBalancedIn(arc) = -1
                            arc = nextArc
                        Loop
                        For k = 1 To listCount
                            arc = state.SaveList(k)
                            If arc <= 0 Then
                                arc = -arc
                            End If
                            If state.NextBalancedOut(arc) < 0 Then
                                state.NextBalancedOut(arc) = state.FirstBalancedOut(state.StartNode(arc))
                                state.FirstBalancedOut(state.StartNode(arc)) = arc
                            End If
                            If state.NextBalancedIn(arc) < 0 Then
                                state.NextBalancedIn(arc) = state.FirstBalancedIn(state.EndNode(arc))
                                state.FirstBalancedIn(state.EndNode(arc)) = arc
                            End If
                        Next k
                    End If
                End If

                ' Single-node work is enough when it made progress, and the first three passes use
                ' it alone. Otherwise a tree is grown from this node.
                If improved <> 0 Or passCount <= 3 Then
                    Continue Do
                End If

                'Grow a tree of balanced arcs from the current node
                state.TreeCount = state.TreeCount + 1
                ' When the last pass worked fewer than smallLimit (10) nodes, the tree augments as
                ' soon as it finds targets.
                If lastPassNodes < smallLimit Then
                    augmentFlag = -1
                Else
                    augmentFlag = 0
                End If
                ' NodeLabel holds the node list of the previous tree; those nodes' Marked and
                ' Scanned flags are cleared before a new tree is grown.
                For k = 1 To treeSize
                    otherNode = state.NodeLabel(k)
                    state.Marked(otherNode) = 0
                    state.Scanned(otherNode) = 0
                Next k
                ' The tree starts as this node alone, already scanned. PredArc 0 marks it as the
                ' root.
                treeSize = 1
                state.NodeLabel(1) = currentNode
                state.Marked(currentNode) = -1
                state.PredArc(currentNode) = 0
                state.Scanned(currentNode) = -1
                treePos = 1
                ' treeSupply will hold the summed Supply of scanned tree nodes. capSum tracks the
                ' usable amount on the PredArc of each tree node not yet scanned.
                treeSupply = state.Supply(currentNode)
                capSum = 0
                ' Seeds the tree with the far ends of the balanced arcs in SaveList, recording
                ' each arc, signed as in SaveList, as that node's PredArc.
                For k = 1 To listCount
                    arc = state.SaveList(k)
                    If arc > 0 Then
                        If isSource <> 0 Then
                            otherNode = state.EndNode(arc)
                        Else
                            otherNode = state.StartNode(arc)
                        End If
                        If state.Marked(otherNode) = 0 Then
                            treeSize = treeSize + 1
                            state.NodeLabel(treeSize) = otherNode
                            state.PredArc(otherNode) = arc
                            state.Marked(otherNode) = -1
                            capSum = capSum + state.predictedSums(arc)
                        End If
                    Else
                        revArc = -arc
                        If isSource <> 0 Then
                            otherNode = state.StartNode(revArc)
                        Else
                            otherNode = state.EndNode(revArc)
                        End If
                        If state.Marked(otherNode) = 0 Then
                            treeSize = treeSize + 1
                            state.NodeLabel(treeSize) = otherNode
                            state.PredArc(otherNode) = arc
                            state.Marked(otherNode) = -1
                            capSum = capSum + state.Capacity(revArc)
                        End If
                    End If
                Next k

                ' Scans tree nodes in the order they joined, breadth first.
                While True
                    treePos = treePos + 1
                    If augmentFlag <> -1 Then
                        ' Unless augmenting is already forced, it is switched on for this step
                        ' when the scan has gone past treeLimit nodes and the last pass worked
                        ' fewer than treeLimit nodes.
                        If treePos > treeLimit And lastPassNodes < treeLimit Then
                            augmentFlag = -1
                        Else
                            augmentFlag = 0
                        End If
                    End If
                    scanNode = state.NodeLabel(treePos)
                    state.Scanned(scanNode) = -1
                    ' saveCount counts nodes reached in this scan whose Supply has the opposite
                    ' sign to the root's. These are augmentation targets, and they overwrite
                    ' SaveList.
                    saveCount = 0
                    If isSource <> 0 Then
                        prevArc = 0
                        arc = state.FirstBalancedOut(scanNode)
                        Do While arc > 0
                            ' Only arcs still at reduced cost 0 stay in the chain. Others are
                            ' unlinked here and given link -1, because price steps elsewhere leave
                            ' stale entries behind.
                            If state.ReducedCost(arc) = 0 Then
                                If state.predictedSums(arc) > 0 Then
                                    otherNode = state.EndNode(arc)
                                    If state.Marked(otherNode) = 0 Then
                                        state.PredArc(otherNode) = arc
                                        ' A newly reached node with negative Supply is a target:
                                        ' augmenting from the root moves both Supplies toward
                                        ' zero.
                                        If state.Supply(otherNode) < 0 Then
                                            saveCount = saveCount + 1
                                            state.SaveList(saveCount) = otherNode
                                        End If
                                        treeSize = treeSize + 1
                                        state.NodeLabel(treeSize) = otherNode
                                        state.Marked(otherNode) = -1
                                        capSum = capSum + state.predictedSums(arc)
                                    End If
                                End If
                                prevArc = arc
                                arc = state.NextBalancedOut(arc)
                            Else
                                removedArc = arc
                                arc = state.NextBalancedOut(arc)
                                state.NextBalancedOut(removedArc) = -1
                                If prevArc = 0 Then
                                    state.FirstBalancedOut(scanNode) = arc
                                Else
                                    state.NextBalancedOut(prevArc) = arc
                                End If
                            End If
                        Loop
                        prevArc = 0
                        arc = state.FirstBalancedIn(scanNode)
                        Do While arc > 0
                            If state.ReducedCost(arc) = 0 Then
                                If state.Capacity(arc) > 0 Then
                                    otherNode = state.StartNode(arc)
                                    If state.Marked(otherNode) = 0 Then
                                        state.PredArc(otherNode) = -arc
                                        If state.Supply(otherNode) < 0 Then
                                            saveCount = saveCount + 1
                                            state.SaveList(saveCount) = otherNode
                                        End If
                                        treeSize = treeSize + 1
                                        state.NodeLabel(treeSize) = otherNode
                                        state.Marked(otherNode) = -1
                                        capSum = capSum + state.Capacity(arc)
                                    End If
                                End If
                                prevArc = arc
                                arc = state.NextBalancedIn(arc)
                            Else
                                removedArc = arc
                                arc = state.NextBalancedIn(arc)
                                state.NextBalancedIn(removedArc) = -1
                                If prevArc = 0 Then
                                    state.FirstBalancedIn(scanNode) = arc
                                Else
                                    state.NextBalancedIn(prevArc) = arc
                                End If
                            End If
                        Loop
                        ' The scanned node's own PredArc amount leaves capSum, since that arc now
                        ' lies inside the scanned part.
                        arc = state.PredArc(scanNode)
                        If arc > 0 Then
                            capSum = capSum - state.predictedSums(arc)
                        Else
                            capSum = capSum - state.Capacity(-arc)
                        End If
                    Else
                        ' Mirror for a root with negative Supply: tree arcs are entering arcs with
                        ' flow and leaving arcs with room, and targets have positive Supply.
                        prevArc = 0
                        arc = state.FirstBalancedIn(scanNode)
                        Do While arc > 0
                            If state.ReducedCost(arc) = 0 Then
                                If state.predictedSums(arc) > 0 Then
                                    otherNode = state.StartNode(arc)
                                    If state.Marked(otherNode) = 0 Then
                                        state.PredArc(otherNode) = arc
                                        If state.Supply(otherNode) > 0 Then
                                            saveCount = saveCount + 1
                                            state.SaveList(saveCount) = otherNode
                                        End If
                                        treeSize = treeSize + 1
                                        state.NodeLabel(treeSize) = otherNode
                                        state.Marked(otherNode) = -1
                                        capSum = capSum + state.predictedSums(arc)
                                    End If
                                End If
                                prevArc = arc
                                arc = state.NextBalancedIn(arc)
                            Else
                                removedArc = arc
                                arc = state.NextBalancedIn(arc)
                                state.NextBalancedIn(removedArc) = -1
                                If prevArc = 0 Then
                                    state.FirstBalancedIn(scanNode) = arc
                                Else
                                    state.NextBalancedIn(prevArc) = arc
                                End If
                            End If
                        Loop
                        prevArc = 0
                        arc = state.FirstBalancedOut(scanNode)
                        Do While arc > 0
                            If state.ReducedCost(arc) = 0 Then
                                If state.Capacity(arc) > 0 Then
                                    otherNode = state.EndNode(arc)
                                    If state.Marked(otherNode) = 0 Then
                                        state.PredArc(otherNode) = -arc
                                        If state.Supply(otherNode) > 0 Then
                                            saveCount = saveCount + 1
                                            state.SaveList(saveCount) = otherNode
                                        End If
                                        treeSize = treeSize + 1
                                        state.NodeLabel(treeSize) = otherNode
                                        state.Marked(otherNode) = -1
                                        capSum = capSum + state.Capacity(arc)
                                    End If
                                End If
                                prevArc = arc
                                arc = state.NextBalancedOut(arc)
                            Else
                                removedArc = arc
                                arc = state.NextBalancedOut(arc)
                                state.NextBalancedOut(removedArc) = -1
                                If prevArc = 0 Then
                                    state.FirstBalancedOut(scanNode) = arc
                                Else
                                    state.NextBalancedOut(prevArc) = arc
                                End If
                            End If
                        Loop
                        arc = state.PredArc(scanNode)
                        If arc > 0 Then
                            capSum = capSum - state.predictedSums(arc)
                        Else
                            capSum = capSum - state.Capacity(-arc)
                        End If
                    End If

                    ' treeSupply becomes the total Supply of the scanned nodes, the amount a
                    ' common price change on them would have to settle.
                    treeSupply = treeSupply + state.Supply(scanNode)
                    ' While unscanned members remain, augmentation happens if it is forced or if
                    ' capSum covers treeSupply in either sign (capSum ≥ |treeSupply|). Otherwise,
                    ' and whenever every member is scanned, the scanned set's prices are moved by
                    ' a pivot.
                    If treePos < treeSize Then
                        If augmentFlag <> 0 Then
                            GoTo Augment
                        End If
                        If capSum >= treeSupply And capSum >= -treeSupply Then
                            GoTo Augment
                        End If
                    End If

                    If isSource <> 0 Then
                        Call PivotForward(treeSupply, capSum, treeSize, pivotStatus, augmentFlag, treePos, currentNode, prevNode, state, panel)
                        state.PivotCount = state.PivotCount + 1
                    Else
                        Call PivotBackward(treeSupply, capSum, treeSize, pivotStatus, augmentFlag, treePos, currentNode, prevNode, state, panel)
                        state.PivotCount = state.PivotCount + 1
                    End If
                    ' pivotStatus 0 means no price step exists; leaving the loops runs into
                    ' Infeasible.
                    If pivotStatus = 0 Then
                        Exit While
                    End If
                    ' A pivot that settled flows itself, leaving augmentFlag at 0, ends this tree,
                    ' and the ring moves on.
                    If augmentFlag = 0 Then
                        Continue Do
                    End If
                    ' The pivot routines overwrite SaveList with crossing arcs, so targets are
                    ' gathered again from the unscanned part of the tree, which may now include
                    ' nodes added by the pivot.
                    saveCount = 0
                    For k = treePos + 1 To treeSize
                        otherNode = state.NodeLabel(k)
                        If isSource <> 0 And state.Supply(otherNode) < 0 Then
                            saveCount = saveCount + 1
                            state.SaveList(saveCount) = otherNode
                        ElseIf isSource = 0 And state.Supply(otherNode) > 0 Then
                            saveCount = saveCount + 1
                            state.SaveList(saveCount) = otherNode
                        End If
                    Next k
' Sends flow between the root and each target along PredArc links; SaveList holds node numbers
' here, not arcs.
Augment:
                    If saveCount <> 0 Then
                        For k = 1 To saveCount
                            state.AugmentCount = state.AugmentCount + 1
                            targetNode = state.SaveList(k)
                            If isSource <> 0 Then
                                ' Root with positive Supply. The amount is narrowed through MinInt
                                ' by the target's shortfall, by each path arc (flow on a positive
                                ' PredArc, room on a negative one) and by the root's Supply. The
                                ' walk follows PredArc from the target back to currentNode.
                                augAmount = -state.Supply(targetNode)
                                pathNode = targetNode
                                Do While pathNode <> currentNode
                                    arc = state.PredArc(pathNode)
                                    If arc > 0 Then
                                        augAmount = CInt(MathHelper.MinInt(augAmount, state.predictedSums(arc)))
                                        pathNode = state.StartNode(arc)
                                    Else
                                        augAmount = CInt(MathHelper.MinInt(augAmount, state.Capacity(-arc)))
                                        pathNode = state.EndNode(-arc)
                                    End If
                                Loop
                                augAmount = CInt(MathHelper.MinInt(augAmount, state.Supply(currentNode)))
                                If augAmount > 0 Then
                                    If state.QueueNext(targetNode) = 0 Then
                                        state.QueueNext(prevNode) = targetNode
                                        state.QueueNext(targetNode) = currentNode
                                        prevNode = targetNode
                                    End If
                                    ' The target's Supply rises and the root's falls by the same
                                    ' amount, and each arc on the path gives up that much flow or
                                    ' room.
                                    state.Supply(targetNode) = state.Supply(targetNode) + augAmount
                                    state.Supply(currentNode) = state.Supply(currentNode) - augAmount
                                    pathNode = targetNode
                                    Do While pathNode <> currentNode
                                        arc = state.PredArc(pathNode)
                                        If arc > 0 Then
                                            state.predictedSums(arc) = state.predictedSums(arc) - augAmount
                                            state.Capacity(arc) = state.Capacity(arc) + augAmount
                                            pathNode = state.StartNode(arc)
                                        Else
                                            revArc = -arc
                                            state.predictedSums(revArc) = state.predictedSums(revArc) + augAmount
                                            state.Capacity(revArc) = state.Capacity(revArc) - augAmount
                                            pathNode = state.EndNode(revArc)
                                        End If
                                    Loop
                                End If
                            Else
                                ' Root with negative Supply: the same walk in the other direction,
                                ' drawing from a target with positive Supply.
                                augAmount = state.Supply(targetNode)
                                pathNode = targetNode
                                Do While pathNode <> currentNode
                                    arc = state.PredArc(pathNode)
                                    If arc > 0 Then
                                        augAmount = CInt(MathHelper.MinInt(augAmount, state.predictedSums(arc)))
                                        pathNode = state.EndNode(arc)
                                    Else
                                        augAmount = CInt(MathHelper.MinInt(augAmount, state.Capacity(-arc)))
                                        pathNode = state.StartNode(-arc)
                                    End If
                                Loop
                                augAmount = CInt(MathHelper.MinInt(augAmount, -state.Supply(currentNode)))
                                If augAmount > 0 Then
                                    If state.QueueNext(targetNode) = 0 Then
                                        state.QueueNext(prevNode) = targetNode
                                        state.QueueNext(targetNode) = currentNode
                                        prevNode = targetNode
                                    End If
                                    state.Supply(targetNode) = state.Supply(targetNode) - augAmount
                                    state.Supply(currentNode) = state.Supply(currentNode) + augAmount
                                    pathNode = targetNode
                                    Do While pathNode <> currentNode
                                        arc = state.PredArc(pathNode)
                                        If arc > 0 Then
                                            state.predictedSums(arc) = state.predictedSums(arc) - augAmount
                                            state.Capacity(arc) = state.Capacity(arc) + augAmount
                                            pathNode = state.EndNode(arc)
                                        Else
                                            revArc = -arc
                                            state.predictedSums(revArc) = state.predictedSums(revArc) + augAmount
                                            state.Capacity(revArc) = state.Capacity(revArc) - augAmount
                                            pathNode = state.StartNode(revArc)
                                        End If
                                    Loop
                                End If
                            End If
                            ' The root is settled, so the ring moves on without trying further
                            ' targets.
                            If state.Supply(currentNode) = 0 Then
                                Continue Do
                            End If
                            ' A target left unbalanced turns forced augmenting off for the rest of
                            ' this tree.
                            If state.Supply(targetNode) <> 0 Then
                                augmentFlag = 0
                            End If
                        Next k
                        ' Tree growth resumes only while augmenting stays on and visits outnumber
                        ' augmentations more than eight to one; otherwise the ring moves on.
                        If Not (augmentFlag <> 0 And state.IterationCount > 8 * state.AugmentCount) Then
                            Continue Do
                        End If
                    End If
                End While
                ' Reached only after a pivot reported no step; control falls through into
                ' Infeasible.
                Exit Do
            End If
        Loop
' Every exit from the main loop other than the Return statements lands here and marks the problem
' infeasible, as do the GoTo jumps from the earlier phases.
Infeasible:
        state.Feasible = 0
    End Sub

    ''' <summary>
    ''' Produces a starting flow and node prices for RunOptimization when ScalingMode is 1. It fills
    ''' arcs with negative reduced cost, then takes nodes with negative Supply from a ring. From
    ''' each one it grows a path along the cheapest usable arcs (BestArc), repricing nodes in
    ''' NodeLabel by epsilon-sized amounts, and pushes flow to a node with positive Supply. In this
    ''' routine FirstBalancedOut lists leaving arcs with room and FirstBalancedIn entering arcs with
    ''' flow, with chains ending at 0. Finally, prices are folded into ReducedCost.
    ''' </summary>
    Public Sub ApplyCostScaling(ByRef state As FlowTypes.FlowState, ByRef panel As BRAVATRO.PanelFrm)

        Dim bestArc As Integer, lastArc As Integer, saturatedCount As Integer, secondArc As Integer
        Dim arc, bestValue, epsilon, divisor, headNode, flowAmount, k, amount, lastNode, maxCost, minCost As Integer
        Dim candidate, node, activeCount, firstPass, nextInQueue As Integer
        Dim passNumber As Integer
        Dim headPrice, parentNode, parentArc, prevArc, parentValue, queueTail, tailPrice, currentPrice, reducedCost, newReduced, capValue, queueHead, secondValue, tailNode, pathEnd As Integer
        Dim threshold As Integer

        ' Epsilon shrinks by this factor after each scaling pass, but never below 1.
        divisor = 3
        firstPass = 1
        state.StatusText = state.StatusText & StringTable2.GetText(884141)
        RichTextHelper.AppendNote(panel.RichTextBox_Notes, state.StatusText)
        AppHelpers.Tick()
        ' Scans reduced costs for their range. Every arc with negative reduced cost is filled and
        ' the others are emptied, and supplies are adjusted by the filled amounts.
        maxCost = -state.LargeValue
        minCost = state.LargeValue
        For arc = 1 To state.ArcCount
            If arc Mod 10000 = 0 Then
                RichTextHelper.AppendNote(panel.RichTextBox_Notes, state.StatusText & StringTable2.GetText(884190) & arc)
                AppHelpers.Tick()
            End If
            tailNode = state.StartNode(arc)
            headNode = state.EndNode(arc)
            reducedCost = state.ReducedCost(arc)
            If maxCost < reducedCost Then
                maxCost = reducedCost
            End If
            If minCost > reducedCost Then
                minCost = reducedCost
            End If
            If reducedCost < 0 Then
                state.Supply(tailNode) = state.Supply(tailNode) + state.Capacity(arc)
                state.Supply(headNode) = state.Supply(headNode) - state.Capacity(arc)
                state.predictedSums(arc) = state.Capacity(arc)
                state.Capacity(arc) = 0
            Else
                state.predictedSums(arc) = 0
            End If
        Next arc

        ' The first epsilon is an eighth of the reduced-cost range, and at least 1. Example: costs
        ' from -50 to 950 give 125, and later passes would use 41, 13, 4 and 1.
        If maxCost - minCost >= 8 Then
            epsilon = CInt(Int((maxCost - minCost) / 8))
        Else
            epsilon = 1
        End If

        ' All prices start at 0.
        For node = 1 To state.NodeCount
            state.NodeLabel(node) = 0
        Next node

        Do
            passNumber = passNumber + 1
            ' ScalingMode 0 marks the last pass, and the loop exits after it. passNumber starts at
            ' 0, so with firstPass 1 the first pass is already marked, as is any pass with epsilon
            ' 1.
            If passNumber = firstPass Or epsilon = 1 Then
                state.ScalingMode = 0
            End If
            ' At the start of each pass, path marks and cached best arcs are cleared, QueueNext
            ' becomes the ring 1 → … → N → 1, and nodes with positive Supply are listed in
            ' SaveList.
            activeCount = 0
            For node = 1 To state.NodeCount
                state.PredArc(node) = 0
                state.Marked(node) = 0
                state.BestArc(node) = 0
                state.SecondBestValue(node) = -state.LargeValue
                state.QueueNext(node) = node + 1
                If state.Supply(node) > 0 Then
                    activeCount = activeCount + 1
                    state.SaveList(activeCount) = node
                End If
            Next node
            state.QueueNext(state.NodeCount) = 1
            queueHead = 1
            queueTail = state.NodeCount
            lastNode = state.NodeCount

            ' For each positive-Supply node, the usable-arc chains are built and a first price is
            ' set. bestValue is the largest of label(head) + reducedCost over leaving arcs with
            ' flow and label(tail) - reducedCost over entering arcs with room, and the node is
            ' priced epsilon below it.
            For k = 1 To activeCount
                If k Mod 100 = 0 Then
                    RichTextHelper.AppendNote(panel.RichTextBox_Notes, state.StatusText & StringTable2.GetText(884199) & k)
                    AppHelpers.Tick()
                End If
                node = state.SaveList(k)
                state.ScanCount = state.ScanCount + 1
                bestValue = -state.LargeValue
                state.FirstBalancedOut(node) = 0
                arc = state.FirstOut(node)
                Do While arc > 0
                    ' The out chain holds leaving arcs with room left, appended in adjacency order
                    ' through lastArc.
                    If state.Capacity(arc) > 0 Then
                        If state.FirstBalancedOut(node) = 0 Then
                            state.FirstBalancedOut(node) = arc
                            state.NextBalancedOut(arc) = 0
                            lastArc = arc
                        Else
                            state.NextBalancedOut(lastArc) = arc
                            state.NextBalancedOut(arc) = 0
                            lastArc = arc
                        End If
                    End If
                    If state.predictedSums(arc) > 0 Then
                        candidate = state.NodeLabel(state.EndNode(arc)) + state.ReducedCost(arc)
                        If candidate > bestValue Then
                            bestValue = candidate
                            bestArc = arc
                        End If
                    End If
                    arc = state.NextOut(arc)
                Loop
                state.FirstBalancedIn(node) = 0
                arc = state.FirstIn(node)
                Do While arc > 0
                    If state.predictedSums(arc) > 0 Then
                        If state.FirstBalancedIn(node) = 0 Then
                            state.FirstBalancedIn(node) = arc
                            state.NextBalancedIn(arc) = 0
                            lastArc = arc
                        Else
                            state.NextBalancedIn(lastArc) = arc
                            state.NextBalancedIn(arc) = 0
                            lastArc = arc
                        End If
                    End If
                    If state.Capacity(arc) > 0 Then
                        candidate = state.NodeLabel(state.StartNode(arc)) - state.ReducedCost(arc)
                        If candidate > bestValue Then
                            bestValue = candidate
                            bestArc = -arc
                        End If
                    End If
                    arc = state.NextIn(arc)
                Loop
                state.BestArc(node) = bestArc
                state.NodeLabel(node) = bestValue - epsilon
            Next k

            ' Works the ring until it empties.
            While True
                ' threshold starts at 0, and dividing by divisor keeps it at 0, so this picks
                ' nodes with negative Supply, which must push flow out.
                If state.Supply(queueHead) < threshold Then
                    pathEnd = queueHead
                    state.Marked(queueHead) = -1
' Extends the path from pathEnd, checking pathEnd's cached BestArc first. Marked flags the nodes
' on the current path.
RelabelStart:
                    state.RelabelCount = state.RelabelCount + 1
                    If state.RelabelCount Mod 100 = 0 Then
                        RichTextHelper.AppendNote(panel.RichTextBox_Notes, state.StatusText & StringTable2.GetText(884210) & state.RelabelCount)
                        AppHelpers.Tick()
                    End If
                    currentPrice = state.NodeLabel(pathEnd)
                    bestArc = state.BestArc(pathEnd)
                    ' No cached arc yet, so this node's chains are built (leaving arcs with room,
                    ' entering arcs with flow) and a full rescan follows.
                    If bestArc = 0 Then
                        state.FirstBalancedOut(pathEnd) = 0
                        arc = state.FirstOut(pathEnd)
                        Do While arc > 0
                            If state.Capacity(arc) > 0 Then
                                If state.FirstBalancedOut(pathEnd) = 0 Then
                                    state.FirstBalancedOut(pathEnd) = arc
                                    state.NextBalancedOut(arc) = 0
                                    lastArc = arc
                                Else
                                    state.NextBalancedOut(lastArc) = arc
                                    state.NextBalancedOut(arc) = 0
                                    lastArc = arc
                                End If
                            End If
                            arc = state.NextOut(arc)
                        Loop
                        state.FirstBalancedIn(pathEnd) = 0
                        arc = state.FirstIn(pathEnd)
                        Do While arc > 0
                            If state.predictedSums(arc) > 0 Then
                                If state.FirstBalancedIn(pathEnd) = 0 Then
                                    state.FirstBalancedIn(pathEnd) = arc
                                    state.NextBalancedIn(arc) = 0
                                    lastArc = arc
                                Else
                                    state.NextBalancedIn(lastArc) = arc
                                    state.NextBalancedIn(arc) = 0
                                    lastArc = arc
                                End If
                            End If
                            arc = state.NextIn(arc)
                        Loop
                        GoTo RescanNode
                    End If
                    ' Cached leaving arc: if it is full, the second-best cache is tried instead.
                    ' Its value is label(head) + reducedCost, and the arc can be followed only
                    ' while the current price is at least that value.
                    If bestArc > 0 Then
                        If state.Capacity(bestArc) = 0 Then
                            secondValue = state.SecondBestValue(pathEnd)
                            GoTo CheckSecondArc
                        End If
                        headNode = state.EndNode(bestArc)
                        bestValue = state.NodeLabel(headNode) + state.ReducedCost(bestArc)
                        If currentPrice < bestValue Then
                            GoTo CompareSecond
                        End If
                        ' Following the arc would revisit a node already on the path, so the path
                        ' is repriced instead.
                        If state.Marked(headNode) <> 0 Then
                            GoTo RepricePath
                        End If
                        pathEnd = headNode
                        state.PredArc(pathEnd) = bestArc
                        state.Marked(pathEnd) = -1
                        ' If the head still has flow to push out, or is balanced, the path keeps
                        ' growing from it. A head with positive Supply ends the path, and flow is
                        ' pushed.
                        If state.Supply(pathEnd) <= 0 Then
                            GoTo RelabelStart
                        End If
                        GoTo PushFlow
                    End If
                    ' A negative BestArc is an entering arc used backward, which needs flow on it.
                    ' Its value is label(tail) - reducedCost.
                    bestArc = -bestArc
                    If state.predictedSums(bestArc) = 0 Then
                        secondValue = state.SecondBestValue(pathEnd)
                        GoTo CheckSecondArc
                    End If
                    tailNode = state.StartNode(bestArc)
                    bestValue = state.NodeLabel(tailNode) - state.ReducedCost(bestArc)
                    If currentPrice >= bestValue Then
                        If state.Marked(tailNode) <> 0 Then
                            GoTo RepricePath
                        End If
                        pathEnd = tailNode
                        state.PredArc(pathEnd) = -bestArc
                        state.Marked(pathEnd) = -1
                        If state.Supply(pathEnd) <= 0 Then
                            GoTo RelabelStart
                        End If
                        GoTo PushFlow
                    End If
' The cached best arc can no longer be followed. If its new value is still no larger than the
' cached second value, it remains the minimum and only the price changes.
CompareSecond:
                    secondValue = state.SecondBestValue(pathEnd)
                    If bestValue <= secondValue Then
                        GoTo UpdatePrice
                    End If
' The cached second arc is promoted if it is still usable and its value is unchanged; otherwise a
' full rescan is needed.
CheckSecondArc:
                    If secondValue > -state.LargeValue Then
                        bestArc = state.SecondBestArc(pathEnd)
                        If bestArc > 0 Then
                            If state.Capacity(bestArc) = 0 Then
                                GoTo RescanNode
                            End If
                            bestValue = state.NodeLabel(state.EndNode(bestArc)) + state.ReducedCost(bestArc)
                        Else
                            If state.predictedSums(-bestArc) = 0 Then
                                GoTo RescanNode
                            End If
                            bestValue = state.NodeLabel(state.StartNode(-bestArc)) - state.ReducedCost(-bestArc)
                        End If
                        If bestValue = secondValue Then
                            state.SecondBestValue(pathEnd) = -state.LargeValue
                            state.BestArc(pathEnd) = bestArc
                            GoTo UpdatePrice
                        End If
                    End If
' Full rescan of both chains for the smallest and second-smallest values, refreshing BestArc,
' SecondBestArc and SecondBestValue.
RescanNode:
                    state.ScanCount = state.ScanCount + 1
                    bestValue = state.LargeValue
                    secondValue = state.LargeValue
                    arc = state.FirstBalancedOut(pathEnd)
                    Do While arc > 0
                        candidate = state.NodeLabel(state.EndNode(arc)) + state.ReducedCost(arc)
                        If candidate < secondValue Then
                            If candidate < bestValue Then
                                secondValue = bestValue
                                bestValue = candidate
                                secondArc = bestArc
                                bestArc = arc
                            Else
                                secondValue = candidate
                                secondArc = arc
                            End If
                        End If
                        arc = state.NextBalancedOut(arc)
                    Loop
                    arc = state.FirstBalancedIn(pathEnd)
                    Do While arc > 0
                        candidate = state.NodeLabel(state.StartNode(arc)) - state.ReducedCost(arc)
                        If candidate < secondValue Then
                            If candidate < bestValue Then
                                secondValue = bestValue
                                bestValue = candidate
                                secondArc = bestArc
                                bestArc = -arc
                            Else
                                secondValue = candidate
                                secondArc = -arc
                            End If
                        End If
                        arc = state.NextBalancedIn(arc)
                    Loop
                    state.SecondBestValue(pathEnd) = secondValue
                    state.SecondBestArc(pathEnd) = secondArc
                    state.BestArc(pathEnd) = bestArc
' For the ring head, the new price is the best value plus epsilon; the head stays in the ring and
' the next node is taken. If the price before this update had reached LargeValue, the problem is
' marked infeasible.
UpdatePrice:
                    If pathEnd = queueHead Then
                        state.NodeLabel(pathEnd) = bestValue + epsilon
                        If currentPrice >= state.LargeValue Then
                            state.Feasible = 0
                        End If
                        state.Marked(queueHead) = 0
                        queueTail = queueHead
                        queueHead = state.QueueNext(queueHead)
                        Continue While
                    End If
                    ' parentValue is the price pathEnd would need for its PredArc to stay
                    ' followable from the parent.
                    parentArc = state.PredArc(pathEnd)
                    If parentArc > 0 Then
                        parentNode = state.StartNode(parentArc)
                        parentValue = state.NodeLabel(parentNode) - state.ReducedCost(parentArc)
                    Else
                        parentNode = state.EndNode(-parentArc)
                        parentValue = state.NodeLabel(parentNode) + state.ReducedCost(-parentArc)
                    End If
                    ' If the parent's bound still allows it, pathEnd takes best + epsilon or
                    ' parentValue, whichever is lower, and the path advances along the best arc.
                    If parentValue > bestValue Then
                        If parentValue >= bestValue + epsilon Then
                            state.NodeLabel(pathEnd) = bestValue + epsilon
                        Else
                            state.NodeLabel(pathEnd) = parentValue
                        End If
                        If bestArc > 0 Then
                            headNode = state.EndNode(bestArc)
                            If state.Marked(headNode) <> 0 Then
                                GoTo RepricePath
                            End If
                            pathEnd = headNode
                        Else
                            tailNode = state.StartNode(-bestArc)
                            If state.Marked(tailNode) <> 0 Then
                                GoTo RepricePath
                            End If
                            pathEnd = tailNode
                        End If
                        state.PredArc(pathEnd) = bestArc
                        state.Marked(pathEnd) = -1
                        If state.Supply(pathEnd) > 0 Then
                            GoTo PushFlow
                        End If
                        AppHelpers.Tick()
                        GoTo RelabelStart
                    End If
                    ' Otherwise pathEnd is priced at best + epsilon and leaves the path, and the
                    ' parent is re-examined with a value recomputed from pathEnd's new price.
                    state.NodeLabel(pathEnd) = bestValue + epsilon
                    state.Marked(pathEnd) = 0
                    pathEnd = parentNode
                    If parentNode <> queueHead AndAlso bestValue <= currentPrice + epsilon Then
                        GoTo PushFlow
                    End If
                    currentPrice = state.NodeLabel(pathEnd)
                    bestArc = parentArc
                    ' Through a leaving PredArc, the parent's candidate value is pathEnd's new
                    ' price plus reducedCost; through an entering one, it is the new price minus
                    ' reducedCost.
                    If parentArc > 0 Then
                        bestValue = bestValue + epsilon + state.ReducedCost(parentArc)
                        GoTo CompareSecond
                    End If
                    bestValue = bestValue + epsilon - state.ReducedCost(-parentArc)
                    GoTo CompareSecond
' A loop was found. Walking back from pathEnd, nodes leave the path while their PredArc is exactly
' epsilon-tight, meaning the parent's price equals the node's price ± reducedCost + epsilon.
' Reaching the ring head this way means the path can be pushed as it is.
RepricePath:
                    node = pathEnd
                    Do
                        If node = queueHead Then
                            GoTo PushFlow
                        End If
                        state.Marked(node) = 0
                        parentArc = state.PredArc(node)
                        If parentArc > 0 Then
                            parentNode = state.StartNode(parentArc)
                            If state.NodeLabel(parentNode) <> state.NodeLabel(node) + state.ReducedCost(parentArc) + epsilon Then
                                Exit Do
                            End If
                            node = parentNode
                        Else
                            parentNode = state.EndNode(-parentArc)
                            If state.NodeLabel(parentNode) <> state.NodeLabel(node) - state.ReducedCost(-parentArc) + epsilon Then
                                Exit Do
                            End If
                            node = parentNode
                        End If
                    Loop
                    ' The first parent that is not tight is rescanned and repriced, and the path
                    ' is cut back to that parent's own predecessor.
                    state.ScanCount = state.ScanCount + 1
                    bestValue = state.LargeValue
                    secondValue = state.LargeValue
                    arc = state.FirstBalancedOut(parentNode)
                    Do While arc > 0
                        candidate = state.NodeLabel(state.EndNode(arc)) + state.ReducedCost(arc)
                        If candidate < secondValue Then
                            If candidate < bestValue Then
                                secondValue = bestValue
                                bestValue = candidate
                                secondArc = bestArc
                                bestArc = arc
                            Else
                                secondValue = candidate
                                secondArc = arc
                            End If
                        End If
                        arc = state.NextBalancedOut(arc)
                    Loop
                    arc = state.FirstBalancedIn(parentNode)
                    Do While arc > 0
                        candidate = state.NodeLabel(state.StartNode(arc)) - state.ReducedCost(arc)
                        If candidate < secondValue Then
                            If candidate < bestValue Then
                                secondValue = bestValue
                                bestValue = candidate
                                secondArc = bestArc
                                bestArc = -arc
                            Else
                                secondValue = candidate
                                secondArc = -arc
                            End If
                        End If
                        arc = state.NextBalancedIn(arc)
                    Loop
                    state.SecondBestValue(parentNode) = secondValue
                    state.SecondBestArc(parentNode) = secondArc
                    state.BestArc(parentNode) = bestArc
                    state.NodeLabel(parentNode) = bestValue + epsilon
                    ' If the repriced node or its predecessor is the ring head, the head is
                    ' rotated instead of pushing.
                    If parentNode = queueHead Then
                        queueTail = queueHead
                        state.Marked(queueHead) = 0
                        queueHead = state.QueueNext(queueHead)
                        Continue While
                    End If
                    state.Marked(parentNode) = 0
                    parentArc = state.PredArc(parentNode)
                    If parentArc > 0 Then
                        pathEnd = state.StartNode(parentArc)
                    Else
                        pathEnd = state.EndNode(-parentArc)
                    End If
                    If pathEnd = queueHead Then
                        queueTail = queueHead
                        state.Marked(queueHead) = 0
                        queueHead = state.QueueNext(queueHead)
                        Continue While
                    End If
' Pushes along BestArc links from the ring head to pathEnd. amount starts at the head's shortfall
' and is cut to each arc's room or flow, then to pathEnd's Supply if that is positive. Example: a
' head at -5, arcs with room 3 and 4, and pathEnd Supply 2 give 5 → 3 → 3 → 2.
PushFlow:
                    amount = -state.Supply(queueHead)
                    node = queueHead
                    Do
                        bestArc = state.BestArc(node)
                        state.Marked(node) = 0
                        If bestArc > 0 Then
                            node = state.EndNode(bestArc)
                            If amount > state.Capacity(bestArc) Then
                                amount = state.Capacity(bestArc)
                            End If
                        Else
                            node = state.StartNode(-bestArc)
                            If amount > state.predictedSums(-bestArc) Then
                                amount = state.predictedSums(-bestArc)
                            End If
                        End If
                    Loop While node <> pathEnd
                    state.Marked(pathEnd) = 0
                    If state.Supply(pathEnd) > 0 AndAlso amount > state.Supply(pathEnd) Then
                        amount = state.Supply(pathEnd)
                    End If
                    node = queueHead
                    Do
                        bestArc = state.BestArc(node)
                        If bestArc > 0 Then
                            headNode = state.EndNode(bestArc)
                            ' A leaving arc that gets its first flow becomes usable backward from
                            ' its head, so it joins the head's in chain and may improve the head's
                            ' second-best cache.
                            If state.predictedSums(bestArc) = 0 Then
                                state.NextBalancedIn(bestArc) = state.FirstBalancedIn(headNode)
                                state.FirstBalancedIn(headNode) = bestArc
                                candidate = state.NodeLabel(node) - state.ReducedCost(bestArc)
                                If state.SecondBestValue(headNode) > candidate Then
                                    state.SecondBestValue(headNode) = candidate
                                    state.SecondBestArc(headNode) = -bestArc
                                End If
                            End If
                            state.predictedSums(bestArc) = state.predictedSums(bestArc) + amount
                            state.Capacity(bestArc) = state.Capacity(bestArc) - amount
                            ' A full arc leaves its tail's out chain; the chain is searched from
                            ' the front to unlink it.
                            If state.Capacity(bestArc) = 0 Then
                                saturatedCount = saturatedCount + 1
                                arc = state.FirstBalancedOut(node)
                                If arc = bestArc Then
                                    state.FirstBalancedOut(node) = state.NextBalancedOut(arc)
                                Else
                                    prevArc = arc
                                    arc = state.NextBalancedOut(arc)
                                    Do While arc > 0
                                        If arc = bestArc Then
                                            state.NextBalancedOut(prevArc) = state.NextBalancedOut(arc)
                                            Exit Do
                                        End If
                                        prevArc = arc
                                        arc = state.NextBalancedOut(arc)
                                    Loop
                                End If
                            End If
                            node = headNode
                        Else
                            ' Backward arcs are handled the same way with the roles swapped: room
                            ' comes back, flow is spent, and an emptied arc leaves the in chain.
                            bestArc = -bestArc
                            tailNode = state.StartNode(bestArc)
                            If state.Capacity(bestArc) = 0 Then
                                state.NextBalancedOut(bestArc) = state.FirstBalancedOut(tailNode)
                                state.FirstBalancedOut(tailNode) = bestArc
                                candidate = state.NodeLabel(node) + state.ReducedCost(bestArc)
                                If state.SecondBestValue(tailNode) > candidate Then
                                    state.SecondBestValue(tailNode) = candidate
                                    state.SecondBestArc(tailNode) = bestArc
                                End If
                            End If
                            state.Capacity(bestArc) = state.Capacity(bestArc) + amount
                            state.predictedSums(bestArc) = state.predictedSums(bestArc) - amount
                            If state.predictedSums(bestArc) = 0 Then
                                saturatedCount = saturatedCount + 1
                                arc = state.FirstBalancedIn(node)
                                If arc = bestArc Then
                                    state.FirstBalancedIn(node) = state.NextBalancedIn(arc)
                                Else
                                    prevArc = arc
                                    arc = state.NextBalancedIn(arc)
                                    Do While arc > 0
                                        If arc = bestArc Then
                                            state.NextBalancedIn(prevArc) = state.NextBalancedIn(arc)
                                            Exit Do
                                        End If
                                        prevArc = arc
                                        arc = state.NextBalancedIn(arc)
                                    Loop
                                End If
                            End If
                            node = tailNode
                        End If
                    Loop While node <> pathEnd
                    ' The head's shortfall falls and pathEnd's Supply drops by the pushed amount.
                    state.Supply(pathEnd) = state.Supply(pathEnd) - amount
                    state.Supply(queueHead) = state.Supply(queueHead) + amount
                    ' If pathEnd now has flow to push and is out of the ring, it is queued. It
                    ' goes right after the head when its price is at least that of the node after
                    ' the head and the head is not alone; otherwise it goes at the tail.
                    If state.Supply(pathEnd) < threshold AndAlso state.QueueNext(pathEnd) = 0 Then
                        nextInQueue = state.QueueNext(queueHead)
                        If state.NodeLabel(pathEnd) >= state.NodeLabel(nextInQueue) And Not (queueHead = nextInQueue) Then
                            state.QueueNext(queueHead) = pathEnd
                            state.QueueNext(pathEnd) = nextInQueue
                        Else
                            state.QueueNext(queueTail) = pathEnd
                            state.QueueNext(pathEnd) = queueHead
                            queueTail = pathEnd
                        End If
                    End If
                    ' The head is not yet settled, so it is rotated to the tail and the loop
                    ' continues.
                    If state.Supply(queueHead) < threshold Then
                        queueTail = queueHead
                        queueHead = state.QueueNext(queueHead)
                        Continue While
                    End If
                End If
                ' The head is settled and leaves the ring (QueueNext 0). A head that points at
                ' itself was the last member, and the pass ends.
                nextInQueue = state.QueueNext(queueHead)
                If queueHead = nextInQueue Then
                    Exit While
                End If
                state.QueueNext(queueHead) = 0
                state.QueueNext(queueTail) = nextInQueue
                queueHead = nextInQueue
            End While

            ' Epsilon shrinks by divisor, but never below 1; once epsilon is 1, threshold is fixed
            ' at 0.
            epsilon = CInt(Int(epsilon / divisor))
            If epsilon < 1 Then
                epsilon = 1
            End If
            threshold = CInt(Int(threshold / divisor))
            If epsilon = 1 Then
                threshold = 0
            End If
            ' A pass that cleared ScalingMode is the last one.
            If state.ScalingMode <> 1 Then
                Exit Do
            End If
            ' Before another pass, flows are matched to the smaller epsilon. Arcs whose tail price
            ' exceeds head price + reducedCost + epsilon are filled, and those whose tail price is
            ' below head price + reducedCost - epsilon are emptied.
            For arc = 1 To state.ArcCount
                tailNode = state.StartNode(arc)
                headNode = state.EndNode(arc)
                tailPrice = state.NodeLabel(tailNode)
                headPrice = state.NodeLabel(headNode)
                If tailPrice > headPrice + epsilon + state.ReducedCost(arc) Then
                    capValue = state.Capacity(arc)
                    If capValue > 0 Then
                        state.Supply(tailNode) = state.Supply(tailNode) + capValue
                        state.Supply(headNode) = state.Supply(headNode) - capValue
                        state.predictedSums(arc) = state.predictedSums(arc) + capValue
                        state.Capacity(arc) = 0
                    End If
                ElseIf tailPrice < headPrice - epsilon + state.ReducedCost(arc) Then
                    flowAmount = state.predictedSums(arc)
                    If flowAmount > 0 Then
                        state.Supply(tailNode) = state.Supply(tailNode) - flowAmount
                        state.Supply(headNode) = state.Supply(headNode) + flowAmount
                        state.predictedSums(arc) = 0
                        state.Capacity(arc) = state.Capacity(arc) + flowAmount
                    End If
                End If
            Next arc
        Loop

        ' Restores the ScalingMode value under which RunOptimization called this routine.
        state.ScalingMode = 1
        For arc = 1 To state.ArcCount
            tailNode = state.StartNode(arc)
            headNode = state.EndNode(arc)
            ' Folds prices into reduced costs as reducedCost + label(head) - label(tail). Arcs
            ' that turn negative are filled and those that turn positive are emptied, so
            ' RunOptimization starts with the sign rule met. Example: reduced cost 5, head price
            ' -3 and tail price 4 give -2, so the arc is filled.
            newReduced = state.ReducedCost(arc) + state.NodeLabel(headNode) - state.NodeLabel(tailNode)
            If newReduced < 0 Then
                capValue = state.Capacity(arc)
                If capValue > 0 Then
                    state.Supply(tailNode) = state.Supply(tailNode) + capValue
                    state.Supply(headNode) = state.Supply(headNode) - capValue
                    state.predictedSums(arc) = state.predictedSums(arc) + capValue
                    state.Capacity(arc) = 0
                End If
            ElseIf newReduced > 0 Then
                flowAmount = state.predictedSums(arc)
                If flowAmount > 0 Then
                    state.Supply(tailNode) = state.Supply(tailNode) - flowAmount
                    state.Supply(headNode) = state.Supply(headNode) + flowAmount
                    state.predictedSums(arc) = 0
                    state.Capacity(arc) = state.Capacity(arc) + flowAmount
                End If
            End If
            state.ReducedCost(arc) = newReduced
        Next arc
    End Sub

    ''' <summary>
    ''' Price step on the scanned part of a tree whose root has positive Supply, called from
    ''' RunOptimization's tree scan. Every arc crossing between scanned and unscanned nodes goes
    ''' into SaveList (leaving arcs positive, entering arcs negated). Balanced crossing room not yet
    ''' in capSum is added, and delta becomes the smallest step that balances another crossing arc.
    ''' Then the routine does one of three things: asks the caller to augment, takes one step and
    ''' grows the tree, or keeps stepping while settling flows until capSum exceeds treeSupply or no
    ''' step remains (pivotStatus 0).
    ''' </summary>
    Public Sub PivotForward(ByRef treeSupply As Integer, ByRef capSum As Integer, ByRef treeSize As Integer, ByRef pivotStatus As Integer, ByRef augmentFlag As Integer, ByRef treePos As Integer, ByRef currentNode As Integer, ByRef prevNode As Integer, ByRef state As FlowTypes.FlowState, ByRef panel As BRAVATRO.PanelFrm)

        Dim arc As Integer
        Dim delta As Integer = state.LargeValue
        Dim addedCap As Integer = 0
        Dim k, node, zeroCount, treeNode, otherNode As Integer
        Dim listCount As Integer = 0
        Dim cost As Integer
        Dim oldCost, amount, endNode As Integer

        ' The crossing arcs are collected from whichever side is smaller: the scanned tree nodes
        ' when at most half the nodes are scanned, otherwise all unscanned nodes.
        If treePos <= state.NodeCount / 2 Then
            For k = 1 To treePos
                treeNode = state.NodeLabel(k)
                arc = state.FirstOut(treeNode)
                Do While arc > 0
                    otherNode = state.EndNode(arc)
                    If state.Scanned(otherNode) = 0 Then
                        listCount = listCount + 1
                        state.SaveList(listCount) = arc
                        cost = state.ReducedCost(arc)
                        ' A balanced crossing arc adds to addedCap unless it is the arc that
                        ' brought its far end into the tree, whose amount capSum already holds.
                        If cost = 0 And state.PredArc(otherNode) <> arc Then
                            addedCap = addedCap + state.predictedSums(arc)
                        End If
                        ' Candidates for delta: leaving arcs with negative reduced cost, by
                        ' magnitude, and entering arcs with positive reduced cost.
                        If cost < 0 And cost > -delta Then
                            delta = -cost
                        End If
                    End If
                    arc = state.NextOut(arc)
                Loop
                arc = state.FirstIn(treeNode)
                Do While arc > 0
                    otherNode = state.StartNode(arc)
                    If state.Scanned(otherNode) = 0 Then
                        listCount = listCount + 1
                        state.SaveList(listCount) = -arc
                        cost = state.ReducedCost(arc)
                        If cost = 0 And state.PredArc(otherNode) <> -arc Then
                            addedCap = addedCap + state.Capacity(arc)
                        End If
                        If cost > 0 And cost < delta Then
                            delta = cost
                        End If
                    End If
                    arc = state.NextIn(arc)
                Loop
            Next k
        Else
            ' The same collection seen from the unscanned side: an entering arc of an unscanned
            ' node that comes from a scanned node is a leaving crossing arc, so it is stored
            ' positive.
            For treeNode = 1 To state.NodeCount
                If state.Scanned(treeNode) = 0 Then
                    arc = state.FirstIn(treeNode)
                    Do While arc > 0
                        otherNode = state.StartNode(arc)
                        If state.Scanned(otherNode) <> 0 Then
                            listCount = listCount + 1
                            state.SaveList(listCount) = arc
                            cost = state.ReducedCost(arc)
                            If cost = 0 And state.PredArc(treeNode) <> arc Then
                                addedCap = addedCap + state.predictedSums(arc)
                            End If
                            If cost < 0 And cost > -delta Then
                                delta = -cost
                            End If
                        End If
                        arc = state.NextIn(arc)
                    Loop
                    arc = state.FirstOut(treeNode)
                    Do While arc > 0
                        otherNode = state.EndNode(arc)
                        If state.Scanned(otherNode) <> 0 Then
                            listCount = listCount + 1
                            state.SaveList(listCount) = -arc
                            cost = state.ReducedCost(arc)
                            If cost = 0 And state.PredArc(treeNode) <> -arc Then
                                addedCap = addedCap + state.Capacity(arc)
                            End If
                            If cost > 0 And cost < delta Then
                                delta = cost
                            End If
                        End If
                        arc = state.NextOut(arc)
                    Loop
                End If
            Next treeNode
        End If

        ' If the balanced crossing room already covers treeSupply and augmenting is off, no price
        ' step is needed, and the caller is told to augment.
        If augmentFlag = 0 And capSum + addedCap >= treeSupply Then
            augmentFlag = -1
            Return
        End If

        capSum = capSum + addedCap

        While True
            ' No crossing arc can become balanced.
            If delta = state.LargeValue Then
                pivotStatus = 0
                Return
            End If
            ' Augmenting mode: one step with no flow changes. Crossing arcs that become balanced
            ' are linked into their chains where their link is negative, and their far ends join
            ' the tree so the caller's scan can reach them.
            If augmentFlag <> 0 Then
                For k = 1 To listCount
                    arc = state.SaveList(k)
                    If arc > 0 Then
                        state.ReducedCost(arc) = state.ReducedCost(arc) + delta
                        If state.ReducedCost(arc) = 0 Then
                            otherNode = state.EndNode(arc)
                            If state.NextBalancedOut(arc) < 0 Then
                                state.NextBalancedOut(arc) = state.FirstBalancedOut(state.StartNode(arc))
                                state.FirstBalancedOut(state.StartNode(arc)) = arc
                            End If
                            If state.NextBalancedIn(arc) < 0 Then
                                state.NextBalancedIn(arc) = state.FirstBalancedIn(otherNode)
                                state.FirstBalancedIn(otherNode) = arc
                            End If
                            If state.Marked(otherNode) = 0 Then
                                state.PredArc(otherNode) = arc
                                treeSize = treeSize + 1
                                state.NodeLabel(treeSize) = otherNode
                                state.Marked(otherNode) = -1
                            End If
                        End If
                    Else
                        arc = -arc
                        state.ReducedCost(arc) = state.ReducedCost(arc) - delta
                        If state.ReducedCost(arc) = 0 Then
                            otherNode = state.StartNode(arc)
                            If state.NextBalancedOut(arc) < 0 Then
                                state.NextBalancedOut(arc) = state.FirstBalancedOut(otherNode)
                                state.FirstBalancedOut(otherNode) = arc
                            End If
                            If state.NextBalancedIn(arc) < 0 Then
                                state.NextBalancedIn(arc) = state.FirstBalancedIn(state.EndNode(arc))
                                state.FirstBalancedIn(state.EndNode(arc)) = arc
                            End If
                            If state.Marked(otherNode) = 0 Then
                                state.PredArc(otherNode) = -arc
                                treeSize = treeSize + 1
                                state.NodeLabel(treeSize) = otherNode
                                state.Marked(otherNode) = -1
                            End If
                        End If
                    End If
                Next k
                Return
            End If

            ' Settling mode: before each step, crossing arcs that are balanced are settled so the
            ' sign rule holds after it. Leaving arcs are emptied and entering arcs filled, and
            ' both endpoints' Supply change and are queued in the ring before currentNode.
            zeroCount = 0
            For k = 1 To listCount
                arc = state.SaveList(k)
                If arc > 0 Then
                    oldCost = state.ReducedCost(arc)
                    If oldCost = 0 Then
                        amount = state.predictedSums(arc)
                        endNode = state.StartNode(arc)
                        state.Supply(endNode) = state.Supply(endNode) - amount
                        If state.QueueNext(endNode) = 0 Then
                            state.QueueNext(prevNode) = endNode
                            state.QueueNext(endNode) = currentNode
                            prevNode = endNode
                        End If
                        endNode = state.EndNode(arc)
                        state.Supply(endNode) = state.Supply(endNode) + amount
                        If state.QueueNext(endNode) = 0 Then
                            state.QueueNext(prevNode) = endNode
                            state.QueueNext(endNode) = currentNode
                            prevNode = endNode
                        End If
                        state.Capacity(arc) = state.Capacity(arc) + amount
                        state.predictedSums(arc) = 0
                    End If
                    ' The shifted cost is stored. An arc that becomes balanced adds its usable
                    ' amount to capSum and is saved in PredArc(1..zeroCount), which serves as a
                    ' scratch list here.
                    state.ReducedCost(arc) = oldCost + delta
                    If state.ReducedCost(arc) = 0 Then
                        capSum = capSum + state.predictedSums(arc)
                        zeroCount = zeroCount + 1
                        state.PredArc(zeroCount) = arc
                    End If
                Else
                    arc = -arc
                    oldCost = state.ReducedCost(arc)
                    If oldCost = 0 Then
                        amount = state.Capacity(arc)
                        endNode = state.StartNode(arc)
                        state.Supply(endNode) = state.Supply(endNode) + amount
                        If state.QueueNext(endNode) = 0 Then
                            state.QueueNext(prevNode) = endNode
                            state.QueueNext(endNode) = currentNode
                            prevNode = endNode
                        End If
                        endNode = state.EndNode(arc)
                        state.Supply(endNode) = state.Supply(endNode) - amount
                        If state.QueueNext(endNode) = 0 Then
                            state.QueueNext(prevNode) = endNode
                            state.QueueNext(endNode) = currentNode
                            prevNode = endNode
                        End If
                        state.predictedSums(arc) = state.predictedSums(arc) + amount
                        state.Capacity(arc) = 0
                    End If
                    state.ReducedCost(arc) = oldCost - delta
                    If state.ReducedCost(arc) = 0 Then
                        capSum = capSum + state.Capacity(arc)
                        zeroCount = zeroCount + 1
                        state.PredArc(zeroCount) = arc
                    End If
                End If
            Next k

            ' Steps again while capSum does not exceed treeSupply and another breakpoint exists.
            ' If capSum is short and no breakpoint exists, the next round reports pivotStatus 0.
            If capSum <= treeSupply Then
                delta = state.LargeValue
                For k = 1 To listCount
                    arc = state.SaveList(k)
                    If arc > 0 Then
                        cost = state.ReducedCost(arc)
                        If cost < 0 And cost > -delta Then
                            delta = -cost
                        End If
                    Else
                        arc = -arc
                        cost = state.ReducedCost(arc)
                        If cost > 0 And cost < delta Then
                            delta = cost
                        End If
                    End If
                Next k
                If delta <> state.LargeValue Or capSum < treeSupply Then
                    Continue While
                End If
            End If
            Exit While
        End While

        ' Links the arcs balanced by the steps into their chains where they are not linked yet
        ' (link -1).
        For k = 1 To zeroCount
            arc = state.PredArc(k)
            If state.NextBalancedIn(arc) = -1 Then
                node = state.EndNode(arc)
                state.NextBalancedIn(arc) = state.FirstBalancedIn(node)
                state.FirstBalancedIn(node) = arc
            End If
            If state.NextBalancedOut(arc) = -1 Then
                node = state.StartNode(arc)
                state.NextBalancedOut(arc) = state.FirstBalancedOut(node)
                state.FirstBalancedOut(node) = arc
            End If
        Next k

    End Sub

    ''' <summary>
    ''' Mirror of PivotForward for a tree whose root has negative Supply. Crossing entering arcs are
    ''' stored positive and leaving arcs negated, room is compared with -treeSupply, and settled
    ''' flows move the other way.
    ''' </summary>
    Public Sub PivotBackward(ByRef treeSupply As Integer, ByRef capSum As Integer, ByRef treeSize As Integer, ByRef pivotStatus As Integer, ByRef augmentFlag As Integer, ByRef treePos As Integer, ByRef currentNode As Integer, ByRef prevNode As Integer, ByRef state As FlowTypes.FlowState, ByRef panel As BRAVATRO.PanelFrm)

        Dim arc As Integer
        Dim delta As Integer = state.LargeValue
        Dim addedCap As Integer = 0
        Dim k, node, zeroCount, treeNode, otherNode As Integer
        Dim listCount As Integer = 0
        Dim cost As Integer
        Dim oldCost, amount, endNode As Integer

        ' As in PivotForward, the crossing set is collected from the smaller side.
        If treePos <= state.NodeCount / 2 Then
            For k = 1 To treePos
                treeNode = state.NodeLabel(k)
                arc = state.FirstIn(treeNode)
                Do While arc > 0
                    otherNode = state.StartNode(arc)
                    If state.Scanned(otherNode) = 0 Then
                        listCount = listCount + 1
                        state.SaveList(listCount) = arc
                        cost = state.ReducedCost(arc)
                        If cost = 0 And state.PredArc(otherNode) <> arc Then
                            addedCap = addedCap + state.predictedSums(arc)
                        End If
                        If cost < 0 And cost > -delta Then
                            delta = -cost
                        End If
                    End If
                    arc = state.NextIn(arc)
                Loop
                arc = state.FirstOut(treeNode)
                Do While arc > 0
                    otherNode = state.EndNode(arc)
                    If state.Scanned(otherNode) = 0 Then
                        listCount = listCount + 1
                        state.SaveList(listCount) = -arc
                        cost = state.ReducedCost(arc)
                        If cost = 0 And state.PredArc(otherNode) <> -arc Then
                            addedCap = addedCap + state.Capacity(arc)
                        End If
                        If cost > 0 And cost < delta Then
                            delta = cost
                        End If
                    End If
                    arc = state.NextOut(arc)
                Loop
            Next k
        Else
            For treeNode = 1 To state.NodeCount
                ' Scanned holds 0 or -1, so testing for a value other than -1 selects unscanned
                ' nodes, just as testing for 0 does in PivotForward.
                If state.Scanned(treeNode) <> -1 Then
                    arc = state.FirstOut(treeNode)
                    Do While arc > 0
                        otherNode = state.EndNode(arc)
                        If state.Scanned(otherNode) = -1 Then
                            listCount = listCount + 1
                            state.SaveList(listCount) = arc
                            cost = state.ReducedCost(arc)
                            If cost = 0 And state.PredArc(treeNode) <> arc Then
                                addedCap = addedCap + state.predictedSums(arc)
                            End If
                            If cost < 0 And cost > -delta Then
                                delta = -cost
                            End If
                        End If
                        arc = state.NextOut(arc)
                    Loop
                    arc = state.FirstIn(treeNode)
                    Do While arc > 0
                        otherNode = state.StartNode(arc)
                        If state.Scanned(otherNode) = -1 Then
                            listCount = listCount + 1
                            state.SaveList(listCount) = -arc
                            cost = state.ReducedCost(arc)
                            If cost = 0 And state.PredArc(treeNode) <> -arc Then
                                addedCap = addedCap + state.Capacity(arc)
                            End If
                            If cost > 0 And cost < delta Then
                                delta = cost
                            End If
                        End If
                        arc = state.NextIn(arc)
                    Loop
                End If
            Next treeNode
        End If

        ' Room is compared with -treeSupply, the positive size of the tree's shortfall.
        If augmentFlag = 0 And capSum + addedCap >= -treeSupply Then
            augmentFlag = -1
            Return
        End If

        capSum = capSum + addedCap

        While True
            If delta = state.LargeValue Then
                pivotStatus = 0
                Return
            End If
            ' Augmenting mode is tested here as -1, the only nonzero value RunOptimization and
            ' this routine assign to augmentFlag.
            If augmentFlag = -1 Then
                For k = 1 To listCount
                    arc = state.SaveList(k)
                    If arc > 0 Then
                        state.ReducedCost(arc) = state.ReducedCost(arc) + delta
                        If state.ReducedCost(arc) = 0 Then
                            otherNode = state.StartNode(arc)
                            If state.NextBalancedOut(arc) < 0 Then
                                state.NextBalancedOut(arc) = state.FirstBalancedOut(otherNode)
                                state.FirstBalancedOut(otherNode) = arc
                            End If
                            If state.NextBalancedIn(arc) < 0 Then
                                state.NextBalancedIn(arc) = state.FirstBalancedIn(state.EndNode(arc))
                                state.FirstBalancedIn(state.EndNode(arc)) = arc
                            End If
                            If state.Marked(otherNode) = 0 Then
                                state.PredArc(otherNode) = arc
                                treeSize = treeSize + 1
                                state.NodeLabel(treeSize) = otherNode
                                state.Marked(otherNode) = -1
                            End If
                        End If
                    Else
                        arc = -arc
                        state.ReducedCost(arc) = state.ReducedCost(arc) - delta
                        If state.ReducedCost(arc) = 0 Then
                            otherNode = state.EndNode(arc)
                            If state.NextBalancedOut(arc) < 0 Then
                                state.NextBalancedOut(arc) = state.FirstBalancedOut(state.StartNode(arc))
                                state.FirstBalancedOut(state.StartNode(arc)) = arc
                            End If
                            If state.NextBalancedIn(arc) < 0 Then
                                state.NextBalancedIn(arc) = state.FirstBalancedIn(otherNode)
                                state.FirstBalancedIn(otherNode) = arc
                            End If
                            If state.Marked(otherNode) = 0 Then
                                state.PredArc(otherNode) = -arc
                                treeSize = treeSize + 1
                                state.NodeLabel(treeSize) = otherNode
                                state.Marked(otherNode) = -1
                            End If
                        End If
                    End If
                Next k
                Return
            End If

            ' Settling mode as in PivotForward, except that entering arcs (positive entries) are
            ' emptied and leaving arcs filled.
            zeroCount = 0
            For k = 1 To listCount
                arc = state.SaveList(k)
                If arc > 0 Then
                    oldCost = state.ReducedCost(arc)
                    If oldCost = 0 Then
                        amount = state.predictedSums(arc)
                        endNode = state.StartNode(arc)
                        state.Supply(endNode) = state.Supply(endNode) - amount
                        If state.QueueNext(endNode) = 0 Then
                            state.QueueNext(prevNode) = endNode
                            state.QueueNext(endNode) = currentNode
                            prevNode = endNode
                        End If
                        endNode = state.EndNode(arc)
                        state.Supply(endNode) = state.Supply(endNode) + amount
                        If state.QueueNext(endNode) = 0 Then
                            state.QueueNext(prevNode) = endNode
                            state.QueueNext(endNode) = currentNode
                            prevNode = endNode
                        End If
                        state.Capacity(arc) = state.Capacity(arc) + amount
                        state.predictedSums(arc) = 0
                    End If
                    state.ReducedCost(arc) = oldCost + delta
                    If state.ReducedCost(arc) = 0 Then
                        capSum = capSum + state.predictedSums(arc)
                        zeroCount = zeroCount + 1
                        state.PredArc(zeroCount) = arc
                    End If
                Else
                    arc = -arc
                    oldCost = state.ReducedCost(arc)
                    If oldCost = 0 Then
                        amount = state.Capacity(arc)
                        endNode = state.StartNode(arc)
                        state.Supply(endNode) = state.Supply(endNode) + amount
                        If state.QueueNext(endNode) = 0 Then
                            state.QueueNext(prevNode) = endNode
                            state.QueueNext(endNode) = currentNode
                            prevNode = endNode
                        End If
                        endNode = state.EndNode(arc)
                        state.Supply(endNode) = state.Supply(endNode) - amount
                        If state.QueueNext(endNode) = 0 Then
                            state.QueueNext(prevNode) = endNode
                            state.QueueNext(endNode) = currentNode
                            prevNode = endNode
                        End If
                        state.predictedSums(arc) = state.predictedSums(arc) + amount
                        state.Capacity(arc) = 0
                    End If
                    state.ReducedCost(arc) = oldCost - delta
                    If state.ReducedCost(arc) = 0 Then
                        capSum = capSum + state.Capacity(arc)
                        zeroCount = zeroCount + 1
                        state.PredArc(zeroCount) = arc
                    End If
                End If
            Next k

            ' Stepping continues while capSum does not exceed the shortfall and a breakpoint
            ' remains.
            If capSum <= -treeSupply Then
                delta = state.LargeValue
                For k = 1 To listCount
                    arc = state.SaveList(k)
                    If arc > 0 Then
                        cost = state.ReducedCost(arc)
                        If cost < 0 And cost > -delta Then
                            delta = -cost
                        End If
                    Else
                        arc = -arc
                        cost = state.ReducedCost(arc)
                        If cost > 0 And cost < delta Then
                            delta = cost
                        End If
                    End If
                Next k
                If delta <> state.LargeValue Or capSum < -treeSupply Then
                    Continue While
                End If
            End If
            Exit While
        End While

        ' Links the newly balanced arcs into their chains where they are not linked yet.
        For k = 1 To zeroCount
            arc = state.PredArc(k)
            If state.NextBalancedIn(arc) = -1 Then
                node = state.EndNode(arc)
                state.NextBalancedIn(arc) = state.FirstBalancedIn(node)
                state.FirstBalancedIn(node) = arc
            End If
            If state.NextBalancedOut(arc) = -1 Then
                node = state.StartNode(arc)
                state.NextBalancedOut(arc) = state.FirstBalancedOut(node)
                state.FirstBalancedOut(node) = arc
            End If
        Next k
    End Sub

    ''' <summary>
    ''' Computes per-variable means and the matrix of summed cross-products of deviations for
    ''' values(variable, observation), skipping cells equal to -1.7E+308. Both are updated one
    ''' observation at a time, so the data is read once. The sums are not divided by any count.
    ''' counts receives the number of values each variable had and must already hold index varCount.
    ''' </summary>
    Public Sub ComputeCovariance(ByRef values(,) As Double, ByRef obsCount As Integer, ByRef varCount As Integer, ByRef covariance(,) As Double, ByRef means() As Double, ByRef counts() As Integer, ByRef panel As BRAVATRO.PanelFrm)

        Dim diff As Double
        Dim v1 As Integer, v2 As Integer, obs As Integer
        ' ReDim without Preserve resets means and covariance to zero, so the sums start fresh.
        ReDim means(varCount)
        ReDim covariance(varCount, varCount)

        ' Observation 1 seeds each mean. If the first value is missing, the mean is 0 and the
        ' count 0; the first real value later gets weight (count - 1) / count = 0 and becomes the
        ' mean at once.
        For v1 = 1 To varCount
            If values(v1, 1) <> -1.7E+308 Then
                means(v1) = values(v1, 1)
                counts(v1) = 1
            Else
                means(v1) = 0.0
                counts(v1) = 0
            End If
        Next v1

        For obs = 2 To obsCount
            For v1 = 1 To varCount
                If values(v1, obs) <> -1.7E+308 Then
                    counts(v1) = counts(v1) + 1
                    ' diff is measured from the mean before this observation is folded in.
                    diff = values(v1, obs) - means(v1)
                    ' A zero deviation would add nothing, so its row of updates is skipped.
                    If diff <> 0.0 Then
                        For v2 = v1 To varCount
                            If values(v2, obs) <> -1.7E+308 Then
                                ' Adds (n - 1)/n · (x1 - mean1)(x2 - mean2), with n the first
                                ' variable's count and both means taken before this observation;
                                ' mean(v2) for v2 > v1 is updated later in this v1 loop. Example
                                ' for one variable with values 2, 4, 6: it adds 2, then 6, for a
                                ' total of 8, the sum of squared deviations from the mean 4.
                                covariance(v1, v2) = covariance(v1, v2) + (counts(v1) - 1.0) * (values(v2, obs) - means(v2)) * diff / counts(v1)
                            End If
                        Next v2
                    End If

                    ' Running mean: the new value moves the mean by its deviation divided by the
                    ' new count.
                    means(v1) = means(v1) + (values(v1, obs) - means(v1)) / counts(v1)
                End If
            Next v1
        Next obs

        ' Only the upper triangle was accumulated, so it is copied to the lower one.
        For v1 = 1 To varCount Step 1
            For v2 = v1 To varCount
                covariance(v2, v1) = covariance(v1, v2)
            Next v2
        Next v1

    End Sub

End Module
End Namespace
