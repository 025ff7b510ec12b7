''' <summary>
''' Parameter records of the one-proportion power calculation (PowerCalculator2); AppLayout's
''' PassTypes holds the records that only its reports read.
''' </summary>
Public Module PassTypes

    ''' <summary>Settings of a one-proportion power run that the calculation only reads.</summary>
    Public Structure PassProp1Type
        Public AltHypo As BRAVATRO.Enums._AltHypo
        ''' <summary>One- or two-sided; the one-sided AltHypo follows P1 against P0.</summary>
        Public AltHypo2 As BRAVATRO.EnumsFromPASS._AltHypo2
        ''' <summary>The sides that the entered P0 and P1 values take together.</summary>
        Public AltHypoDirection As BRAVATRO.EnumsFromPASS._AltHypoDirection2
        ''' <summary>Population size for the finite-population correction; 0 or less means none.</summary>
        Public PopN As Double
        ''' <summary>The test whose results are copied out of T; 0 is the exact binomial test.</summary>
        Public WhichTest As Integer
        Public ComputeAllTests As Boolean
        ''' <summary>Above this N the normal approximation replaces the exact power.</summary>
        Public MaxNExactPower As Integer
        Public CalcApproxPower As Integer
        ''' <summary>Set to 1 when N exceeded MaxNExactPower and the approximation was used.</summary>
        Public ApproxUsedForExact As Integer
        ''' <summary>How P1 is entered (see ComputeOutcomeProbability's WhichParm).</summary>
        Public ParmType As Integer
        ''' <summary>How P0 is entered (see ComputeOutcomeProbability's WhichParm).</summary>
        Public MarginType As Integer
        Public SolveFor As Integer
        ''' <summary>0 searches P0 below P1, anything else above it.</summary>
        Public Search As Integer
    End Structure

    ''' <summary>Results of one test statistic.</summary>
    Public Structure TestResultType
        Public ZCalc As Double
        Public ZCrit As Double
        Public Beta As Double
        Public Power As Double
        Public ActAlpha As Double
    End Structure

    ''' <summary>The values of one column of a one-proportion power run and its results.</summary>
    Public Structure PASSProp1aType
        Public P0 As Double
        Public P1 As Double
        Public N As Double
        Public Alpha As Double
        Public Beta As Double
        Public Power As Double
        Public ActAlpha As Double
        Public BetaTrial As Double
        Public PowerTrial As Double
        ''' <summary>Critical counts: R0 for one-sided tests, R01 and R02 for two-sided ones.</summary>
        Public R0 As Double
        Public R01 As Double
        Public R02 As Double
        Public Old1 As Double
        Public Old2 As Double
        Public Iter As Integer
        Public Finish As Integer
        ''' <summary>Number of approximate tests held in T(1) to T(NumTests).</summary>
        Public NumTests As Integer
        ''' <summary>T(0) is the exact test, T(1) to T(NumTests) the approximate ones.</summary>
        Public T() As TestResultType
    End Structure

End Module
