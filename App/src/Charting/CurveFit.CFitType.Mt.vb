Namespace Charting
Partial Module CurveFit

    ' The matrix report settings of a fit. They stay in a file of their own until
    ' MatrixPrinter.MatPrintType is in the build.
    Partial Public Structure CFitType
        Public Mt As MatrixPrinter.MatPrintType
    End Structure

End Module
End Namespace
