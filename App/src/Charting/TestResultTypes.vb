' Holds the result records for the statistical tests, each a Serializable structure whose Clone
' returns a boxed copy. The records nest: Ttest2TwoMeansType holds three Ttest1Type values, and
' each Ttest1Type holds two Hypo2Type values. Each level clones the level below, so copying the
' outer record walks the whole tree. MeanType, EquivalenceType and AgreementType hold only Double
' and Integer fields, so their clones match plain assignment. MannWhitneytype is the only record
' here with arrays, and its Clone duplicates them when they are present.
Imports System.Math

Namespace Charting
Partial Module TestResultTypes

#Region "Public Structures"

#Region "Group Structures"

    ''' <summary>
    ''' This record groups three Ttest1Type results with three scalar fields, and cloning it reaches
    ''' down two levels of nested structures.
    ''' </summary>
    <Serializable()> Public Structure Ttest2TwoMeansType : Implements ICloneable

        Dim Equal As Ttest1Type
        Dim Unequal As Ttest1Type
        Dim Z As Ttest1Type
        Dim FRatio As Double
        Dim FProb As Double
        Dim Faccept As Integer

        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim ClonedFE As Ttest2TwoMeansType
            With ClonedFE
                ' Each Ttest1Type is copied through its Clone, which in turn clones Power05 and
                ' Power01; the Object result is converted back to Ttest1Type on assignment.
                .Equal = Equal.Clone
                .Unequal = Unequal.Clone
                .Z = Z.Clone
                .FRatio = FRatio
                .FProb = FProb
                .Faccept = Faccept
            End With
            Return ClonedFE
        End Function 'clone

    End Structure 'Ttest2TwoMeansType

    ''' <summary>
    ''' Ttest1Type is used three times inside Ttest2TwoMeansType. Power05 and Power01 are its only
    ''' fields that are not plain numbers.
    ''' </summary>
    <Serializable()> Public Structure Ttest1Type : Implements ICloneable

        Dim HypoValue As Double
        Dim Alpha As Double
        Dim Diff As Double
        Dim df As Double
        Dim SE As Double
        Dim StdDev As Double
        Dim TValue As Double
        Dim TprobBoth As Double
        Dim TprobLower As Double
        Dim TprobUpper As Double
        Dim Power05 As Hypo2Type
        Dim Power01 As Hypo2Type
        Dim LCL As Double
        Dim UCL As Double
        Dim TAlpha As Double

        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim ClonedFE As Ttest1Type
            With ClonedFE
                .HypoValue = HypoValue
                .Alpha = Alpha
                .Diff = Diff
                .df = df
                .SE = SE
                .StdDev = StdDev
                .TValue = TValue
                .TprobBoth = TprobBoth
                .TprobLower = TprobLower
                .TprobUpper = TprobUpper
                ' Hypo2Type values are copied through their own Clone rather than by assignment,
                ' so the copy follows whatever that Clone defines.
                .Power05 = Power05.Clone
                .Power01 = Power01.Clone
                .LCL = LCL
                .UCL = UCL
                .TAlpha = TAlpha

            End With
            Return ClonedFE
        End Function 'clone

    End Structure 'Ttest1Type

    ''' <summary>
    ''' Every field is a Double, so Clone matches assigning the structure, while still letting
    ''' MeanType be used through ICloneable like the other records.
    ''' </summary>
    <Serializable()> Public Structure MeanType : Implements ICloneable
        ' This structure is used for any variables associated with calculating and
        '    reporting the mean and/or mean confidence interval.

        Dim Alpha As Double
        Dim LCL As Double
        Dim LCLMedian As Double
        Dim Mean As Double
        Dim Median As Double
        Dim N As Double
        Dim SE As Double
        Dim StdDev As Double
        Dim SumSquares As Double
        Dim SWilkValue As Double
        Dim SWilkProb As Double
        Dim TAlpha As Double
        Dim UCL As Double
        Dim UCLMedian As Double

        Friend Function Clone() As Object Implements ICloneable.Clone
            ' A field left out of this With block comes back as zero in the copy, because the
            ' local starts at its default values.
            Dim ClonedFE As MeanType
            With ClonedFE
                .Alpha = Alpha
                .LCL = LCL
                .LCLMedian = LCLMedian
                .Mean = Mean
                .Median = Median
                .N = N
                .SE = SE
                .StdDev = StdDev
                .SumSquares = SumSquares
                .SWilkValue = SWilkValue
                .SWilkProb = SWilkProb
                .TAlpha = TAlpha
                .UCL = UCL
                .UCLMedian = UCLMedian

            End With
            Return ClonedFE

        End Function

    End Structure 'MeanType
#End Region

#Region "Private Structures"

    ''' <summary>
    ''' Clone copies all thirteen fields by assignment; none of them is a reference, so the copy is
    ''' fully independent of the source.
    ''' </summary>
    <Serializable()> Public Structure EquivalenceType : Implements ICloneable

        Dim Alpha As Double         'Significance level
        Dim DF As Double
        Dim Diff As Double          'Effect size
        Dim MarginPercent As Double 'As a percent from the center
        Dim MarginType As Integer   'Absolute or percent
        Dim MarginValue As Double   'Actual margin value
        Dim SE As Double            'Standard error of the effect size
        Dim StdDev As Double        'StdDeviation Diff
        Dim TValueLower As Double   'Test Statistic, lower
        Dim TValueUpper As Double   'Test Statistic, upper
        Dim TProbLower As Double    'Prob Value, lower
        Dim TProbUpper As Double    'Prob Value, upper
        ''' <summary>
        ''' Clone copies the stored value as it is; nothing in this structure keeps it in step with
        ''' TProbLower and TProbUpper.
        ''' </summary>
        Dim TProbMax As Double      'Max(Prob value lower,upper)

        Friend Function Clone() As Object Implements ICloneable.Clone

            ' As in the other records, the local starts at defaults, so every field must be listed
            ' in the With block to survive the copy.
            Dim ClonedFE As EquivalenceType
            With ClonedFE
                .Alpha = Alpha
                .DF = DF
                .Diff = Diff
                .MarginPercent = MarginPercent
                .MarginType = MarginType
                .MarginValue = MarginValue
                .SE = SE
                .StdDev = StdDev
                .TValueLower = TValueLower
                .TValueUpper = TValueUpper
                .TProbLower = TProbLower
                .TProbUpper = TProbUpper
                .TProbMax = TProbMax
            End With
            Return ClonedFE

        End Function 'clone


    End Structure 'EquivalenceType

    ''' <summary>
    ''' All sixteen fields are numbers, so Clone produces the same result as assigning the
    ''' structure.
    ''' </summary>
    <Serializable()> Public Structure AgreementType : Implements ICloneable

        Dim CIAlpha As Double
        Dim DataFlag As Integer
        Dim DiffMean As Double
        Dim DiffMeanLCL As Double
        Dim DiffMeanUCL As Double
        Dim DiffSD As Double
        Dim LowLimit As Double
        Dim LowLimitLCL As Double
        Dim LowLimitUCL As Double
        Dim LmtMultiplier As Double
        Dim N As Double
        Dim SDLimit As Double
        Dim TMult As Double
        Dim UpLimit As Double
        Dim UpLimitLCL As Double
        Dim UpLimitUCL As Double

        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim ClonedFE As AgreementType
            ' Each lower and upper limit is copied together with its own confidence bounds as
            ' separate scalars; no field is derived from another here.
            With ClonedFE
                .CIAlpha = CIAlpha
                .DataFlag = DataFlag
                .DiffMean = DiffMean
                .DiffMeanLCL = DiffMeanLCL
                .DiffMeanUCL = DiffMeanUCL
                .DiffSD = DiffSD
                .LowLimit = LowLimit
                .LowLimitLCL = LowLimitLCL
                .LowLimitUCL = LowLimitUCL
                .LmtMultiplier = LmtMultiplier
                .N = N
                .SDLimit = SDLimit
                .TMult = TMult
                .UpLimit = UpLimit
                .UpLimitLCL = UpLimitLCL
                .UpLimitUCL = UpLimitUCL

            End With
            Return ClonedFE

        End Function 'clone

    End Structure 'AgreementType

    ''' <summary>
    ''' This record has five array fields and four Hypo2Type fields; plain assignment would leave
    ''' copies sharing the arrays, which Clone avoids.
    ''' </summary>
    <Serializable()> Public Structure MannWhitneytype : Implements ICloneable

        Dim G1 As Integer
        Dim G2 As Integer
        Dim Diff0 As Double
        Dim N() As Double
        Dim VarName() As String
        Dim U() As Double
        Dim Wnmean() As Double
        Dim SumRanks() As Double
        Dim Multiplicity As Double
        Dim NumTieSets As Double
        Dim wnsigma As Double
        Dim Z As Double
        Dim ZProb As Hypo2Type
        Dim zProbcc As Hypo2Type
        Dim ExactProb As Hypo2Type
        Dim zcc As Hypo2Type
        Dim ksmaxdiff12 As Double
        Dim ksmaxdiff21 As Double
        Dim KSMaxdiffAbs As Double
        Dim KSProb95 As Double
        Dim ksprobExact As Double
        Dim ksprobExactLessThan As Double
        Dim ksprobExactGreaterThan As Double

        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim ClonedFE As MannWhitneytype
            With ClonedFE
                .G1 = G1
                .G2 = G2
                .Diff0 = Diff0
                ' Each array is cloned only when present, so a record that was never filled copies
                ' with Nothing instead of failing on a null array; Array.Clone of Double or String
                ' elements gives a separate array holding the same values.
                If Not N Is Nothing Then : .N = N.Clone : End If
                If Not VarName Is Nothing Then : .VarName = VarName.Clone : End If
                If Not U Is Nothing Then : .U = U.Clone : End If
                If Not Wnmean Is Nothing Then : .Wnmean = Wnmean.Clone : End If
                If Not SumRanks Is Nothing Then : .SumRanks = SumRanks.Clone : End If
                If Not N Is Nothing Then : .N = N.Clone : End If
                ' The remaining scalar fields copy by assignment, independently of whether the
                ' arrays above were present.
                .Multiplicity = Multiplicity
                .NumTieSets = NumTieSets
                .wnsigma = wnsigma
                .Z = Z
                ' Hypo2Type results go through their own Clone, as in Ttest1Type, so the copy
                ' follows whatever copying that type defines.
                .ZProb = ZProb.Clone
                .zProbcc = zProbcc.Clone
                .ExactProb = ExactProb.Clone
                .zcc = zcc.Clone
                .ksmaxdiff12 = ksmaxdiff12
                .ksmaxdiff21 = ksmaxdiff21
                .KSMaxdiffAbs = KSMaxdiffAbs
                .KSProb95 = KSProb95
                .ksprobExact = ksprobExact
                .ksprobExactLessThan = ksprobExactLessThan
                .ksprobExactGreaterThan = ksprobExactGreaterThan
            End With
            ' The copy is returned boxed, so callers need CType or an implicit conversion to get a
            ' MannWhitneytype back.
            Return ClonedFE
        End Function 'clone

    End Structure 'MannWhitneyType

#End Region
#End Region

End Module
End Namespace
