Namespace Charting
Partial Module ExportHelpers

    ''' <summary>
    ''' Fills one factor from its variable (factor.Var.VarNo), as InitFactors does for a list: the
    ''' variable's format, name and label, and its value order. The data type is the caller's.
    ''' </summary>
    Sub InitFactor(ByRef factor As StatisticalTypes.FactorType)
        factor.Var.Format = GetVariableFormat(factor.Var.VarNo)
        factor.VarName = BuildLabel(0, 0, 0, factor.Var.VarNo)
        factor.VarLabel = GetVariableLabel(factor.Var.VarNo)
        ParseValueOrder(factor.Var)
    End Sub

End Module
End Namespace
