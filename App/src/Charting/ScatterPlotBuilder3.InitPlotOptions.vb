Namespace Charting
Partial Module ScatterPlotBuilder3

    ''' <summary>
    ''' Sets up the plot part of a curve fit before it is used: sizes its formula, label, plot
    ''' index and transform arrays, sets the special-function table, no plots yet and the default
    ''' routine set (as the fit writers do when they start a fit).
    ''' </summary>
    Public Sub InitPlotOptions(ByRef FPT As CurveFit.FnPlotParmsType)
        ReDim FPT.Add(99)
        ReDim FPT.Inn(99)
        ReDim FPT.Mult(99)
        ReDim FPT.LabTranXs(99)
        ReDim FPT.LabXs(99)
        ReDim FPT.PPlotIndx(99)
        ReDim FPT.Rplotindx(99)
        ReDim FPT.SV(4)
        ReDim FPT.Xtrans(99)
        ReDim FPT.Xtransnos(99)
        ReDim FPT.Ytrans(99)
        ArrayHelper.InitialiseSpecialFunctions(FPT.InSp)
        FPT.NumPlots = 0
        FPT.rt1 = 52
    End Sub

End Module
End Namespace
