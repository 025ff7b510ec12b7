' Prepares a power and sample-size study from one column of a parameter table, and works out which
' way the alternative value departs from the null value. SetupStudy loads the study record and
' turns the accept record's one-sided or two-sided setting into a concrete AltHypo.
' SetAltHypoDirection does the same for AltHypoDirection across every pairing of null values and
' effects.
Imports BRAVATRO

Namespace Charting
Friend NotInheritable Class PowerHelpers

#Region "PASS 11 Sample Size And Power Calculations"

#Region " PASS 11 Module "

    ''' <summary>
    ''' Each column of values holds one study: row 1 alpha, row 2 the effect, row 3 sample size, row
    ''' 4 P0 and row 5 beta.
    ''' </summary>
    Private Sub SetupStudy(ByRef column As Integer,
                           ByRef values As Double(,),
                           ByRef study As PassTypes.PASSProp1aType,
                           ByRef accept As PassTypes.PassProp1Type)

        '--------------------------------------------------------------
        study.Finish = 0
        study.iter = 0

        study.P0 = values(4, column)
        Dim PropInc As Integer
        ' P0 is loaded first because SolveForParameter derives P1 from it and the row-2 effect.
        PowerCalculator2.SolveForParameter(0, accept.ParmType, values(2, column), study.P0, study.P1, PropInc)

        study.N = values(3, column)
        ' A fractional size below one, such as 0.4, is raised to 1.
        If study.N < 1.0# Then study.N = 1.0#

        study.Alpha = values(1, column)
        study.Beta = values(5, column)
        ' A beta of 0.2 gives a power of 0.8.
        study.Power = 1.0# - study.Beta

        study.Old1 = -1.7E+308
        study.Old2 = -1.7E+308

        Select Case accept.AltHypo2

            Case EnumsFromPASS._AltHypo2.OneSided
                ' The side follows the sign of P1 − P0, and equal values take OneSidedLeft.
                If study.P1 > study.P0 Then
                    accept.AltHypo = Enums._AltHypo.OneSidedRight
                Else
                    accept.AltHypo = Enums._AltHypo.OneSidedLeft
                End If

            Case EnumsFromPASS._AltHypo2.TwoSided
                accept.AltHypo = Enums._AltHypo.TwoSided

        End Select

        ' This runs last so that ComputeCriticalValues receives the AltHypo set just above.
        If accept.CalcApproxPower = 0 Then PowerCalculator2.ComputeCriticalValues(study, accept)

    End Sub

#End Region

#Region " PASS 11 ProcStudy "

    Private Sub SetAltHypoDirection(ByVal counts As Integer(),
                                    ByVal effectValues As Double(),
                                    ByVal p0Values As Double(),
                                    ByRef accept As PassTypes.PassProp1Type)
        '-----------------
        Dim PropDec As Integer
        Dim PropSave As Double

        Select Case accept.AltHypo2
            Case EnumsFromPASS._AltHypo2.OneSided

                ' When SolveFor is 2, the direction comes only from Search: 1 gives Up, and any
                ' other value gives Down.
                If accept.SolveFor = 2 Then
                    If accept.Search = 1 Then
                        accept.AltHypoDirection = EnumsFromPASS._AltHypoDirection2.Up
                    Else
                        accept.AltHypoDirection = EnumsFromPASS._AltHypoDirection2.Down
                    End If
                Else
                    ' Every P0 from 1 to counts(4) is paired with every effect from 1 to
                    ' counts(2). For example, 2 × 3 gives six pairs. The sub returns as soon as
                    ' the running direction becomes UpAndDown.
                    For k As Integer = 1 To counts(4)
                        For m As Integer = 1 To counts(2)
                            PowerCalculator2.SolveForParameter(0, accept.ParmType, effectValues(m), p0Values(k), PropSave, PropDec)
                            accept.AltHypoDirection = PowerCalculator2.GetAltDirection(PropSave, p0Values(k), accept.AltHypoDirection)
                            If accept.AltHypoDirection = EnumsFromPASS._AltHypoDirection2.UpAndDown Then Exit Sub
                        Next
                    Next
                End If
            Case EnumsFromPASS._AltHypo2.TwoSided
                accept.AltHypoDirection = EnumsFromPASS._AltHypoDirection2.TwoSided
        End Select

    End Sub

#End Region

#End Region


    ''' <summary>
    ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
    ''' the panel, from which the steps read their inputs, and runs the steps the fragments hold.
    ''' The steps that build this procedure's input for the parts below are not in the files, so
    ''' after taking its inputs it starts nothing, like an id with no case.
    ''' </summary>
    Public Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
    End Sub
End Class
End Namespace
