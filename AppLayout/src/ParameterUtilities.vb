' Provides a module-level routine that receives a sequential parameter set and a parameter buffer.
Imports Microsoft.VisualBasic.PowerPacks.Vs
Imports FarPoint.Win.Spread
Imports FarPoint.Win
Imports Extreme.Numerics

Partial Friend Module ParameterUtilities

    ''' <summary>
    ''' As written, the call returns at once and leaves both arguments, including the ByRef
    ''' paramBuffer, unchanged.
    ''' </summary>
    Public Sub ProcessParams(ByVal parmsType As PassTypes.SequentialParmsType,
                        ByRef paramBuffer As ModelTypes.ParamBuffer)


    End Sub

End Module
