' Keeps the term flags consistent with the active regressor slots and stores, for each active
' term, the R-squared of the model fitted without that term. BuildActiveIndex links the term flags
' to the sweep code: it turns the Active flags of a submodel into the slot list in subModel.i that
' ComputeR2 reads.
Namespace Charting
Partial Module RegressionEngine
    Public Sub ComputeTermContributions(ByRef regression As Network.MRType, ByRef subModel As Statistics.MRSubMDLType, ByRef panel As BRAVATRO.PanelFrm)
        Dim i, N, j, X As Integer
        Dim sub_temp1 As Statistics.MRSubMDLType

        'eliminate any terms not in model on this subject
        For i = 2 - regression.Mdl.NoInt To regression.Mdl.NumTerms
            ' The term loop starts at 2 when there is an intercept, so term 1 is never switched
            ' off in that case.
            N = 0
            For j = 1 To regression.NAX
                ' Slot j maps to df entry i(j)+1 with an intercept and to i(j) without one; a term
                ' that no active slot carries is switched off.
                X = regression.i(j) + (1 - regression.Mdl.NoInt)
                If regression.Mdl.df(X).Term = i Then
                    N = 1
                    Exit For
                End If
            Next j
            If N = 0 Then
                regression.Mdl.Terms(i).Active = 0
            End If
        Next i
        If regression.ShowAOVD <> 0 Then
            ' The clone supplies every field besides Mdl and Mat, which are reset from the full
            ' model for each term.
            sub_temp1 = CType(subModel.Clone, Statistics.MRSubMDLType)

            For i = 2 - regression.Mdl.NoInt To regression.Mdl.NumTerms
                If regression.Mdl.Terms(i).Active = 1 Then
                    RichTextHelper.AppendNote(panel.RichTextBox_Notes, StringTable2.GetText(1062448) & CStr(i) & StringTable2.GetText(268544) & CStr(regression.Mdl.NumTerms))
                    'generate reduced matrices
                    sub_temp1.Mdl = CType(regression.Mdl.Clone, Statistics.MdlModelType)
                    'set up original model with regressor i not active
                    sub_temp1.Mdl.Terms(i).Active = 0
                    ' Each term is dropped from a fresh copy of the full model and its matrices,
                    ' so removals never accumulate and the stored R2 is that of the model without
                    ' term i alone.
                    sub_temp1.Mat = CType(regression.Mat.Clone, RegressionTypes.MRMatType)
                    BuildActiveIndex(regression, sub_temp1)
                    regression.Mdl.Terms(i).R2 = ComputeR2(regression, sub_temp1, panel)
                End If
            Next i
        End If
    End Sub

    Public Sub BuildActiveIndex(ByRef regression As Network.MRType, ByRef subModel As Statistics.MRSubMDLType)
        Dim g, count As Integer
        Dim lastCol As Integer = regression.MC
        Dim noIntercept As Integer = regression.Mdl.NoInt
        ' With an intercept the offset is -1. With MC = 4 and df entries 1, 3 and 4 active, the
        ' index becomes i(0)=0, i(1)=2, i(2)=3 with NumActiveXs 2, and i(3)=4 is the response.
        ' Without an intercept the offset is 0 and the entries start at i(1).
        Dim offset As Integer = noIntercept - 1
        count = 0
        ReDim subModel.i(lastCol)
        For g = 1 To lastCol - noIntercept
            If subModel.Mdl.Terms(subModel.Mdl.df(g).Term).Active <> 0 Then
                count = count + 1
                subModel.i(count + offset) = g + offset
            End If
        Next g
        subModel.NumActiveXs = count + offset
        ' The last slot, MC, is always placed right after the active regressors, where ComputeR2
        ' expects the response.
        subModel.i(count + noIntercept) = lastCol
    End Sub

End Module
End Namespace
