Namespace Charting
''' <summary>Labels of the parts of a linear model.</summary>
Module GlmLabels

    ''' <summary>
    ''' The label of covariate combination ic of the model: a 12-character lead (which the caller cuts off) and each
    ''' covariate's name and its value in that combination (State.GLM.COV.Value(ic, q)).
    ''' </summary>
    Public Function CovName(ByRef ic As Integer, ByRef State As AnalysisTypes.AnalysisState) As String
        Dim S As String = Space(12)
        Dim q As Integer
        With State.GLM.COV
            For q = 1 To .NumCovVars
                If q > 1 Then S = S & ", "
                S = S & State.GLM.Vars(.CovVarId(q)).VarName & " = " & CStr(.Value(ic, q))
            Next q
        End With
        Return S
    End Function

End Module
End Namespace
