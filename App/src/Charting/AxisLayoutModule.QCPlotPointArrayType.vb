' Gives the chart point-array structure a deep copy and a reset to an empty state, and defines the
' per-point record it holds. Clone rebuilds the point array one element at a time through each
' point's own Clone, and copies the range and label members through their Clone methods, so the
' copy shares no array with the source. ResetToDefaults empties the data, sets range and label
' values to extreme sentinels, then marks the structure initialized.
Namespace Charting
Partial Module AxisLayoutModule


    Partial Structure QCPlotPointArrayType
        Implements ICloneable

        Friend Function Clone() As Object Implements ICloneable.Clone

            Dim temp As New QCPlotPointArrayType

            temp.NumDataPoints = NumDataPoints

            ' When the source array is Nothing, the copy's array also stays Nothing rather than
            ' becoming empty.
            If XYData IsNot Nothing = True Then
                Dim UB As Integer = XYData.GetUpperBound(0)
                ' Redimensioning to the upper bound gives UB + 1 slots, so UB 4 yields five
                ' points, indices 0 through 4.
                ReDim temp.XYData(UB)
                For lpStep As Integer = 0 To UB
                    temp.XYData(lpStep) = CType(XYData(lpStep).Clone, QCPointType)
                Next
            End If

            temp.XMinMax = CType(XMinMax.Clone, Statistics.MinMaxType)
            temp.YMinMax = CType(YMinMax.Clone, Statistics.MinMaxType)
            temp.XMinMaxNice = CType(XMinMaxNice.Clone, Statistics.MinMaxType)
            temp.YMinMaxNice = CType(YMinMaxNice.Clone, Statistics.MinMaxType)

            temp.LabelY = CType(LabelY.Clone, QCLabelType)
            temp.LabelLower = CType(LabelLower.Clone, QCLabelType)
            temp.LabelUpper = CType(LabelUpper.Clone, QCLabelType)

            temp.IsInitialized = IsInitialized

            Return temp

        End Function

        Public Sub ResetToDefaults()

            NumDataPoints = 0
            ' Leaves one default point rather than an empty array, while the count still reads
            ' zero.
            ReDim XYData(0)

            ' Min starts near the largest Double and Max near the smallest, so the range starts
            ' inverted and every real value lies inside it.
            XMinMax.Min = 1.7E+308
            XMinMax.Max = -1.7E+308
            YMinMax.Min = 1.7E+308
            YMinMax.Max = -1.7E+308

            LabelY.Value = -1.7E+308
            LabelLower.Value = -1.7E+308
            LabelUpper.Value = -1.7E+308

            LabelY.Text = ""
            LabelLower.Text = ""
            LabelUpper.Text = ""

            IsInitialized = True

        End Sub

    End Structure

    <Serializable()> Friend Structure QCPointType
        Implements ICloneable

        Public X As Double
        Public Y As Double
        Public Lower As Double
        Public Upper As Double

        Public XYOutofControl As Boolean
        Public LowerOutofControl As Boolean
        Public UpperOutofControl As Boolean

        Public RowLabel As String
        Public DataLabel As String
        Public DataPointLabel As String

        Public RunsValue As Integer

        Public XYInBounds As Boolean
        Public LowerInBounds As Boolean
        Public UpperInBounds As Boolean

        Friend Function Clone() As Object Implements ICloneable.Clone

            Dim temp As New QCPointType

            temp.X = X
            temp.Y = Y
            temp.Lower = Lower
            temp.Upper = Upper
            temp.XYOutofControl = XYOutofControl
            temp.LowerOutofControl = LowerOutofControl
            temp.UpperOutofControl = UpperOutofControl

            ' Strings are immutable, so copying the references is enough to make the point
            ' independent.
            temp.RowLabel = RowLabel
            temp.DataLabel = DataLabel
            temp.DataPointLabel = DataPointLabel

            temp.RunsValue = RunsValue

            temp.XYInBounds = XYInBounds
            temp.LowerInBounds = LowerInBounds
            temp.UpperInBounds = UpperInBounds

            Return temp

        End Function

    End Structure

End Module
End Namespace
