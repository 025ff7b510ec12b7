' Searches for the subset of model terms with the highest R-squared. After the data are prepared,
' the term whose addition raises R-squared most is added for each subset size up to SSMaxVars;
' with SSType 2 the chosen set is then improved by swapping one term for another until no swap
' helps. Status and the Active flags of sub_temp2 are kept in step, so the hierarchy checks in
' ModelFitter and BuildActiveIndex see the same trial model. Each trial gets a fresh clone of
' regression.Mat because ComputeR2 reduces its matrices in place. Each step goes to regression.PD,
' each per-size best goes to regression.PS, and the final best model is written back to subModel.
Imports BRAVATRO

Namespace Charting
Partial Module RegressionEngine
    Public Sub RunBestSubsets(ByRef regression As Network.MRType, ByRef subModel As Statistics.MRSubMDLType, ByRef panel As PanelFrm)
        ObservationLoader.PrepareRows(regression, panel)
        ObservationLoader.ValidateData(regression, panel)
        ObservationLoader.ReexpressData(regression, panel)
        'if data are not ok, just leave.
        Dim C, j, N, L, MaxTerms As Integer
        Dim sub_temp2, best_sub As Statistics.MRSubMDLType
        Dim LogLikelihood As Double
        Dim X, MinTerm, Ifin As Integer
        If regression.ErrorSpec <> 0 Then
            Exit Sub
        End If
        ReDim regression.Status(regression.Mdl.NumTerms)
        ' The subset size can never exceed the number of terms.
        If regression.SSMaxVars > regression.Mdl.NumTerms Then regression.SSMaxVars = regression.Mdl.NumTerms
        ' PD starts with 100 entries; RecordPoissonStep grows it, and MaxTerms with it, by 50
        ' whenever the step index passes that size.
        MaxTerms = 100
        regression.iPD = 0        'Dimension step details
        ReDim regression.PD(MaxTerms)
        ReDim regression.PS(regression.SSMaxVars + 1)
        subModel.Mdl = CType(regression.Mdl.Clone, Statistics.MdlModelType)
        subModel.Mat = CType(regression.Mat.Clone, RegressionTypes.MRMatType)
        sub_temp2 = CType(subModel.Clone, Statistics.MRSubMDLType)
        ' LogLikelihood holds the best R-squared found so far. It is not reset for each size, so a
        ' term is accepted only when it beats every earlier model.
        LogLikelihood = 0.0#
        For L = 1 To regression.SSMaxVars
            j = 0
            For N = regression.Mdl.Intercept + 1 To regression.Mdl.NumTerms
                If ModelFitter.IsTermAddable(N, regression.Hierarchical, regression.Mdl, regression.Status) = 1 Then
                    regression.Status(N) = 1
                    sub_temp2.Mdl.Terms(N).Active = 1
                    'try adding a term
                    BuildActiveIndex(regression, sub_temp2)
                    ' The matrices are cloned again for each candidate because ComputeR2
                    ' overwrites AMatrix and Beta.
                    sub_temp2.Mat = CType(regression.Mat.Clone, RegressionTypes.MRMatType)
                    sub_temp2.R2 = ComputeR2(regression, sub_temp2, panel)
                    ' The intercept-only model is logged once, as step 1 with R-squared 0.
                    If regression.iPD = 0 And regression.Mdl.Intercept = 1 Then
                        'details for intercept as the only term in the model
                        regression.iPD = 1
                        RecordPoissonStep(MaxTerms, regression.iPD, 1, 1, 0, 0.0#, 1, 1, regression.PD)
                        RecordPoissonSummary(1, 0.0#, 1, 1, regression.PS)
                    End If
                    If LogLikelihood < sub_temp2.R2 Then
                        LogLikelihood = sub_temp2.R2
                        j = N
                        RecordPoissonSummary(L, sub_temp2.R2, L, sub_temp2.NumActiveXs, regression.PS)
                        best_sub = CType(sub_temp2.Clone, Statistics.MRSubMDLType)
                    End If
                    regression.Status(N) = 0
                    sub_temp2.Mdl.Terms(N).Active = 0
                End If
            Next N
            ' When no candidate beats the best so far, the search stops and keeps the last best
            ' model.
            If j = 0 Then
                sub_temp2 = CType(best_sub.Clone, Statistics.MRSubMDLType)
                Exit For
            End If
            regression.iPD = regression.iPD + 1
            RecordPoissonStep(MaxTerms, regression.iPD, 1, j, 0, LogLikelihood, sub_temp2.NumActiveXs, L, regression.PD)
            MinTerm = j
            sub_temp2 = CType(best_sub.Clone, Statistics.MRSubMDLType)
            ' The winning term j is switched on both in Status and in the copy of the best model.
            regression.Status(j) = 1
            sub_temp2.Mdl.Terms(j).Active = 1
            'check for a better model by switching terms
            If sub_temp2.NumActiveXs > 1 And regression.SSType = 2 Then
                ' Each sweep tries to remove every removable term N and to put each other addable
                ' term X in its place; the Do loop repeats while a sweep made at least one swap.
                Do
                    C = 0
                    For N = regression.Mdl.Intercept + 1 To regression.Mdl.NumTerms
                        If ModelFitter.IsTermRemovable(N, regression.Hierarchical, regression.Mdl, regression.Status) = 1 Then
                            Ifin = 0
                            regression.Status(N) = 0
                            sub_temp2.Mdl.Terms(N).Active = 0
                            'try adding another term in its place
                            For X = regression.Mdl.Intercept + 1 To regression.Mdl.NumTerms
                                If ModelFitter.IsTermAddable(X, regression.Hierarchical, regression.Mdl, regression.Status) = 1 And X <> N Then
                                    regression.Status(X) = 1
                                    sub_temp2.Mdl.Terms(X).Active = 1
                                    BuildActiveIndex(regression, sub_temp2)
                                    sub_temp2.Mat = CType(regression.Mat.Clone, RegressionTypes.MRMatType)
                                    sub_temp2.R2 = ComputeR2(regression, sub_temp2, panel)
                                    If LogLikelihood < sub_temp2.R2 Then
                                        best_sub = CType(sub_temp2.Clone, Statistics.MRSubMDLType)
                                        LogLikelihood = sub_temp2.R2
                                        Ifin = X
                                        C = 1
                                        RecordPoissonSummary(L, sub_temp2.R2, L, sub_temp2.NumActiveXs, regression.PS)
                                        'add step details
                                        regression.iPD = regression.iPD + 1
                                        RecordPoissonStep(MaxTerms, regression.iPD, 2, X, N, sub_temp2.R2, sub_temp2.NumActiveXs, L, regression.PD)
                                        ' Leaving the X loop keeps the swap: X stays in, N stays
                                        ' out, and the scan goes on to the next N with the new
                                        ' model.
                                        Exit For
                                    End If
                                    regression.Status(X) = 0
                                    sub_temp2.Mdl.Terms(X).Active = 0
                                    ' A rejected candidate reverts to the best subset, with term N still out.
                                    sub_temp2 = CType(best_sub.Clone, Statistics.MRSubMDLType)
                                    sub_temp2.Mdl.Terms(N).Active = 0
                                End If
                            Next X
                            'no switch was found, so put the removed term back
                            If Ifin = 0 Then
                                ' If no replacement improved R-squared, N is switched back on.
                                regression.Status(N) = 1
                                sub_temp2.Mdl.Terms(N).Active = 1
                            End If
                        End If
                    Next N
                Loop Until C <> 1
            End If
            ' R2Best records the best R-squared reached so far at this size.
            sub_temp2.R2Best = LogLikelihood
        Next L
        ' The final best model is scored again on a fresh copy of the matrices; a model that has
        ' no index gets R-squared 0.
        sub_temp2 = CType(best_sub.Clone, Statistics.MRSubMDLType)
        sub_temp2.Mat = CType(regression.Mat.Clone, RegressionTypes.MRMatType)
        If sub_temp2.i Is Nothing Then
            sub_temp2.R2 = 0.0#
        Else
            sub_temp2.R2 = ComputeR2(regression, sub_temp2, panel)
        End If
        subModel = CType(sub_temp2.Clone, Statistics.MRSubMDLType)
    End Sub

End Module
End Namespace
