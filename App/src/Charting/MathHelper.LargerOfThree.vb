Namespace Charting
    Partial Module MathHelper

        ''' <summary>The largest of three values (the reach of an axis's major, minor and data tick marks).</summary>
        Public Function Larger(ByVal a As Double, ByVal b As Double, ByVal c As Double) As Double
            Return Larger(Larger(a, b), c)
        End Function

    End Module
End Namespace
