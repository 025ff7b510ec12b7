Imports Nevron.Chart.WinForm
Imports TXTextControl
Imports Nevron.Presentation


Namespace Charting
Module ControlLimitCalculator
       ''' <summary>
       ''' xMin and xMax only ever widen here. The caller must seed them before the first group.
       ''' </summary>
       Public Sub UpdateXbarLimits(ByRef center As Double, ByRef sd As Double, ByRef groupIndex As Integer, ByRef limitIndex As Integer, ByRef parms As ChartDataModule.QCXbarParmsType, ByRef xbars() As ChartDataModule.Xbartype, ByRef xMin As Double, ByRef xMax As Double)

        xbars(groupIndex).EwmaRbar = center
        xbars(groupIndex).StandardDeviation = sd
        ' Example: center 10, sd 2, PrimaryMult 3 gives 16 and 4. With center 1 the lower limit
        ' would be -5 and ends up as 0.
        xbars(groupIndex).XPriLimits.Upper = center + parms.PrimaryMult * sd
        xbars(groupIndex).XPriLimits.Lower = center - parms.PrimaryMult * sd
        MathHelper.UpdateRange(xbars(groupIndex).XPriLimits.Upper, parms.pBarLow(limitIndex), parms.pBarUp(limitIndex))
        MathHelper.UpdateRange(xbars(groupIndex).XPriLimits.Lower, parms.pBarLow(limitIndex), parms.pBarUp(limitIndex))

        ' The zero floor is applied after UpdateRange, so it has the last word and the primary
        ' lower limit is never negative on return.
        If xbars(groupIndex).XPriLimits.Lower < 0.0# Then xbars(groupIndex).XPriLimits.Lower = 0.0#
        ' The secondary limits are not passed through UpdateRange; only the zero floor below
        ' applies to them. Example: center 10, sd 2, SecondaryMult 2 gives 14 and 6.
        xbars(groupIndex).XSecLimits.Upper = center + parms.SecondaryMult * sd
        xbars(groupIndex).XSecLimits.Lower = center - parms.SecondaryMult * sd
        If xbars(groupIndex).XSecLimits.Lower < 0.0# Then xbars(groupIndex).XSecLimits.Lower = 0.0#
        'Check for new Xmin and Xmax

        If xMin > center Then xMin = center
        If (xMax < center) Then xMax = center
        If xMin > xbars(groupIndex).SSTotal Then xMin = xbars(groupIndex).SSTotal
        If (xMax < xbars(groupIndex).SSTotal) Then xMax = xbars(groupIndex).SSTotal
        ' A zero multiplier puts both limits on the center, which is already inside the range. A
        ' negative multiplier is skipped too.
        If (parms.PrimaryMult > 0.0#) Then
            If xMin > xbars(groupIndex).XPriLimits.Lower Then xMin = xbars(groupIndex).XPriLimits.Lower
            ' Each bound is tested against both ends, so the range holds it even if the zero
            ' floor leaves it outside the center's side.
            If (xMax < xbars(groupIndex).XPriLimits.Lower) Then xMax = xbars(groupIndex).XPriLimits.Lower
            If (xMin > xbars(groupIndex).XPriLimits.Upper) Then xMin = xbars(groupIndex).XPriLimits.Upper
            If (xMax < xbars(groupIndex).XPriLimits.Upper) Then xMax = xbars(groupIndex).XPriLimits.Upper
        End If
        If (parms.SecondaryMult > 0.0#) Then
            If (xMin > xbars(groupIndex).XSecLimits.Lower) Then xMin = xbars(groupIndex).XSecLimits.Lower
            If (xMax < xbars(groupIndex).XSecLimits.Lower) Then xMax = xbars(groupIndex).XSecLimits.Lower
            If (xMin > xbars(groupIndex).XSecLimits.Upper) Then xMin = xbars(groupIndex).XSecLimits.Upper
            If (xMax < xbars(groupIndex).XSecLimits.Upper) Then xMax = xbars(groupIndex).XSecLimits.Upper
        End If

    End Sub

End Module
End Namespace
