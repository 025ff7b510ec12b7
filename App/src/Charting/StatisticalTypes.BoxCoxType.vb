Namespace Charting
Partial Module StatisticalTypes

    Partial Structure BoxCoxType

        ''' <summary>SampleCount under the name two of the Box-Cox procedures use.</summary>
        Public Property N As Integer
            Get
                Return SampleCount
            End Get
            Set(ByVal value As Integer)
                SampleCount = value
            End Set
        End Property

        ''' <summary>SumOfSquares under the name two of the Box-Cox procedures use.</summary>
        Public Property SS As Double
            Get
                Return SumOfSquares
            End Get
            Set(ByVal value As Double)
                SumOfSquares = value
            End Set
        End Property

        ''' <summary>StandardDeviation under the name two of the Box-Cox procedures use.</summary>
        Public Property SD As Double
            Get
                Return StandardDeviation
            End Get
            Set(ByVal value As Double)
                StandardDeviation = value
            End Set
        End Property

    End Structure

End Module
End Namespace
