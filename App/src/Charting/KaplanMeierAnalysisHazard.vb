Option Strict Off
Option Explicit On

Namespace Charting
Partial Module KaplanMeierAnalysis

    ''' <summary>
    ''' The cumulative hazard -ln S of a survival probability S, as the Nelson-Aalen hazard is
    ''' turned back into survival with Exp(-H); S of zero or less gives -1.7E+308.
    ''' </summary>
    Public Function HazardFromSurvival(ByVal survival As Double) As Double
        If survival <= 0 Then Return -1.7E+308
        Return -Math.Log(survival)
    End Function

End Module
End Namespace
