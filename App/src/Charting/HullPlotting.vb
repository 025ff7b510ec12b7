Namespace Charting
''' <summary>The working values of the high-density plot of a box-plot chart (BoxPlotModule.HistoParmsType).</summary>
Partial Module HullPlotting

    ''' <summary>Clears the working values (the stored settings stay): no values, no groups, no bounds.</summary>
    Friend Sub InitializeHighDensity(ByRef HP As BoxPlotModule.HistoParmsType)
        HP.NumUniques = 0
        ReDim HP.U(0)
        HP.N = 0
        HP.NumGroups = 0
        HP.Bound1 = 0
        HP.Bound2 = 0
    End Sub

    ''' <summary>Starts a drawing pass: the working values of an earlier pass are dropped.</summary>
    Friend Sub SetHPParams(ByRef HP As BoxPlotModule.HistoParmsType)
        InitializeHighDensity(HP)
    End Sub

    ''' <summary>
    ''' count points; the bars lie between the pixel positions of the numeric range, from the low
    ''' axis's minimum (Bound1) to the high axis's maximum (Bound2).
    ''' </summary>
    Friend Sub SetHPGroups(ByVal count As Integer, ByRef HP As BoxPlotModule.HistoParmsType, ByVal hiAxis As ChartStructures.AxisParmsType, ByVal loAxis As ChartStructures.AxisParmsType)
        HP.N = count
        HP.Bound1 = CInt(AxisGeometry.ToPixel(loAxis.Ref.Minimum, loAxis.Ref.Minimum, loAxis.Intercept, loAxis.Slope))
        HP.Bound2 = CInt(AxisGeometry.ToPixel(hiAxis.Ref.Maximum, hiAxis.Ref.Maximum, hiAxis.Intercept, hiAxis.Slope))
    End Sub

    ''' <summary>
    ''' The bar positions U(1..NumUniques). values(order(k)) is the k-th smallest value. Up to
    ''' MaxUniques distinct values each get a bar; with more, the range is cut into MaxUniques
    ''' equal classes and U holds their centres.
    ''' </summary>
    Friend Sub SetHPArrays(ByRef HP As BoxPlotModule.HistoParmsType, ByVal values() As Double, ByVal order() As Integer, ByVal groups() As Integer)
        Dim k, n As Integer
        If HP.N < 1 Then Exit Sub
        Dim distinct As New List(Of Double)
        For k = 1 To HP.N
            If distinct.Count = 0 OrElse values(order(k)) <> distinct(distinct.Count - 1) Then distinct.Add(values(order(k)))
        Next k
        If distinct.Count <= HP.MaxUniques Or HP.MaxUniques < 1 Then
            HP.NumUniques = distinct.Count
            ReDim HP.U(HP.NumUniques)
            For k = 1 To HP.NumUniques
                HP.U(k) = distinct(k - 1)
            Next k
        Else
            Dim low As Double = values(order(1))
            Dim width As Double = (values(order(HP.N)) - low) / HP.MaxUniques
            n = HP.MaxUniques
            HP.NumUniques = n
            ReDim HP.U(n)
            For k = 1 To n
                HP.U(k) = low + width * (k - 0.5)
            Next k
        End If
    End Sub

End Module
End Namespace
