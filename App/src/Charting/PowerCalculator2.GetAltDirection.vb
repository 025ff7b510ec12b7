Partial Public Module PowerCalculator2

    ''' <summary>
    ''' Adds the side of P1 against P0 to the direction found so far: Up when P1 is above P0, else
    ''' Down (as the one-sided AltHypo is set). TwoSided, nothing found yet, takes that side; the
    ''' other side than the one found so far gives UpAndDown.
    ''' </summary>
    Public Function GetAltDirection(ByVal P1 As Double, ByVal P0 As Double, ByVal Direction As BRAVATRO.EnumsFromPASS._AltHypoDirection2) As BRAVATRO.EnumsFromPASS._AltHypoDirection2
        Dim Side As BRAVATRO.EnumsFromPASS._AltHypoDirection2 = BRAVATRO.EnumsFromPASS._AltHypoDirection2.Down
        If P1 > P0 Then Side = BRAVATRO.EnumsFromPASS._AltHypoDirection2.Up
        If Direction = BRAVATRO.EnumsFromPASS._AltHypoDirection2.TwoSided OrElse Direction = Side Then Return Side
        Return BRAVATRO.EnumsFromPASS._AltHypoDirection2.UpAndDown
    End Function

End Module
