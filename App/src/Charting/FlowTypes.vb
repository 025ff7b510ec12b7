Namespace Charting
Partial Module FlowTypes

    ''' <summary>
    ''' Working state of the network-flow solver: the arcs (StartNode, EndNode, Cost, Capacity), node
    ''' supplies, the linked in/out lists and the relaxation bookkeeping. Each array has a matching
    ''' ...Size field giving its upper bound; predictedSums(arc) holds the arc's flow.
    ''' </summary>
    Public Structure FlowState
        Public ArcCount As Integer
        Public AugmentCount As Integer
        Public Feasible As Integer
        Public IterationCount As Integer
        Public IterationLimit As Integer
        Public LargeValue As Integer
        Public MaxIterations As Integer
        Public NodeCount As Integer
        Public PivotCount As Integer
        Public PivotLimit As Integer
        Public RelabelCount As Integer
        Public ScalingMode As Integer
        Public ScanCount As Integer
        Public TreeCount As Integer
        Public WarmStart As Integer
        Public StatusText As String
        Public BestArc() As Integer
        Public BestArcSize As Integer
        Public Capacity() As Integer
        Public CapacitySize As Integer
        Public Cost() As Integer
        Public CostSize As Integer
        Public EndNode() As Integer
        Public EndNodeSize As Integer
        Public FirstBalancedIn() As Integer
        Public FirstBalancedInSize As Integer
        Public FirstBalancedOut() As Integer
        Public FirstBalancedOutSize As Integer
        Public FirstIn() As Integer
        Public FirstInSize As Integer
        Public FirstOut() As Integer
        Public FirstOutSize As Integer
        Public InDelta() As Integer
        Public InDeltaSize As Integer
        Public LastIn() As Integer
        Public LastInSize As Integer
        Public LastOut() As Integer
        Public LastOutSize As Integer
        Public Marked() As Integer
        Public MarkedSize As Integer
        Public NextBalancedIn() As Integer
        Public NextBalancedInSize As Integer
        Public NextBalancedOut() As Integer
        Public NextBalancedOutSize As Integer
        Public NextIn() As Integer
        Public NextInSize As Integer
        Public NextOut() As Integer
        Public NextOutSize As Integer
        Public NodeLabel() As Integer
        Public NodeLabelSize As Integer
        Public OriginalCapacity() As Integer
        Public OriginalCapacitySize As Integer
        Public OutDelta() As Integer
        Public OutDeltaSize As Integer
        Public PredArc() As Integer
        Public PredArcSize As Integer
        Public predictedSums() As Integer
        Public PredictedSumsSize As Integer
        Public QueueNext() As Integer
        Public QueueNextSize As Integer
        Public ReducedCost() As Integer
        Public ReducedCostSize As Integer
        Public SaveList() As Integer
        Public SaveListSize As Integer
        Public Scanned() As Integer
        Public ScannedSize As Integer
        Public SecondBestArc() As Integer
        Public SecondBestArcSize As Integer
        Public SecondBestValue() As Integer
        Public SecondBestValueSize As Integer
        Public StartNode() As Integer
        Public StartNodeSize As Integer
        Public Supply() As Integer
        Public SupplySize As Integer
    End Structure

    ''' <summary>
    ''' One row of scores, one value per column (used from index 1).
    ''' </summary>
    Public Structure Column2
        Public predictedSums() As Double
    End Structure

End Module
End Namespace
