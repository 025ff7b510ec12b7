Option Strict Off
Option Explicit On

' The engine of the mixed-model analysis is not in the project's files: AnalysisRoutines.vb calls
' the modules below for the model's preparation, the subjects' V and Z matrices, the transforms of
' the covariance parameters, the R matrix and its check, the likelihood, the C matrices and the
' contrast tests, but no file holds those modules or any other code of them. Each member here is a
' plain stand-in with the signature its callers need, and it does nothing: it leaves every
' argument as it was passed in, and TransformParameter gives back the value it was given.
Namespace Charting

    Friend Module Transform
        ''' <summary>Prepares nothing: the engine is not in the files.</summary>
        Public Sub PrepareModel(ByRef poolIndex As Integer, ByRef state As MixedModelTypes.AnalysisState, ByRef panel As BRAVATRO.PanelFrm)
        End Sub

        ''' <summary>Builds nothing: the engine is not in the files.</summary>
        Public Sub BuildZMatrices(ByRef state As MixedModelTypes.AnalysisState, ByRef sData As MixedModelTypes.MxM_SDataType, ByRef zMats(,) As MatrixPrinter.MatrixType)
        End Sub

        ''' <summary>Accumulates nothing: the engine is not in the files.</summary>
        Public Sub AccumulateDerivatives(ByRef poolIndex As Integer, ByRef hessianOption As Integer, ByRef subject As Integer, ByRef state As MixedModelTypes.AnalysisState, ByRef sData As MixedModelTypes.MxM_SDataType, ByRef zMats(,) As MatrixPrinter.MatrixType)
        End Sub

        ''' <summary>Transforms nothing: gives back value, as the engine is not in the files.</summary>
        Public Function TransformParameter(ByVal kind As Integer, ByVal direction As Integer, ByVal value As Double) As Double
            Return value
        End Function

        ''' <summary>Checks nothing: ROKay stays as it was; the engine is not in the files.</summary>
        Public Sub CheckR(ByRef pool As MixedModelTypes.MxM_PoolType)
        End Sub
    End Module

    Friend Module ModelDataBuilder
        ''' <summary>Gives nothing: the engine is not in the files.</summary>
        Public Sub GetSubjectStructure(ByRef poolIndex As Integer, ByRef subject As Integer, ByRef structCount As Integer, ByRef structRows() As Integer, ByRef structCols() As Integer, ByRef structValues() As Double, ByRef state As MixedModelTypes.AnalysisState, ByRef panel As BRAVATRO.PanelFrm)
        End Sub

        ''' <summary>Builds nothing: the engine is not in the files.</summary>
        Public Sub BuildV(ByRef ni As Integer, ByRef numGroups As Integer, ByRef sData As MixedModelTypes.MxM_SDataType, ByRef gr() As MixedModelTypes.MxM_GRType, ByRef v(,) As Double, ByRef structCount As Integer, ByRef structRows() As Integer, ByRef structCols() As Integer, ByRef structValues() As Double)
        End Sub

        ''' <summary>Computes nothing: the engine is not in the files.</summary>
        Public Sub ComputeLikelihood(ByRef poolIndex As Integer, ByRef state As MixedModelTypes.AnalysisState, ByRef panel As BRAVATRO.PanelFrm)
        End Sub
    End Module

    Friend Module ContrastBuilder
        ''' <summary>Tests nothing: the engine is not in the files.</summary>
        Public Sub TestContrast(ByVal mode As Integer, ByRef test As Statistics.LinTestType, ByRef pool As MixedModelTypes.MxM_PoolType, ByRef flags As MixedModelTypes.EstimableFlags, ByRef tolerance As Double, ByRef numParms As Integer)
        End Sub

        ''' <summary>Accumulates nothing: the engine is not in the files.</summary>
        Public Sub AccumulateSubject(ByRef subject As Integer, ByRef poolIndex As Integer, ByRef state As MixedModelTypes.AnalysisState, ByRef sData As MixedModelTypes.MxM_SDataType, ByRef zMats(,) As MatrixPrinter.MatrixType)
        End Sub
    End Module

    Partial Module MatrixIo
        ''' <summary>Builds nothing: the engine is not in the files.</summary>
        Public Sub BuildRMatrix(ByRef correlationFlag As Integer, ByRef grp As MixedModelTypes.MxM_RGrpType, ByRef rDim As Integer, ByRef rStructure(,) As Double)
        End Sub
    End Module

    Partial Module TensorBuilder
        ''' <summary>Builds nothing: the engine is not in the files.</summary>
        Public Sub BuildCMatrices(ByRef numXs As Integer, ByRef xvx1(,) As Double, ByRef c(,) As Double, ByRef cp(,) As Double, ByRef tolerance As Double)
        End Sub
    End Module

End Namespace
