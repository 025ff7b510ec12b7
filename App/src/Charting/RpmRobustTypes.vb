' Defines two serializable value types whose public fields hold model settings and results.
' RpmType holds numerator and denominator index arrays, coefficients and descriptive strings.
' RobustType holds iteration controls, tuning values and arrays for each coefficient. Each type
' implements ICloneable so a caller can take a snapshot with new array instances, because plain
' assignment of a structure would leave both copies sharing the same arrays.
Namespace Charting
Partial Module RpmRobustTypes
    <Serializable()> _
    Public Structure RpmType
        Implements ICloneable
        Dim Xtrans As Integer
        Dim Ytrans As Integer
        Dim MaxNumer As Integer
        Dim MaxDenom As Integer
        Dim Numer() As Integer
        Dim Denom() As Integer
        Dim Beta() As Double
        Dim NumerStr As String
        Dim DenomStr As String
        Dim NumerStr1 As String
        Dim DenomStr1 As String
        Dim Model1() As Integer
        Dim R2 As Double
        Dim NumXs As Integer

        ''' <summary>
        ''' Copies the scalar counts directly and gives Numer, Denom, Beta and Model1 their own
        ''' arrays, leaving any that were Nothing as Nothing. The boxed result must be converted
        ''' back to RpmType.
        ''' </summary>
        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim d As RpmType
            With d
                .Xtrans = Xtrans
                .Ytrans = Ytrans
                .MaxNumer = MaxNumer
                .MaxDenom = MaxDenom
                If (Not Numer Is Nothing) Then
                    .Numer = CType(Numer.Clone(), Integer())
                End If
                If (Not Denom Is Nothing) Then
                    .Denom = CType(Denom.Clone(), Integer())
                End If
                If (Not Beta Is Nothing) Then
                    .Beta = CType(Beta.Clone(), Double())
                End If
                ' The four strings are shared by reference, which is enough because String content
                ' cannot change.
                .NumerStr = NumerStr
                .DenomStr = DenomStr
                .NumerStr1 = NumerStr1
                .DenomStr1 = DenomStr1
                If (Not Model1 Is Nothing) Then
                    .Model1 = CType(Model1.Clone(), Integer())
                End If
                .R2 = R2
                .NumXs = NumXs
            End With
            Return d
        End Function
    End Structure

    <Serializable()> _
    Public Structure RobustType
        Implements ICloneable
        Dim AParameter As Double
        Dim Active As Double
        Dim Beta As Double(,)
        Dim TuningConstant As Double
        Dim Cs As Double
        Dim FormError As String
        Dim iter As Integer
        Dim Lambda As Double
        Dim LastBeta() As Double
        Dim MAD() As Double
        Dim MaxChange() As Double
        Dim MaxIters As Integer
        Dim MaxWeight As Double
        Dim MinBetaChng As Double
        Dim R25() As Double
        Dim R50() As Double
        Dim R75() As Double
        Dim R100() As Double
        Dim RobustLimit() As Double
        Dim RType As Integer
        Dim WCut As Double
        ''' <summary>
        ''' Follows the same rule as RpmType.Clone. Beta here is two-dimensional, and Array.Clone
        ''' keeps both bounds, so a 2-by-5 table stays 2-by-5.
        ''' </summary>
        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim d As RobustType
            With d
                .AParameter = AParameter
                .Lambda = Lambda
                .Active = Active
                If (Not Beta Is Nothing) Then
                    .Beta = CType(Beta.Clone(), Double(,))
                End If
                .TuningConstant = TuningConstant
                .Cs = Cs

                .FormError = FormError
                .iter = iter
                If (Not LastBeta Is Nothing) Then
                    .LastBeta = CType(LastBeta.Clone(), Double())
                End If
                If (Not MAD Is Nothing) Then
                    .MAD = CType(MAD.Clone(), Double())
                End If
                If (Not MaxChange Is Nothing) Then
                    .MaxChange = CType(MaxChange.Clone(), Double())
                End If
                .MaxIters = MaxIters
                .MaxWeight = MaxWeight
                .MinBetaChng = MinBetaChng
                ' R25 through R100 and the other one-dimensional arrays are each guarded
                ' separately. A partly filled structure therefore clones without error, and its
                ' unset arrays stay Nothing.
                If (Not R25 Is Nothing) Then
                    .R25 = CType(R25.Clone(), Double())
                End If
                If (Not R50 Is Nothing) Then
                    .R50 = CType(R50.Clone(), Double())
                End If
                If (Not R75 Is Nothing) Then
                    .R75 = CType(R75.Clone(), Double())
                End If
                If (Not R100 Is Nothing) Then
                    .R100 = CType(R100.Clone(), Double())
                End If
                If (Not RobustLimit Is Nothing) Then
                    .RobustLimit = CType(RobustLimit.Clone(), Double())
                End If

                .RType = RType
                .WCut = WCut
            End With
            ' The returned Object boxes the finished copy, so changes made through the box do not
            ' reach this instance.
            Return d
        End Function
    End Structure


End Module
End Namespace
