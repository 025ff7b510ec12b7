Option Strict Off
Option Explicit On

Namespace Charting
    ''' <summary>
    ''' The program's uniform random numbers in [0, 1), drawn from the Visual Basic generator so
    ''' that one seed gives one sequence across all callers.
    ''' </summary>
    Module RandomSource

        ''' <summary>Next uniform number in [0, 1).</summary>
        Public Function NextDouble() As Double
            Return CDbl(Rnd())
        End Function

        ''' <summary>Next uniform number in [0, 1) (same as NextDouble).</summary>
        Public Function NextRandom() As Double
            Return NextDouble()
        End Function

        ''' <summary>Next uniform number in [0, 1) (same as NextDouble).</summary>
        Public Function NextValue() As Double
            Return NextDouble()
        End Function

        ''' <summary>Next uniform number in [0, 1) (same as NextDouble).</summary>
        Public Function RndUniform() As Double
            Return NextDouble()
        End Function

        ''' <summary>Next uniform number in [0, 1) as a Single.</summary>
        Public Function NextSingle() As Single
            Return Rnd()
        End Function

        ''' <summary>Starts a repeatable sequence from seed (see SetSeed).</summary>
        Public Sub Seed(ByVal value As Double)
            Rnd(-1)
            Randomize(value)
        End Sub

        ''' <summary>
        ''' Starts the sequence. A seed of 0 starts from the clock and hands the seed it used back
        ''' through usedSeed; any other seed gives a repeatable sequence.
        ''' </summary>
        Public Sub SetSeed(ByVal seed As Object, Optional ByRef usedSeed As Object = Nothing)
            Dim value As Double = MathHelper.ReadDouble(seed)
            If value = 0 Then value = Math.Floor(DateAndTime.Timer * 1000.0) Mod 2147483647.0 + 1
            Rnd(-1)
            Randomize(value)
            usedSeed = value
        End Sub

        ''' <summary>Starts the sequence from the clock and hands back the seed it used.</summary>
        Public Sub InitializeSeed(ByRef seed As Single)
            Dim used As Object = Nothing
            SetSeed(0, used)
            seed = CSng(used)
        End Sub

    End Module
End Namespace
