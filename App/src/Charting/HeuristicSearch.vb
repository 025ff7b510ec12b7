' Three evolutionary maximizers share RandomSource for every random draw and keep their arrays
' 1-based. RunPopulationSweep searches one value between d.MinValue and d.MaxValue, scoring it
' through HypothesisTests.AccumulateTableProbability and writing its population and best result
' back into d. RunDifferentialSearch and RunEvolutionSearch search several variables bounded by e
' and g, score them through EvaluateObjective, and return the best score in j and the generation
' counter in m. The first of these blends members toward the current best; the second uses ranked
' roulette selection with crossover. Both stop early once j is within 0.0005 of 18.5547.
Imports System.Math

Namespace Charting
Partial Module HeuristicSearch

    ''' <summary>
    ''' Fills and mutates the fields of d in place. It seeds a population around the range midpoint,
    ''' then runs generations of greedy blend-and-mutate steps. It stops after MaxGenerations or
    ''' after the first generation in which no candidate improved.
    ''' </summary>
    Public Sub RunPopulationSweep(ByRef d As Statistics.ScoreData, ByRef e As PlotData.NumericRecord)
        ' Purpose: Searches the range MinValue..MaxValue for the value with the highest score.
        'Each candidate is moved toward the best candidate, with occasional random mutation.

        Dim X1 As Integer
        Dim GenNum As Integer
        Dim R As Double
        Dim H As Integer, G As Integer
        Dim J As Double
        Dim Y As Integer
        Dim trialFitness As Double
        Dim trialValue As Double
        Dim Best() As Double

        ' Both arrays get PopulationSize+1 slots, with slot 0 left unused, and any previous
        ' contents are discarded.
        ReDim d.Fitness(d.PopulationSize)
        ReDim d.Candidates(d.PopulationSize)
        ' Best(GenNum) records the best fitness after each generation; Best(1) first holds the
        ' initial-population best and is then overwritten by generation 1.
        ReDim Best(d.MaxGenerations)

        d.BestIndex = 1
        ' The midpoint seeds both the population and the running best, so range 0..10 starts at 5.
        d.Candidates(1) = (d.MinValue + d.MaxValue) / 2
        ' J is a second output of the scoring call that this method does not read.
        HypothesisTests.AccumulateTableProbability(d.Candidates(1), e, d.Fitness(1), J)
        d.BestFitness = d.Fitness(1)
        d.BestValue = d.Candidates(1)
        Best(0) = d.BestFitness
        AppHelpers.Tick()
        For X1 = 2 To d.PopulationSize
CheckInBounds:
            ' Draws uniformly within InitialSpread times the range width on either side of the
            ' midpoint; spread 0.2 on 0..10 gives 3..7. Spreads above 0.5 can overshoot, which the
            ' redraw below handles.
            R = d.Candidates(1) + (2 * RandomSource.NextDouble() - 1) * d.InitialSpread * (d.MaxValue - d.MinValue)
            If R < d.MinValue Or R > d.MaxValue Then GoTo CheckInBounds
            d.Candidates(X1) = R
            HypothesisTests.AccumulateTableProbability(d.Candidates(X1), e, d.Fitness(X1), J)
            If d.Fitness(X1) > d.BestFitness Then
                d.BestFitness = d.Fitness(X1)
                d.BestIndex = X1
                d.BestValue = d.Candidates(X1)
            End If
        Next X1
        'best(1) is the best of the initial population.
        Best(1) = d.BestFitness
        ' Main loop of genetic algorithm:
        For GenNum = 1 To d.MaxGenerations
            d.Generation = GenNum
            AppHelpers.Tick()
            Y = 0
            For X1 = 1 To d.PopulationSize
CheckRange:
                ' Rate 0.3 moves candidate 2 toward best 8 as 2*0.7+8*0.3 = 3.8. Candidates change
                ' in place, so later members may blend toward a best that moved earlier in the
                ' same generation.
                trialValue = d.Candidates(X1) * (1 - d.Rate) + d.Candidates(d.BestIndex) * d.Rate
                ' Mutation fires with probability 1 - MutationThreshold.
                If RandomSource.NextDouble() > d.MutationThreshold Then
                    ' CInt rounds to nearest, so with PopulationSize 10 a draw of 0.97 gives 10+1
                    ' = 11, which the clamp turns into 10. Index 1 is reached only by draws below
                    ' 0.05.
                    G = CInt(CSng(RandomSource.NextDouble() * d.PopulationSize)) + 1
                    If G > d.PopulationSize Then G = d.PopulationSize
                    H = CInt(CSng(RandomSource.NextDouble() * d.PopulationSize)) + 1
                    If H > d.PopulationSize Then H = d.PopulationSize
                    trialValue = trialValue + d.Rate * (d.Candidates(G) - d.Candidates(H))
                End If
                ' Without a mutation, trialValue is a weighted mean of two in-range candidates and
                ' stays in range, so only the mutation step can push it out. Jumping back redraws
                ' both blend and mutation until the value fits.
                If trialValue < d.MinValue Or trialValue > d.MaxValue Then GoTo CheckRange
                If trialValue >= d.MinValue And trialValue <= d.MaxValue Then
                    HypothesisTests.AccumulateTableProbability(trialValue, e, trialFitness, J)
                End If
                ' trialFitness comes from the evaluation just above, so it always belongs to trialValue.
                If trialFitness > d.Fitness(X1) Then
                    Y = Y + 1
                    ' Greedy replacement: a member changes only when the trial scores strictly
                    ' higher, so each fitness never decreases.
                    d.Candidates(X1) = trialValue
                    d.Fitness(X1) = trialFitness
                    If d.Fitness(X1) > d.BestFitness Then
                        d.BestFitness = d.Fitness(X1)
                        d.BestIndex = X1
                        d.BestValue = d.Candidates(X1)
                    End If
                End If
            Next X1
            Best(GenNum) = d.BestFitness
            If Y = 0 Then Exit For
        Next GenNum
    End Sub

    ''' <summary>
    ''' Maximizes EvaluateObjective over d variables, drawing each variable between e and g. On
    ''' return, j holds the best score and m holds the generation reached, which is 21 after a full
    ''' run.
    ''' </summary>
    Public Sub RunDifferentialSearch(ByRef d As Integer, ByRef e() As Double, ByRef g() As Double, ByRef i() As Double, ByRef j As Double, ByRef m As Integer)
        ' Purpose: Maximizes the objective function of d variables, each between e(.) and g(.).
        '     Program Variables:
        '       Gen -- Maximum number of generations that will be produced.
        '       PopSize -- The size of the population.
        '       Pop(.,.) -- The values of the children of the population.
        '       Mut -- This determines how often a random mutation is made.
        '       Rate -- A constant between 0 and 1 that determines how close the children
        '              in the population are brought together.

        Dim n As Double
        Dim w As Integer
        Dim U As Integer
        Dim Gen As Integer
        Dim Mut As Double
        Dim Rate As Double
        Dim PopSize As Integer
        Dim Gen1 As Integer
        Dim Gen2 As Integer
        Dim Gen3 As Integer
        Dim Pop(,) As Double
        Dim PopF() As Double
        Dim Delta As Double
        Dim L As Integer
        Dim K As Integer


        Gen = 20
        Mut = 0.3
        Rate = 0.85

        PopSize = 20

        ' Twice PopSize members are created, but the generation loop and the mutation indices use
        ' only columns 1..PopSize. Columns above that can only supply the starting best U.
        Gen1 = PopSize * 2
        ' Row 0 of Pop holds each member's score and rows 1..d hold its coordinates; PopF is the
        ' trial vector, using the same layout.
        ReDim Pop(d, Gen1), PopF(d)
        ' Starts near the most negative Double so that the first evaluated member always becomes
        ' the best.
        j = -1.7E+308
        U = 1
        For w = 1 To Gen1
            For Gen2 = 1 To d
                Pop(Gen2, w) = (g(Gen2) - e(Gen2)) * RandomSource.NextRandom() + e(Gen2)
            Next Gen2
            ' Only coordinates 1 and 2 are passed to the objective, with mode argument 1.
            Pop(0, w) = EvaluateObjective(1, Pop(1, w), Pop(2, w))
            If Pop(0, w) > j Then j = Pop(0, w) : U = w
        Next w
        For m = 1 To Gen
            Gen3 = 0
            For w = 1 To PopSize
                For Gen2 = 1 To d
                    n = Pop(Gen2, w) * (1 - Rate) + Pop(Gen2, U) * Rate
                    If RandomSource.NextDouble() < Mut Then
                        L = CInt(CSng(RandomSource.NextDouble() * PopSize)) + 1
                        If L > PopSize Then L = PopSize
                        K = CInt(CSng(RandomSource.NextDouble() * PopSize)) + 1
                        If K > PopSize Then K = PopSize
                        n = n + Rate * (Pop(Gen2, L) - Pop(Gen2, K))
                    End If
                    ' Halves the step back toward the current member until the trial fits; a
                    ' member at 2 with trial -1 and bound 0 gives Delta 3 and a new trial of 0.5.
                    While n < e(Gen2)
                        Delta = Pop(Gen2, w) - n
                        n = Pop(Gen2, w) - Delta / 2
                    End While
                    While n > g(Gen2)
                        Delta = n - Pop(Gen2, w)
                        n = Pop(Gen2, w) + Delta / 2
                    End While
                    PopF(Gen2) = n
                Next Gen2
                PopF(0) = EvaluateObjective(1, PopF(1), PopF(2))
                ' Accepting copies row 0 as well, so the stored score stays paired with its
                ' coordinates.
                If PopF(0) > Pop(0, w) Then
                    Gen3 = Gen3 + 1
                    For Gen2 = 0 To d
                        Pop(Gen2, w) = PopF(Gen2)
                    Next Gen2
                    ' U changes immediately, so members later in this generation blend toward the
                    ' new best.
                    If PopF(0) > j Then j = PopF(0) : U = w
                End If
            Next w
            If Abs(j - 18.5547) < 0.0005 Then Exit For
        Next m
    End Sub

    ''' <summary>
    ''' Runs a ranked genetic search. It keeps the first CombinedSize ranked members in i, breeds
    ''' MaxPopulation pairs per generation from the top ParentCount ranks, and writes the children
    ''' over the lower ranks. j receives the absolute score of the top-ranked member.
    ''' </summary>
    Public Sub RunEvolutionSearch(ByRef d As Integer, ByRef e() As Double, ByRef g() As Double, ByRef i(,) As Double, ByRef j As Double, ByRef m As Integer)
        ' Genetic algorithm with roulette selection over the ranked population.
        ' Each mating produces two children with the crossover chosen by PopValue:
        '       0 : one point crossover
        '       1 : uniform arithmetic crossover
        '       2 : simple arithmetic crossover
        '       3 : fitness weighted arithmetic crossover
        ' Each variable X(i) stays between e(i) and g(i).

        Dim PopValue As Integer
        Dim MaxPopulation As Integer
        'population size
        Dim ParentCount As Integer
        Dim CombinedSize As Integer
        Dim InitialSize As Integer
        Dim QuitGen As Integer
        Dim MaxProb As Double
        Dim MutationRate As Double
        Dim i1 As Double, w1 As Double
        Dim RouletteProb() As Double
        Dim RouletteDistribution() As Integer
        Dim Pop(,) As Double
        Dim PopF() As Double, p2 As Integer, p1 As Integer
        Dim mate1 As Integer, WhichMate As Integer
        Dim mate2 As Integer
        Dim j1 As Double
        Dim RandomChild() As Double, D2 As Double
        Dim k1 As Integer
        Dim SortedPopF() As Double
        Dim Xx() As Double
        Dim QuitString As String
        Dim f1 As Integer
        Dim i2 As Double, r1 As Double
        Dim y1 As Integer
        Dim x1 As Integer


        ' These settings give MaxPopulation 10, ParentCount 20, CombinedSize 40 and InitialSize
        ' 160. Because PopValue is fixed at 3, only the fitness-weighted crossover runs.
        QuitGen = 20
        MutationRate = 0.2
        MaxPopulation = 10
        ParentCount = MaxPopulation * 2
        CombinedSize = ParentCount * 2
        InitialSize = CombinedSize * 4
        PopValue = 3
        QuitString = StringTable2.GetText(513877)

        ReDim Pop(d, InitialSize), i(d, CombinedSize), PopF(InitialSize), SortedPopF(CombinedSize), RouletteDistribution(InitialSize), RandomChild(d)

        'step1: Generate zeroth generation randomly
        j = -1.7E+308
        For p2 = 1 To InitialSize
            RouletteDistribution(p2) = p2
            For p1 = 1 To d
                Pop(p1, p2) = (g(p1) - e(p1)) * RandomSource.NextRandom() + e(p1)
            Next p1
            ' This uses mode argument 0, unlike RunDifferentialSearch.
            PopF(p2) = EvaluateObjective(0, Pop(1, p2), Pop(2, p2))
        Next p2

        'step2: Sort zeroth population
        RankUtilities.SortIndices2(InitialSize, PopF, RouletteDistribution)
        ' Only the first 40 of the 160 ranked members are copied into i. RouletteDistribution is
        ' then reset to the identity, and from here on it maps a rank slot to a column of i.
        For p2 = 1 To CombinedSize
            y1 = RouletteDistribution(p2)
            SortedPopF(p2) = PopF(y1)
            For p1 = 1 To d
                i(p1, p2) = Pop(p1, y1)
            Next p1
            RouletteDistribution(p2) = p2
        Next p2

        ReDim RouletteProb(ParentCount)

        j1 = ParentCount

        ' 20/2*21 = 210, which is the sum of ranks 1 to 20.
        j1 = j1 / 2 * (j1 + 1)
        MaxProb = ParentCount + 1

        For p2 = 1 To ParentCount
            ' This builds a cumulative table: rank 1 gets 20/210 and rank 20 gets 1/210, so the
            ' last entry reaches 1. RouletteProb(0) keeps its default value of 0.
            RouletteProb(p2) = RouletteProb(p2 - 1) + (MaxProb - p2) / j1
        Next p2

        ReDim Xx(d)
        ' An equal-weight cumulative table for the one-point crossover position; with d = 4 it
        ' holds 0.25, 0.5, 0.75 and 1.
        For p2 = 1 To d
            Xx(p2) = p2 / d
        Next p2

        m = 1
        Do While (m <= QuitGen)

            For p2 = 1 To MaxPopulation
                'select excatly 2 mate
                r1 = RandomSource.NextRandom()
                f1 = SelectIndex(r1, ParentCount, RouletteProb)
                i2 = RandomSource.NextRandom()
                WhichMate = SelectIndex(i2, ParentCount, RouletteProb)
                ' Tries up to 10 redraws for a distinct second mate; if all of them match, the two
                ' mates stay the same.
                If f1 = WhichMate Then

                    For p1 = 1 To 10
                        i2 = RandomSource.NextRandom()
                        WhichMate = SelectIndex(i2, ParentCount, RouletteProb)
                        If WhichMate <> f1 Then Exit For
                    Next p1
                End If

                ' Converts the selected rank slots into columns of i.
                mate1 = RouletteDistribution(f1)
                mate2 = RouletteDistribution(WhichMate)

                'crossover
                k1 = RouletteDistribution(p2 + ParentCount)
                ' The children overwrite the columns at ranks 21..30 and 31..40, so the top
                ' ParentCount members survive. f1 is reused here as a column index.
                f1 = RouletteDistribution(p2 + ParentCount + MaxPopulation)
                Select Case PopValue
                    Case 0
                        i2 = RandomSource.NextRandom()
                        ' Genes before position y1 copy one parent and genes after it copy the
                        ' other; the gene at y1 becomes a random blend of both.
                        y1 = SelectIndex(i2, d, Xx)
                        For x1 = 1 To d
                            If x1 < y1 Then
                                i(x1, k1) = i(x1, mate1)
                                i(x1, f1) = i(x1, mate2)
                            ElseIf x1 > y1 Then
                                i(x1, k1) = i(x1, mate2)
                                i(x1, f1) = i(x1, mate1)
                            Else
                                D2 = RandomSource.NextRandom()
                                i(x1, k1) = i(x1, mate2) - D2 * (i(x1, mate2) - i(x1, mate1))
                                i(x1, f1) = i(x1, mate1) - D2 * (i(x1, mate1) - i(x1, mate2))
                            End If
                        Next x1
                    Case 1
                        For x1 = 1 To d
                            D2 = RandomSource.NextRandom()
                            i(x1, k1) = i(x1, mate2) - D2 * (i(x1, mate2) - i(x1, mate1))
                            i(x1, f1) = i(x1, mate1) - D2 * (i(x1, mate1) - i(x1, mate2))
                        Next x1
                    Case 2
                        D2 = RandomSource.NextRandom()
                        For x1 = 1 To d
                            i(x1, k1) = i(x1, mate2) - D2 * (i(x1, mate2) - i(x1, mate1))
                            i(x1, f1) = i(x1, mate1) - D2 * (i(x1, mate1) - i(x1, mate2))
                        Next x1
                    Case 3
                        w1 = Math.Abs(SortedPopF(mate1))
                        i1 = Math.Abs(SortedPopF(mate2))
                        ' With scores of magnitude 6 and 2, D2 = 0.75, so child k1 becomes
                        ' 0.75*mate1 + 0.25*mate2, leaning toward the mate whose score has the
                        ' larger magnitude.
                        D2 = w1 / (w1 + i1)
                        For x1 = 1 To d
                            i(x1, k1) = i(x1, mate2) - D2 * (i(x1, mate2) - i(x1, mate1))
                            i(x1, f1) = i(x1, mate1) - D2 * (i(x1, mate1) - i(x1, mate2))
                        Next x1
                End Select
                For x1 = 1 To d
                    i2 = RandomSource.NextRandom()
                    ' Each gene is redrawn across its full bounds with probability MutationRate,
                    ' independently for each child.
                    If i2 < MutationRate Then i(x1, k1) = (g(x1) - e(x1)) * RandomSource.NextRandom() + e(x1)
                    i2 = RandomSource.NextRandom()
                    If i2 < MutationRate Then i(x1, f1) = (g(x1) - e(x1)) * RandomSource.NextRandom() + e(x1)
                Next x1
                ' Children are rescored before the combined re-sort, so the next parent selection
                ' ranks them alongside the survivors.
                SortedPopF(k1) = EvaluateObjective(0, i(1, k1), i(2, k1))
                SortedPopF(f1) = EvaluateObjective(0, i(1, f1), i(2, f1))
            Next p2

            'sort combine population
            RankUtilities.SortIndices2(CombinedSize, SortedPopF, RouletteDistribution)
            ' j takes the absolute score of the member in rank slot 1 after the re-sort.
            j = Abs(SortedPopF(RouletteDistribution(1)))
            If Abs(j - 18.5547) < 0.0005 Then Exit Do
            ' After a full run without an early exit, m ends at QuitGen+1.
            m = m + 1

        Loop

    End Sub

End Module
End Namespace
