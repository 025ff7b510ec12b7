' Holds regression results in two serializable value types. Their fields are public, because Dim
' inside a Structure declares Public members. MRMatType carries only arrays: matrices, eigen data
' and statistics for each coefficient. MLSubModelType mixes arrays with scalar settings, counters
' and text. Assigning either structure copies only its array references, so both variables would
' share and change the same arrays. Each type's Clone instead returns a boxed copy with new array
' instances. Fields that were never set stay Nothing in the copy, so code must still check an
' array before indexing it.
Namespace Charting
Partial Module RegressionTypes
    ''' <summary>
    ''' Serializable lets the whole structure, including its Double, Integer and String arrays, go
    ''' through .NET runtime serialization.
    ''' </summary>
    <Serializable()> _
    Public Structure MRMatType
        Implements ICloneable
        ''' <summary>
        ''' Nothing in this structure allocates or sizes these arrays, so their bounds are whatever
        ''' the code that fills them chose.
        ''' </summary>
        Dim AMatrix As Double(,) 'Selected Values Matrix
        Dim Active() As Integer 'Determines If particular values is Active
        Dim AX As Double(,)  'Augment Matrix
        Dim Axx As Double(,)    'Augment Crossproduct Matrix
        Dim AxxEv() As Double '= Eigen Values
        Dim AxxEvC As Double(,) '= Eigen Vectors
        Dim Beta() As Double
        Dim C As Double(,) 'Invert of XX or X'X Matrix

        Dim Collab() As String
        Dim Corr As Double(,) 'Correlation of Xs and Ys
        Dim CorrEv() As Double '= Eigen Values
        Dim CorrEvC As Double(,) '= Eigen Vectors
        Dim Dfb() As Double

        Dim IncSeqSS() As Double 'Incremental Sums Of Squares, see SS()
        Dim InvDiag() As Double 'See sswp, diagonal of invert
        Dim Iss() As Integer
        Dim LastSS() As Double
        Dim MaxHold() As Double 'Maximum Allowable Value
        Dim Mean() As Double 'Mean of Xs and YS
        Dim MinHold() As Double 'Minimum Allowable Value
        Dim MuResid() As Double 'Residuals for Multiplicative Model
        Dim PartialCorr() As Double
        Dim SeBeta() As Double ' Standard Errors of Beta
        Dim SerialCorr() As Double
        Dim SimpleCorr() As Double
        Dim Smpr2() As Double
        Dim Sqr2() As Double
        Dim SsResid() As Double
        Dim StdBeta() As Double
        Dim TvBeta() As Double ' t-values
        Dim TpBeta() As Double ' p-values of Beta
        Dim VarianceInflation() As Double 'Variance Inflation Coefficents
        Dim XX As Double(,) 'Augment Crossproduct Matrix
        Dim XXI As Double(,)    'Similar to C
        ''' <summary>
        ''' Friend limits calls by name to this assembly, but any caller can reach the method
        ''' through the ICloneable interface. The result is boxed as Object, so callers convert it
        ''' back to MRMatType with CType or DirectCast.
        ''' </summary>
        Friend Function Clone() As Object Implements ICloneable.Clone
            ' d starts as the structure's default value, so each of its arrays is Nothing until a
            ' branch below replaces it.
            Dim d As MRMatType
            With d
                ' Each guard leaves the copy's field as Nothing when the source field is Nothing,
                ' because calling Clone on a null array would throw a NullReferenceException.
                If (Not AMatrix Is Nothing) Then
                    ' Array.Clone builds a new array with the same rank and bounds and copies the
                    ' element values into it. For a 3-by-4 AMatrix, the copy is a separate 3-by-4
                    ' array holding the same 12 numbers, so a later write to either array does not
                    ' show in the other. CType is needed because Array.Clone returns Object.
                    .AMatrix = CType(AMatrix.Clone(), Double(,))
                End If
                If (Not Active Is Nothing) Then
                    .Active = CType(Active.Clone(), Integer())
                End If
                If (Not AX Is Nothing) Then
                    .AX = CType(AX.Clone(), Double(,))
                End If
                If (Not Axx Is Nothing) Then
                    .Axx = CType(Axx.Clone(), Double(,))
                End If
                If (Not AxxEv Is Nothing) Then
                    .AxxEv = CType(AxxEv.Clone(), Double())
                End If
                If (Not AxxEvC Is Nothing) Then
                    .AxxEvC = CType(AxxEvC.Clone(), Double(,))
                End If
                If (Not Beta Is Nothing) Then
                    .Beta = CType(Beta.Clone(), Double())
                End If
                If (Not C Is Nothing) Then
                    .C = CType(C.Clone(), Double(,))
                End If

                If (Not Collab Is Nothing) Then
                    ' The new String array points to the same String objects as the source.
                    ' Strings cannot be edited in place, so the two arrays still change
                    ' independently.
                    .Collab = CType(Collab.Clone(), String())
                End If
                If (Not Corr Is Nothing) Then
                    .Corr = CType(Corr.Clone(), Double(,))
                End If
                If (Not CorrEv Is Nothing) Then
                    .CorrEv = CType(CorrEv.Clone(), Double())
                End If
                If (Not CorrEvC Is Nothing) Then
                    .CorrEvC = CType(CorrEvC.Clone(), Double(,))
                End If
                If (Not Dfb Is Nothing) Then
                    .Dfb = CType(Dfb.Clone(), Double())
                End If


                If (Not IncSeqSS Is Nothing) Then
                    .IncSeqSS = CType(IncSeqSS.Clone(), Double())
                End If
                If (Not InvDiag Is Nothing) Then
                    .InvDiag = CType(InvDiag.Clone(), Double())
                End If
                If (Not Iss Is Nothing) Then
                    .Iss = CType(Iss.Clone(), Integer())
                End If
                If (Not LastSS Is Nothing) Then
                    .LastSS = CType(LastSS.Clone(), Double())
                End If
                If (Not MaxHold Is Nothing) Then
                    .MaxHold = CType(MaxHold.Clone(), Double())
                End If
                If (Not Mean Is Nothing) Then
                    .Mean = CType(Mean.Clone(), Double())
                End If
                If (Not MinHold Is Nothing) Then
                    .MinHold = CType(MinHold.Clone(), Double())
                End If
                If (Not MuResid Is Nothing) Then
                    .MuResid = CType(MuResid.Clone(), Double())
                End If
                If (Not PartialCorr Is Nothing) Then
                    .PartialCorr = CType(PartialCorr.Clone(), Double())
                End If
                If (Not SeBeta Is Nothing) Then
                    .SeBeta = CType(SeBeta.Clone(), Double())
                End If
                If (Not SerialCorr Is Nothing) Then
                    .SerialCorr = CType(SerialCorr.Clone(), Double())
                End If
                If (Not SimpleCorr Is Nothing) Then
                    .SimpleCorr = CType(SimpleCorr.Clone(), Double())
                End If
                If (Not Smpr2 Is Nothing) Then
                    .Smpr2 = CType(Smpr2.Clone(), Double())
                End If
                If (Not Sqr2 Is Nothing) Then
                    .Sqr2 = CType(Sqr2.Clone(), Double())
                End If
                If (Not SsResid Is Nothing) Then
                    .SsResid = CType(SsResid.Clone(), Double())
                End If
                If (Not StdBeta Is Nothing) Then
                    .StdBeta = CType(StdBeta.Clone(), Double())
                End If
                If (Not TvBeta Is Nothing) Then
                    .TvBeta = CType(TvBeta.Clone(), Double())
                End If
                If (Not TpBeta Is Nothing) Then
                    .TpBeta = CType(TpBeta.Clone(), Double())
                End If
                If (Not VarianceInflation Is Nothing) Then
                    .VarianceInflation = CType(VarianceInflation.Clone(), Double())
                End If
                If (Not XX Is Nothing) Then
                    .XX = CType(XX.Clone(), Double(,))
                End If
                If (Not XXI Is Nothing) Then
                    .XXI = CType(XXI.Clone(), Double(,))
                End If
            End With
            ' Returning the local boxes the finished copy into an Object.
            Return d
        End Function
    End Structure
    ''' <summary>
    ''' Works like MRMatType, with serialization and new arrays on Clone. It also holds scalar
    ''' counters, flags and text, which Clone copies by plain assignment.
    ''' </summary>
    <Serializable()> _
    Public Structure MLSubModelType
        Implements ICloneable
        ''' <summary>
        ''' This Beta is two-dimensional, while MRMatType.Beta is one-dimensional, so one cannot be
        ''' assigned to the other directly.
        ''' </summary>
        Dim Beta As Double(,) 'Coeffients
        Dim Classified As Double(,)
        Dim ConEps As Double
        Dim CSeparation As Integer
        Dim Deviance As Double
        Dim DimHess As Integer
        Dim DoClassified As Integer
        Dim Hessian As Double(,)
        Dim IError As Integer
        Dim IH() As Integer
        Dim Iterations As Integer
        Dim IXD() As Integer
        Dim LLBest As Double
        Dim LogLikeSat As Double
        Dim LogLike As Double ' Log Likelihood of the fitted model
        Dim Message As String
        Dim Model As String
        Dim NumBs As Integer 'Total Number of Bs
        Dim NumActiveXs As Integer
        Dim QSeparation As Integer
        Dim Residuals() As Double
        Dim ROCC() As Double
        Dim SaveBeta As Integer
        Dim SaveHessian As Integer
        Dim SavePred As Integer
        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim d As MLSubModelType
            With d
                If (Not Beta Is Nothing) Then
                    .Beta = CType(Beta.Clone(), Double(,))
                End If
                If (Not Classified Is Nothing) Then
                    .Classified = CType(Classified.Clone(), Double(,))
                End If
                ' Double and Integer fields are values, so plain assignment already gives the copy
                ' its own storage.
                .ConEps = ConEps
                .CSeparation = CSeparation
                .Deviance = Deviance
                .DimHess = DimHess
                .DoClassified = DoClassified
                If (Not Hessian Is Nothing) Then
                    .Hessian = CType(Hessian.Clone(), Double(,))
                End If

                .IError = IError
                If (Not IH Is Nothing) Then
                    .IH = CType(IH.Clone(), Integer())
                End If
                .Iterations = Iterations
                If (Not IXD Is Nothing) Then
                    .IXD = CType(IXD.Clone(), Integer())
                End If
                .LLBest = LLBest
                .LogLikeSat = LogLikeSat
                .LogLike = LogLike
                ' Message and Model share the same String instances with the source, and that text
                ' cannot change in place.
                .Message = Message
                .Model = Model
                .NumBs = NumBs
                .NumActiveXs = NumActiveXs
                .QSeparation = QSeparation
                If (Not Residuals Is Nothing) Then
                    .Residuals = CType(Residuals.Clone(), Double())
                End If
                If (Not ROCC Is Nothing) Then
                    .ROCC = CType(ROCC.Clone(), Double())
                End If
                .SaveBeta = SaveBeta
                .SaveHessian = SaveHessian
                .SavePred = SavePred
            End With
            Return d
        End Function
    End Structure

End Module
End Namespace
