Namespace Charting
Partial Module CurveFit

    ''' <summary>
    ''' The model of a curve fit and its plot: model type and texts, transformations and labels,
    ''' parameters with fixed bounds and start values, formula parts (Inn, Add, Mult), the data
    ''' and plot ranges, the confidence settings and the fit statistics.
    ''' </summary>
    <Serializable()> _
    Partial Public Structure FnPlotParmsType
        Implements ICloneable
        Public Add() As Double
        Public Alpha As Double
        Public AlphaL As Double
        Public AlphaU As Double
        Public Azero As Double
        Public Beta() As Double
        Public CantCompute As Integer
        Public CorrInv(,) As Double
        Public CtotalSS As Double
        Public DataType As Integer
        Public DerivStep As Double
        Public EditInteractive As Integer
        Public FixedBound() As Double
        Public FormError As String
        Public FuncType As Integer
        Public GName As String
        Public Gradient() As Double
        Public Inn() As Integer
        Public InnLimit As Integer
        Public InnNumerLimit As Integer
        Public InSp As CFSpecialFunctionsType
        Public LabTranX As String
        Public LabTranXs() As String
        Public LabTranY As String
        Public LabX As String
        Public LabXs() As String
        Public LabY As String
        Public LogSgm2 As Double
        Public MaxPower As Integer
        Public Mdl As String
        Public Mdl0 As String
        Public Model As String
        Public Model0 As String
        Public Model1() As Integer
        Public ModelClass As Integer
        Public ModelType As Integer
        Public MSError As Double
        Public Mult() As Double
        Public NM As Integer
        Public NoCI As Integer
        Public NumFpts As Integer
        Public NumNmObs As Integer
        Public NumObs As Integer
        Public NumParms As Integer
        Public NumParmsNotMasked As Integer
        Public NumPlots As Integer
        Public NumRows As Integer
        Public PlotModel As String
        Public PlotSubType As Integer
        Public PPlotIndx() As Integer
        Public R2 As Double
        Public RoutineSet As Integer
        Public Rplotindx() As Integer
        Public rt1 As Integer
        Public SdErr As Double
        Public Sgm2 As Double
        Public Sigma2 As Double
        Public SSError As Double
        Public SSReg As Double
        Public SumSquares As Double
        Public SV() As String
        Public TV As Double
        Public Warning1 As String
        Public Xmaxflag As Integer
        Public XMaxIn As String
        Public Xminflag As Integer
        Public XminIn As String
        Public Xplotmax As Double
        Public Xplotmin As Double
        Public XRawMax As Double
        Public XRawMin As Double
        Public XTranMax As Double
        Public XTranMin As Double
        Public Xtrans() As String
        Public XTransNo As Integer
        Public Xtransnos() As Integer
        Public XVar As Integer
        Public Ymaxflag As Integer
        Public YMaxIn As String
        Public Yminflag As Integer
        Public YminIn As String
        Public YPlotMax As Double
        Public Yplotmin As Double
        Public YRawMax As Double
        Public YRawMin As Double
        Public YTranMax As Double
        Public YTranMin As Double
        Public Ytrans() As String
        Public YTransNo As Integer
        Public YVar As Integer
        Public Z() As Double
        Public Zlo As Double
        Public Zup As Double

        Public Function Clone() As Object Implements ICloneable.Clone
            ' Arrays and nested structures are copied too, so the copy shares nothing that
            ' a change to it could reach in the original.
            Dim C As FnPlotParmsType = DirectCast(MemberwiseClone(), FnPlotParmsType)
            C.Add = CopyOf(Add)
            C.Beta = CopyOf(Beta)
            C.CorrInv = CopyOf(CorrInv)
            C.FixedBound = CopyOf(FixedBound)
            C.Gradient = CopyOf(Gradient)
            C.Inn = CopyOf(Inn)
            C.LabTranXs = CopyOf(LabTranXs)
            C.LabXs = CopyOf(LabXs)
            C.Model1 = CopyOf(Model1)
            C.Mult = CopyOf(Mult)
            C.PPlotIndx = CopyOf(PPlotIndx)
            C.Rplotindx = CopyOf(Rplotindx)
            C.SV = CopyOf(SV)
            C.Xtrans = CopyOf(Xtrans)
            C.Xtransnos = CopyOf(Xtransnos)
            C.Ytrans = CopyOf(Ytrans)
            C.Z = CopyOf(Z)
            Return C
        End Function
    End Structure

    ''' <summary>
    ''' Where the special functions start in the formula's function table.
    ''' </summary>
    <Serializable()> _
    Public Structure CFSpecialFunctionsType
        Public Offset As Integer
    End Structure

End Module
End Namespace
