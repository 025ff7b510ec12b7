Namespace Charting
Partial Friend NotInheritable Class ReportTableBuilder

#Region "Local Variables"


#End Region

#Region "Analysis"

   Private Sub ComputeCodes()

      ' With one value, the base factor count is the one solved in ValidateParameters. Otherwise
      ' every factor is a base factor, GeneratorCount becomes 0 and no generators are sought.
      If ReplicateCount = 1 Then
         BaseFactorCount = SolvedBaseFactorCount
      Else
         BaseFactorCount = FactorCount
      End If

      GeneratorCount = FactorCount - BaseFactorCount
      ' Number of effects from BaseFactorCount base factors, e.g. 3 factors give 2^3 - 1 = 7.
      ItemCount = 2 ^ BaseFactorCount - 1

      '**********************************************************************************
      '  FINALLY, we come to the fun part -- generate all of the possible combinations
      '  of 1 and -1 for the individual factors. The number of combinations is NC.
      '**********************************************************************************

      ReDim ColumnNames(ItemCount + 1)
      _charIndex = 0
      LastRank = 0
      ColumnNames(0) = StringTable2.GetText(50052)
      ' Each new letter is appended to every earlier label, so k letters give 2^k - 1 labels (A,
      ' B, AB, C, AC, BC, ABC). The count lands exactly on ItemCount.
      Do
         If LastRank Mod 20 = 0 Then
            AppHelpers.Tick()
         End If

         LastRank = LastRank + 1
         GroupLabel = Chr(_charIndex + 65)
         ColumnNames(LastRank) = GroupLabel

         For MaxRank = 1 To LastRank - 1
            LastRank = LastRank + 1
            ColumnNames(LastRank) = ColumnNames(MaxRank) & GroupLabel
         Next MaxRank
         _charIndex = _charIndex + 1

      Loop Until LastRank >= ItemCount

      ReDim RunWeights(_sampleCount)
      ReDim DefiningWords(GeneratorCount)
      ReDim GeneratorWords(GeneratorCount)
      ReDim RunTermWeightedSums(LastIndex)
      ReDim EffectWeightedSums(ItemCount)
      ReDim FactorWeightedSums(FactorCount)
      ReDim Groups(ItemCount)

      If Level > 1 Then
         BuildDesignMatrix(LastVisible, Counts)
      End If

      ReDim EffectSigns(_sampleCount, ItemCount)

      For LastRank = 1 To _sampleCount
         If LastRank Mod 10 = 0 Then
            AppHelpers.Tick()
         End If

         ' Random weights reduce each ±1 column to one number, so columns that are equal or
         ' opposite give sums of equal magnitude.
         RunWeights(LastRank) = RandomSource.NextDouble()

         For FirstRank = 1 To ItemCount
            MaxRank = 1
            MinRank = Len(ColumnNames(FirstRank))
            For _charIndex = 1 To MinRank
               ' Maps a letter to its factor column, with "A" as column 1.
               CurrentRank = Asc(Mid(ColumnNames(FirstRank), _charIndex, 1)) - 64
               If _signMatrix(LastRank, CurrentRank) = -1 Then
                  MaxRank = -MaxRank
               End If
            Next _charIndex
            ' The effect's sign is the product of its factors' signs, flipping once for each -1
            ' factor.
            EffectSigns(LastRank, FirstRank) = MaxRank
            EffectWeightedSums(FirstRank) = EffectWeightedSums(FirstRank) + MaxRank * RunWeights(LastRank)
         Next FirstRank

         For _charIndex = 1 To FactorCount
            FactorWeightedSums(_charIndex) = FactorWeightedSums(_charIndex) + RunWeights(LastRank) * _signMatrix(LastRank, _charIndex)
         Next _charIndex

         If Level > 1 Then
            For _charIndex = 1 To LastIndex
               MaxRank = Counts(Ends(LastRank), _charIndex)
               RunTermWeightedSums(_charIndex) = RunTermWeightedSums(_charIndex) + MaxRank * RunWeights(LastRank)
            Next _charIndex
         End If

      Next LastRank

      '************************************************
      '  Now, we can get the processing rolling.
      '  Check the Highest Order effects first.
      '************************************************

      For GeneratorIndex = 1 To GeneratorCount
         _charIndex = GeneratorIndex + BaseFactorCount
         For FirstRank = 1 To ItemCount
            ' Exact comparison works because both sums add the same products in the same run
            ' order, and a negated column gives the exact negation. A match means the extra factor
            ' is aliased with that effect. GeneratorWords gets the effect label followed by the factor's
            ' letter, e.g. ABC and the fourth factor give ABCD.
            If Math.Abs(EffectWeightedSums(FirstRank)) = Math.Abs(FactorWeightedSums(_charIndex)) Then
               GeneratorWords(GeneratorIndex) = ColumnNames(FirstRank) & Chr(_charIndex + 64)
               ' Forces the loop to end. After Next the counter is ItemCount + 11, while no match
               ' leaves it at ItemCount + 1, which the check below treats as failure.
               FirstRank = ItemCount + 10
            End If
         Next FirstRank
         If FirstRank < ItemCount + 10 Then
            _errorMessage = StringTable2.GetText(909661)
            Exit Sub
         End If
      Next GeneratorIndex

      Caption = ""

      '************************************************
      '   Find the Sums Of Squares Error Terms For The Run Terms.
      '   Now, we can calculate the sum of squares for each of
      '   the columns of the design matrix. 
      '************************************************

      If Level > 1 Then
         ReDim RunTermProjection(_sampleCount, _sampleCount)
         ReDim RunTermSumSquares(LastIndex)

         'Calculate S for each Factor.

         For LastRank = 1 To _sampleCount
            If LastRank Mod 10 = 0 Then
               AppHelpers.Tick()
               RichTextHelper.AppendNote(Panel.RichTextBox_Notes, StringTable2.GetText(909752) & LastRank)
            End If
            For FirstRank = 1 To LastIndex
               ' Sum of squares of each run-term column, used to normalise the projection below.
               RunTermSumSquares(FirstRank) = RunTermSumSquares(FirstRank) + (Counts(Ends(LastRank), FirstRank)) ^ 2
            Next FirstRank
         Next LastRank

         'Calculate the Sum of Squares Error Entries.

         For LastRank = 1 To _sampleCount
            If LastRank Mod 2 = 0 Then
               AppHelpers.Tick()
               RichTextHelper.AppendNote(Panel.RichTextBox_Notes, StringTable2.GetText(909785) & LastRank)
            End If
            For Depth = 1 To _sampleCount
               For FirstRank = 1 To LastIndex
                  ' Builds the projection onto the run-term columns as the sum over columns of c_i
                  ' * c_j / S.
                  RunTermProjection(LastRank, Depth) = RunTermProjection(LastRank, Depth) + (CDbl(Counts(Ends(LastRank), FirstRank)) * Counts(Ends(Depth), FirstRank)) / RunTermSumSquares(FirstRank)
               Next FirstRank
            Next Depth
         Next LastRank

         '************************************************
         '   Find the Sums Of Squares Error Terms For The Intercept
         '   And Run Terms. System Process Step 3.
         '************************************************

         ReDim Groups(ItemCount)
         ReDim Indices(ItemCount)
         FirstIndex = 0
         For FirstRank = 1 To ItemCount
            AppHelpers.Tick()
            RichTextHelper.AppendNote(Panel.RichTextBox_Notes, StringTable2.GetText(909818) & FirstRank & StringTable2.GetText(268544) & ItemCount)
            Weight = 0
            For LastRank = 1 To _sampleCount
               For Depth = 1 To _sampleCount
                  ' Weight is the effect's sign column multiplied on both sides by that
                  ' projection, so it measures how much of the effect lies in the run terms.
                  Weight = Weight + EffectSigns(LastRank, FirstRank) * EffectSigns(Depth, FirstRank) * RunTermProjection(LastRank, Depth)
               Next Depth
            Next LastRank
            ' Groups lists passing effects in positions 1 to FirstIndex, and Indices flags them by
            ' effect number.
            If Weight > ReportSettings.Tolerance Then
               FirstIndex = FirstIndex + 1
               Groups(FirstIndex) = FirstRank
               Indices(FirstRank) = 1
            End If
         Next FirstRank
      End If

   End Sub

#End Region

#Region "Helper"
   Private Sub CollectUniqueCodes()

      '************************************************
      '  Find All Second-Order Models With An Intercept Term
      '  Of 0 (Zero).
      '  System Process Step 5.1
      '************************************************
      MaxDefiningWords = 2 ^ GeneratorCount - 1
      ' GeneratorCount generators give at most 2^GeneratorCount - 1 distinct words, and the duplicate check below
      ' keeps DefiningWordCount within that.
      ReDim DefiningWords(MaxDefiningWords)
      DefiningWordCount = 0

      'ACCUMULATE EACH PREVIOUS TERM

      For FirstRank = 1 To GeneratorCount
         If FirstRank Mod 20 = 0 Then
            AppHelpers.Tick()
         End If
         DefiningWordCount = DefiningWordCount + 1
         DefiningWords(DefiningWordCount) = GeneratorWords(FirstRank)

         If DefiningWordCount > 1 Then

            ' EarlierWordCount is fixed before words are added, so only words present before this generator
            ' are combined with it.
            EarlierWordCount = DefiningWordCount - 1

            For ListIndex = 1 To EarlierWordCount
               'ADD COMPLETION TO SECOND-ORDER MODEL TERM
               CandidateWord = DefiningWords(ListIndex) & GeneratorWords(FirstRank)
               Call RotationEncoder.ReduceEffectWord(CandidateWord)
               'CHECK FOR MODEL TERM OCCURRING MORE THAN ONCE
               DuplicateFound = 0   'EQUALS 0 IF UNIQUE
               For SearchIndex = 1 To DefiningWordCount
                  If DefiningWords(SearchIndex) = CandidateWord Then
                     DuplicateFound = 1
                     SearchIndex = DefiningWordCount
                  End If
               Next SearchIndex
               'FORM NEW SYSTEM
               If DuplicateFound = 0 Then
                  DefiningWordCount = DefiningWordCount + 1
                  DefiningWords(DefiningWordCount) = CandidateWord
               End If
            Next ListIndex

         End If
      Next FirstRank

   End Sub

#End Region

#Region "Validation"
   Private Sub ValidateParameters()

      'Solve For NG

      SolvedBaseFactorCount = 0
      ' Solves 2^NG = runs per value. For example, 32 runs with 2 values give 16, so NG is 4. A
      ' ratio that is not a power of two never matches.
      For _charIndex = 0 To FactorCount + LastVisible
         If 2.0 ^ _charIndex = _sampleCount / ReplicateCount Then
            SolvedBaseFactorCount = _charIndex
            ' Ends the search at the first matching power.
            _charIndex = FactorCount + LastVisible
         End If
      Next _charIndex

      ' A ratio of 1 also leaves 0 and is rejected here. Each check sets only the first failing
      ' message and returns.
      If SolvedBaseFactorCount = 0 Then
         _errorMessage = StringTable2.GetText(909851)
         Exit Sub
      End If

      If _emptyCellFlag = 1 Then
         _errorMessage = StringTable2.GetText(909928)
         Exit Sub
      End If

      If Horizon > 0 Then
         If LastVisible = 0 Then
            _errorMessage = StringTable2.GetText(910019)
            Exit Sub
         End If
      End If

   End Sub
#End Region

End Class
End Namespace
