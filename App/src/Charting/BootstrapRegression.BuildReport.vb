' Fills three report blocks, L(1) to L(3), from the fitted regression result R, using fixed text
' pieces that StringTable2 looks up by numeric id. Block one holds the sample size, the two
' variable labels, both coefficients with their standard errors, the correlation and R2. Block two
' holds the test on coefficient 1. Block three holds both coefficients with their lower and upper
' confidence limits. R is only read here.
Namespace Charting
Partial Friend Module BootstrapRegression

    ''' <summary>
    ''' L must have indexes 1 through 3; index 0 is left untouched. Each block is rebuilt from
    ''' scratch, so earlier contents of L(1) to L(3) are replaced.
    ''' </summary>
    Public Sub BuildReport(ByRef R As DemingModel.LinRegType, ByRef L() As String)

        ' Six fixed pieces are joined first, then each value row is added through AppendText with
        ' a label id, the value text and the closing piece 175859 that every row here shares.
        L(1) = StringTable2.GetText(993771)
        L(1) = L(1) + StringTable2.GetText(993888)
        L(1) = L(1) + StringTable2.GetText(994146)
        L(1) = L(1) + StringTable2.GetText(994263)
        L(1) = L(1) + StringTable2.GetText(994471)
        L(1) = L(1) + StringTable2.GetText(994711)
        L(1) = FormatHelpers.AppendText(L(1), StringTable2.GetText(534013), CStr(R.N), StringTable2.GetText(175859))
        ' The label for the Yp column comes before the label for the Xp column.
        L(1) = FormatHelpers.AppendText(L(1), StringTable2.GetText(339243), R.Collab(R.Yp), StringTable2.GetText(175859))
        L(1) = FormatHelpers.AppendText(L(1), StringTable2.GetText(531658), R.Collab(R.Xp), StringTable2.GetText(175859))
        ' Standard errors and coefficients all use FmtB. Index 0 is reported before index 1.
        L(1) = FormatHelpers.AppendText(L(1), StringTable2.GetText(994798), FormatHelpers.FormatNumber(R.SeBeta(0), R.FmtB), StringTable2.GetText(175859))
        L(1) = FormatHelpers.AppendText(L(1), StringTable2.GetText(994809), FormatHelpers.FormatNumber(R.SeBeta(1), R.FmtB), StringTable2.GetText(175859))
        L(1) = FormatHelpers.AppendText(L(1), StringTable2.GetText(994820), FormatHelpers.FormatNumber(R.Beta(0), R.FmtB), StringTable2.GetText(175859))
        L(1) = FormatHelpers.AppendText(L(1), StringTable2.GetText(795383), FormatHelpers.FormatNumber(R.Beta(1), R.FmtB), StringTable2.GetText(175859))
        ' Corr and R2 share the FmtR2 format.
        L(1) = FormatHelpers.AppendText(L(1), StringTable2.GetText(534041), FormatHelpers.FormatNumber(R.Corr, R.FmtR2), StringTable2.GetText(175859))
        L(1) = FormatHelpers.AppendText(L(1), StringTable2.GetText(994829), FormatHelpers.FormatNumber(R.R2, R.FmtR2), StringTable2.GetText(175859))

        L(2) = StringTable2.GetText(994838)
        L(2) = L(2) + StringTable2.GetText(994986)
        L(2) = L(2) + StringTable2.GetText(995164)
        ' Only index 1 of TValue and TProb is reported.
        L(2) = FormatHelpers.AppendText(L(2), StringTable2.GetText(531651), FormatHelpers.FormatNumber(R.TValue(1), R.FmtT), StringTable2.GetText(175859))
        L(2) = FormatHelpers.AppendText(L(2), StringTable2.GetText(533850), FormatHelpers.FormatNumber(R.Alpha, R.FmtPr), StringTable2.GetText(175859))
        L(2) = FormatHelpers.AppendText(L(2), StringTable2.GetText(534027), FormatHelpers.FormatNumber(R.TProb(1), R.FmtPr), StringTable2.GetText(175859))
        ' The comparison is strict, so a TProb(1) equal to Alpha takes the Else branch. For
        ' example, 0.03 against 0.05 takes the first pair of texts, and 0.05 against 0.05 takes
        ' the second.
        If R.TProb(1) < R.Alpha Then
            L(2) = FormatHelpers.AppendText(L(2), StringTable2.GetText(533864), StringTable2.GetText(871826), StringTable2.GetText(175859))
            L(2) = FormatHelpers.AppendText(L(2), StringTable2.GetText(995215), StringTable2.GetText(180016), StringTable2.GetText(175859))
        Else
            L(2) = FormatHelpers.AppendText(L(2), StringTable2.GetText(533864), StringTable2.GetText(875315), StringTable2.GetText(175859))
            L(2) = FormatHelpers.AppendText(L(2), StringTable2.GetText(995215), StringTable2.GetText(180519), StringTable2.GetText(175859))
        End If

        L(3) = StringTable2.GetText(995228)
        L(3) = L(3) + StringTable2.GetText(995432)
        L(3) = L(3) + StringTable2.GetText(995493)
        L(3) = L(3) + StringTable2.GetText(995713)
        ' The label ids 994820 and 795383 are the same ones used for the coefficients in block
        ' one.
        L(3) = FormatHelpers.AppendText(L(3), StringTable2.GetText(994820), FormatHelpers.FormatNumber(R.Beta(0), R.FmtB), StringTable2.GetText(175859))
        L(3) = FormatHelpers.AppendText(L(3), StringTable2.GetText(995774), FormatHelpers.FormatNumber(R.BetaLCL(0), R.FmtB), StringTable2.GetText(175859))
        L(3) = FormatHelpers.AppendText(L(3), StringTable2.GetText(995785), FormatHelpers.FormatNumber(R.BetaUCL(0), R.FmtB), StringTable2.GetText(175859))
        L(3) = FormatHelpers.AppendText(L(3), StringTable2.GetText(795383), FormatHelpers.FormatNumber(R.Beta(1), R.FmtB), StringTable2.GetText(175859))
        L(3) = FormatHelpers.AppendText(L(3), StringTable2.GetText(995796), FormatHelpers.FormatNumber(R.BetaLCL(1), R.FmtB), StringTable2.GetText(175859))
        L(3) = FormatHelpers.AppendText(L(3), StringTable2.GetText(995807), FormatHelpers.FormatNumber(R.BetaUCL(1), R.FmtB), StringTable2.GetText(175859))
        ' AlphaCL is passed as given, without going through FormatNumber.
        L(3) = FormatHelpers.AppendText(L(3), StringTable2.GetText(995818), R.AlphaCL, StringTable2.GetText(175859))

    End Sub

End Module

End Namespace
