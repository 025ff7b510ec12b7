Namespace Charting
Partial Module NormalityTests
<System.Serializable()> _
Public Structure NormTestType ': ICloneable
    Implements ICloneable
    'Test of normality data structures
    Public SampleSize As Double
    Public MaxMoments As Integer 'Maximum number of Moments
    Public SqrtB1 As Double 'Skewness
    Public SqrtB1ZScore As Double
    Public Sb1Prob As Double
    Public B2Statistic As Double 'Kurtosis
    Public B2ZScore As Double
    Public B2prob As Double
    Public OmnibusK2 As Double
    Public OmniProb As Double
    Public Skewness As Double 'normal to log normal check
    Public Kurtosis As Double 'normal to log normal check
    Public SkewnessSE As Double 'normal to log normal check
    Public KurtosisSE As Double 'normal to log normal check

    ''' <summary>
    ''' Every field is a Double or an Integer, so plain assignment gives a fully independent copy. A
    ''' field added to the structure must also be copied here, or the clone keeps its default value.
    ''' </summary>
    Friend Function Clone() As Object Implements ICloneable.Clone
        Dim NTOut As New NormTestType
        ' Friend access means code outside the assembly reaches this copy only through ICloneable.
        NTOut.SampleSize = Me.SampleSize 'Number of observations
        NTOut.MaxMoments = Me.MaxMoments 'Maximum number of Moments
        NTOut.SqrtB1 = Me.SqrtB1 'Skewness
        NTOut.SqrtB1ZScore = Me.SqrtB1ZScore
        NTOut.Sb1Prob = Me.Sb1Prob
        NTOut.B2Statistic = Me.B2Statistic 'Kurtosis
        NTOut.B2ZScore = Me.B2ZScore
        NTOut.B2prob = Me.B2prob
        NTOut.OmnibusK2 = Me.OmnibusK2
        NTOut.OmniProb = Me.OmniProb
        NTOut.Skewness = Me.Skewness 'normal to log normal check
        NTOut.Kurtosis = Me.Kurtosis 'normal to log normal check
        NTOut.SkewnessSE = Me.SkewnessSE 'normal to log normal check
        NTOut.KurtosisSE = Me.KurtosisSE 'normal to log normal check


        'End of Test of normality data structures
        Return NTOut
    End Function

End Structure 'NormTestType
End Module 'NormalityTests
End Namespace 'Charting
