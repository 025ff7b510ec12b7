' Turns a model formula into terms and design columns, fits a multinomial logistic regression to
' them, then renders the fitted equations and builds diagnostic tables. ParseModelFormula
' normalises the formula text into distinct terms joined by the term separator. BuildModelTerms
' reads that text into Terms and df entries, giving each term a subterm list that IsTermAddable
' and IsTermRemovable consult for hierarchy. ComputeObservationWeights must run before
' FitLogisticModel, because it fills the category weights, the Used flags and each observation's
' design values Xd. FitLogisticModel iterates Newton steps with ComputeClassProbabilities, inverts
' its packed matrix through InvertPackedMatrix and CholeskyDecompose, and steps with
' MultiplyPackedSymmetric; packed symmetric arrays store element (r, c), r <= c, at r + c(c-1)/2.
' The equation builders read the saved Beta, AccumulateCountTables reads the saved predicted
' probabilities, and UpdateMinMax keeps the diagnostic ranges.
Namespace Charting
    Partial Module ModelFitter

        '     ******************************************************************
        '     SUBROUTINE FilterTermNames (I, Cat, Lst, TermList)

        '     PURPOSE:
        '         Given an array of variables of a term, remove repeated
        '         occurrences of the variables that are in a list.

        '     PARAMETERS:
        '         I        <=> Number of variables.
        '         Cat      <=> (I) I-element list of variables
        '         Lst      ==> Number of elements in TermList
        '         TermList ==> (I) I=1,2,...Lst list of variables to check

        '     ******************************************************************
        Public Sub FilterTermNames(ByRef I As Int32, _
                                   ByRef Cat() As String, _
                                   ByRef Lst As Int32, _
                                   ByRef TermList() As String)

            Dim J As Int32
            Dim K As Int32
            Dim M0 As Int32
            Dim ID As Int32
            Dim Cat0(0 To I) As String

            '===================================================================
            M0 = 0
            ' Names absent from TermList are always kept, repeats included, while a listed name is
            ' kept only on its first appearance. Example: Cat = A, B, A, B with TermList = B gives
            ' A, B, A and I = 3.
            For K = 1 To I
                '       Locate variable in list
                ID = 0
                For J = 1 To Lst
                    If TermList(J) = Cat(K) Then
                        ID = 1
                        Exit For
                    End If
                Next J
                If ID = 0 Then
                    M0 = M0 + 1
                    Cat0(M0) = Cat(K)
                ElseIf Not Cat0.Contains(Cat(K)) Then
                    ' do not add variable if it is already in list
                    M0 = M0 + 1
                    Cat0(M0) = Cat(K)
                End If
            Next K
            ' Only the first M0 entries of Cat are overwritten. Entries past M0 keep their old
            ' text, so callers must read Cat only up to the updated I.
            For K = 1 To M0
                Cat(K) = Cat0(K)
            Next K
            I = M0
        End Sub

        Public Sub UpdateMinMax(ByRef X0 As Double, _
            ByRef RV As Statistics.MinMaxType)

            '     ******************************************************************
            '     SUBROUTINE UpdateMinMax (X0,RV)

            '     PURPOSE:
            '         To initialize and/or update minimums, maximums, and ranges.

            '     PARAMETERS:
            '         X0 <== Value used to update
            '         RV <=> Structure containing min, max, and range data
            '     ******************************************************************

            '===================================================================
            '     AUGMENT RV USING X0
            If Math.Abs(X0) = Math.Abs(-1.7E+308) Then Exit Sub
            ' A first value (Init = 0) sets Min and Max to itself with Range 0; later values only
            ' widen the bounds. Example: 3, then -1, then 5 gives Range 4 after -1 and ends with
            ' Min -1, Max 5, Range 6. Values of magnitude 1.7E+308, which this module writes into
            ' entries that have no value, are rejected just above and never reach this block.
            With RV
                If .Init = 0 Then
                    .Init = 1
                    .Max = X0
                    .Min = X0
                    .Range = 0.0#
                Else
                    If .Max < X0 Then
                        .Max = X0
                        .Range = .Max - .Min
                    End If
                    If .Min > X0 Then
                        .Min = X0
                        .Range = .Max - .Min
                    End If
                End If
            End With

        End Sub
        Public Function IsTermRemovable(ByRef j As Int32, _
                                   ByRef Interc As Int32, _
                                   ByRef X As Statistics.MdlModelType, _
                                   ByRef Flag() As Int32) As Int32

            '     ******************************************************************
            '     INTEGER Function IsTermRemovable(J,Interc,X,Flag)

            '     PURPOSE:
            '       Determine whether term J, which is in the model, is not a
            '       sub term of any other term in the model.
            '       Interc is 1 if and only if the hierarchy is to be checked.
            '       Returns 1 if the term may be removed and 0 otherwise.

            '     PARAMETERS:
            '       J      ==> Refers to J-th term
            '       Interc ==> (I) 0/1
            '       X      ==> ModelType Structure
            '       Flag   ==> (I) I=0,1,2...  Indicators. 1: on model; 0 not on model

            '      ******************************************************************

            Dim K As Int32
            Dim ID As Int32
            Dim i As Int32

            ' Only a term currently flagged in the model can be removed; any other term returns 0.
            If Flag(j) = 1 Then
                ' With Interc = 0 the hierarchy is ignored, and any flagged term is removable.
                If Interc = 0 Then
                    IsTermRemovable = 1
                    Exit Function
                End If
                ID = 1
                ' ID starts at 1 and drops to 0 as soon as another flagged term lists j among the
                ' SubTerms that BuildModelTerms filled. Example: with A, B and the term made of A
                ' and B all flagged, and A and B listed as subterms of that term, A and B return 0
                ' and the combined term returns 1. Once the combined term is unflagged, A returns
                ' 1.
                For K = 1 To X.NumTerms
                    If Flag(K) = 1 And K <> j Then
                        If X.Terms(K).NumSubTerms > 0 Then
                            For i = 1 To X.Terms(K).NumSubTerms
                                If X.Terms(K).SubTerms(i) = j Then
                                    ID = 0
                                    Exit For
                                End If
                            Next i
                        End If
                        If ID = 0 Then Exit For
                    End If
                Next K
            Else
                ID = 0
            End If
            IsTermRemovable = ID
        End Function
        Public Sub ParseModelFormula(ByRef X As Statistics.MdlModelType)

            '     ******************************************************************
            '     SUBROUTINE ParseModelFormula (X)

            '     PURPOSE
            '         Set up model statement for algorithm

            '     PARAMETERS:
            '         X   <=> Fully specified structure containing input data

            '     ******************************************************************

            Dim I As Int32
            Dim J As Int32
            Dim K As Int32
            Dim K0 As Int32
            Dim ID As Int32
            Dim NumFixed As Int32
            Dim TD_Vars() As String
            Dim NewModel As String
            Dim TermNum As Int32
            Dim TC As Int32
            Dim TC0() As String
            Dim Trm() As String
            Dim Trm0() As String
            Dim TrmCheck() As String
            Dim NumTrm As Int32

            '====================================================================
            '     SET TERMINATION VALUE
            If X.MaxOrder = 0 Then X.MaxOrder = 10000

            ' FormError is cleared so the Len(FormError) checks below see only errors raised in
            ' this call. MaxOrder 0 was just turned into 10000, so an unset order limit does not
            ' drop every term at the TC <= MaxOrder test below.
            X.FormError = ""
            '====================================================================
            '     IDENTIFY FIXED VALUES
            ReDim TD_Vars(0 To X.NumXVars)
            ' TD_Vars collects, from index 1, the upper-cased names of the variables whose Fixed
            ' code is 2. NumFixed counts them, and both feed Mlr_RemoveFixed and FilterTermNames.
            NumFixed = 0
            For I = 1 To X.NumXVars
                If X.Vars(I).Fixed = 2 Then
                    NumFixed = NumFixed + 1
                    TD_Vars(NumFixed) = UCase(X.Vars(I).VarName)
                End If
            Next I
            '     SET CODE VALUES SO THAT ALL UPPER CASE
            X.OutModel = UCase(X.InModel)
            ' After upper-casing, these substitutions run in sequence, each working on the output
            ' of the ones before, and rewrite several alternative spellings onto four canonical
            ' texts. Two of those texts, GetText(181313) and GetText(181242), are the separators
            ' the rest of this method splits on: the first between the variables of a term, the
            ' second between terms. One substitution uses ReplaceAll instead of ReplaceText.
            X.OutModel = FormatHelpers.ReplaceText(X.OutModel, StringTable2.GetText(843703), StringTable2.GetText(272517))
            X.OutModel = FormatHelpers.ReplaceText(X.OutModel, StringTable2.GetText(1037055), StringTable2.GetText(272517))
            X.OutModel = FormatHelpers.ReplaceText(X.OutModel, StringTable2.GetText(842405), StringTable2.GetText(181313))
            X.OutModel = FormatHelpers.ReplaceText(X.OutModel, StringTable2.GetText(971642), StringTable2.GetText(181313))
            X.OutModel = FormatHelpers.ReplaceText(X.OutModel, StringTable2.GetText(1037060), StringTable2.GetText(181242))
            X.OutModel = FormatHelpers.ReplaceText(X.OutModel, StringTable2.GetText(855510), StringTable2.GetText(181242))
            X.OutModel = FormatHelpers.ReplaceAll(X.OutModel, StringTable2.GetText(50052), StringTable2.GetText(181242))
            X.OutModel = FormatHelpers.ReplaceText(X.OutModel, StringTable2.GetText(916804), StringTable2.GetText(181242))
            X.OutModel = FormatHelpers.ReplaceText(X.OutModel, StringTable2.GetText(916794), StringTable2.GetText(521985))
            X.OutModel = FormatHelpers.ReplaceText(X.OutModel, StringTable2.GetText(916799), StringTable2.GetText(521985))

            ' Mlr_CheckCodeModel checks the normalised text against MaxOrder, returns the
            ' rewritten model and sets K0 and FormError. On an error the method returns with
            ' OutModel left in this intermediate form.
            X.OutModel = ModelStringOps.Mlr_CheckCodeModel(X.OutModel, X.MaxOrder, K0, X.FormError)
            If Len(X.FormError) > 0 Then Exit Sub
            '         CONVERT TO SUM OF SQUARES AND CROSS PRODUCTS SYNTAX 
            X.OutModel = ModelStringOps.Parse_RemoveParens(X.OutModel)
            ' A negative K0 from the check ends processing after the parentheses are removed, and
            ' no FormError text is set here.
            If K0 < 0 Then Exit Sub
            ' Parse_SqCross rewrites the squares and cross-products syntax, with parentheses
            ' stripped before and after it; the removal loop below repeats the same sequence.
            X.OutModel = ModelStringOps.Parse_SqCross(X.OutModel)
            X.OutModel = ModelStringOps.Parse_RemoveParens(X.OutModel)
            '     REMOVE FIXED VARIABLES FROM TERMS
            Do
                ' Each pass strips fixed variables with Mlr_RemoveFixed and renormalises the text.
                ' The loop ends when Mlr_RemoveFixed reports K0 <= 0, or when a pass leaves the
                ' text unchanged; that case forces K0 to 0, so a pass that makes no progress
                ' cannot repeat without end.
                Call AppHelpers.Tick()
                NewModel = ModelStringOps.Mlr_RemoveFixed(X.OutModel, X.MaxOrder, K0, X.FormError, NumFixed, TD_Vars)
                If Len(X.FormError) > 0 Then Exit Sub
                NewModel = ModelStringOps.Parse_RemoveParens(NewModel)
                NewModel = ModelStringOps.Parse_SqCross(NewModel)
                NewModel = ModelStringOps.Parse_RemoveParens(NewModel)
                If NewModel = X.OutModel Then
                    K0 = 0
                End If
                X.OutModel = NewModel
            Loop Until K0 <= 0
            '     REMOVE FIRST AND LAST +
            Do
                ' Leading term separators are removed one at a time until none remain. An empty
                ' string also ends the loop, because Left of an empty string is empty.
                If Left(X.OutModel, 1) = StringTable2.GetText(181242) Then
                    X.OutModel = Right(X.OutModel, Len(X.OutModel) - 1)
                End If
            Loop Until Left(X.OutModel, 1) <> StringTable2.GetText(181242)

            Do
                ' Trailing separators are trimmed the same way, so the text neither starts nor
                ' ends with a separator before the split below.
                If Right(X.OutModel, 1) = StringTable2.GetText(181242) Then
                    X.OutModel = Left(X.OutModel, Len(X.OutModel) - 1)
                End If
            Loop Until Right(X.OutModel, 1) <> StringTable2.GetText(181242)
            '==========================

            '     REMOVE REDUNDANT TERMS
            ReDim Trm(0 To 1)
            ' GetColumnCount splits the model on the term separator, returns the number of pieces
            ' and fills Trm from index 1.
            NumTrm = LineParser.GetColumnCount(X.OutModel, StringTable2.GetText(181242), Trm)
            I = 1
            K0 = 0
            For J = 1 To NumTrm
                ReDim TC0(0 To 1)
                TC = LineParser.GetColumnCount(Trm(J), StringTable2.GetText(181313), TC0)
                If TC <= X.MaxOrder Then
                    K0 = K0 + 1
                    If TC > I Then
                        I = TC
                    End If
                    'REMOVE REPEATED REFERENCES TO FIXED VALUES
                    If TC > 1 And NumFixed > 0 Then
                        ' FilterTermNames keeps only the first occurrence of each fixed variable
                        ' within the term and shrinks TC through its ByRef argument. The term text
                        ' is then rebuilt from the filtered names, joined by the variable
                        ' separator.
                        Call FilterTermNames(TC, TC0, NumFixed, TD_Vars)
                    End If
                    Trm(K0) = TC0(1)
                    For K = 2 To TC
                        Trm(K0) = Trm(K0) & StringTable2.GetText(181313) & TC0(K)
                    Next K
                End If
            Next J
            NumTrm = K0
            '     LOOK FOR TERMS WITH THE SAME ORDER
            ReDim TC0(0 To NumTrm)
            ' TC0 is reused to hold the terms sorted by order: one-variable terms first, then
            ' two-variable terms, and so on, each group keeping its original sequence. Example:
            ' terms with 2, 1 and 1 variables come out as the second, the third, then the first.
            ' TermNum ends as the number of one-variable terms.
            K0 = 0
            TermNum = 0
            For K = 1 To I
                For J = 1 To NumTrm
                    ' A term's order is its count of variable separators plus one. Terms above
                    ' MaxOrder were already removed, so the MaxOrder test here keeps the rest.
                    ID = CInt(ModelStringOps.Parse_CountChar(Trm(J), StringTable2.GetText(181313), I) + 1)
                    If ID = K And ID <= X.MaxOrder Then
                        K0 = K0 + 1
                        If K = 1 Then TermNum = K0
                        TC0(K0) = Trm(J)
                    End If
                Next J
            Next K
            ' Trm is rebuilt as the list of distinct terms, seeded with the first sorted term. K0
            ' counts the entries kept so far, and Trm0 and TrmCheck are scratch arrays for
            ' splitting terms.
            ReDim Trm(0 To NumTrm)
            K0 = 1
            Trm(K0) = TC0(K0)
            ReDim Trm0(0)
            ReDim TrmCheck(0)
            For I = 2 To NumTrm
                ID = 0
                For J = 1 To K0
                    ' A term already kept with identical text is a duplicate. Otherwise, two
                    ' multi-variable terms are split and passed through RankUtilities.Resize with
                    ' their counts. Equal counts with every position matching also mark a
                    ' duplicate.
                    If TC0(I) = Trm(J) Then
                        ID = 1
                        Exit For
                    Else
                        ' Terms with the same variables in another order are the same term
                        '   (E.g., X1 X2 = X2 X1 does not provide a different model.)
                        If InStr(TC0(I), StringTable2.GetText(181313)) > 0 And InStr(Trm(J), StringTable2.GetText(181313)) > 0 Then
                            Dim VarCount1 As Int32 = LineParser.GetColumnCount(TC0(I), StringTable2.GetText(181313), Trm0)
                            Dim VarCount2 As Int32 = LineParser.GetColumnCount(Trm(J), StringTable2.GetText(181313), TrmCheck)
                            If VarCount1 = VarCount2 Then
                                ' Check if same
                                Dim SameFound As Boolean = True
                                Call RankUtilities.Resize(VarCount1, Trm0)
                                Call RankUtilities.Resize(VarCount2, TrmCheck)
                                For K = 1 To VarCount1
                                    If Trm0(K) <> TrmCheck(K) Then
                                        SameFound = False
                                        Exit For
                                    End If
                                Next K
                                If SameFound = True Then
                                    ID = 1
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                Next J
                ' Only the first occurrence of a term survives, so the grouping by order built
                ' above is preserved.
                If ID = 0 Then
                    K0 = K0 + 1
                    Trm(K0) = TC0(I)
                End If
            Next I
            NumTrm = K0
            Call AppHelpers.Tick()

            '     STRING TOGETHER TERMS (TERMS ARE SEPARATE BY + IN OUTMODEL)
            For i = 1 To NumTrm
                ' The kept terms are joined with the term separator to form the final OutModel.
                ' BuildModelTerms later splits this text on the same separator.
                If i = 1 Then
                    X.OutModel = Trm(i)
                Else
                    X.OutModel = X.OutModel & StringTable2.GetText(181242) & Trm(i)
                End If
            Next i
            X.OutModel = UCase(Trim(X.OutModel))
            X.OutModel = Trim(X.OutModel)

        End Sub
        Public Sub BuildModelTerms(ByRef X As Statistics.MdlModelType)

            '     ******************************************************************
            '     SUBROUTINE BuildModelTerms (X)

            '     PURPOSE:
            '       Create terms (interactions) and determine indicators
            '       Assume that sums or squares and cross products have been removed already.

            '     PARAMETERS:
            '       X   <=> Model structure

            '     ******************************************************************

            Dim I As Int32
            Dim J As Int32
            Dim K As Int32
            Dim K0 As Int32
            Dim L As Int32
            Dim ID As Int32
            Dim NumTrm As Int32
            Dim CPTR As Int32
            Dim C_Type() As Int32
            Dim VarId() As Int32
            Dim NumLvls() As Int32
            Dim RefIndex() As Int32
            Dim VV As Int32
            Dim V_Name() As String
            Dim V_Name0() As String

            '     CREATE INTERACTIONS AND DEFINE INDICATORS
            X.NumXs = X.Intercept
            '     SETUP NUMBER OF TERMS AND CREATE INDICATORS FOR EACH TERM
            If X.OutModel.Count() = 0 Then
                ' An empty OutModel yields no formula terms, leaving at most the intercept term.
                NumTrm = 0
            Else
                NumTrm = LineParser.GetColumnCount(X.OutModel, StringTable2.GetText(181242), V_Name0)
            End If
            ' Intercept is 0 or 1, so it adds at most one slot; when present, the intercept is
            ' term 1 and the formula terms follow in OutModel order. Example: Intercept 1 and
            ' three formula terms give NumTerms = 4. NumXs starts at Intercept because the
            ' intercept takes design column 1.
            X.NumTerms = NumTrm + X.Intercept
            ReDim X.Terms(0 To X.NumTerms)

            ' SetTermParse receives the freshly sized Terms array and its count before any entry
            ' below is filled.
            Call SetTermParse(X.NumTerms, X.Terms)

            '     CREATE DEGREES OF FREEDOM
            ReDim X.df(0 To X.NumXs)
            ' CPTR is the last term slot filled and K0 the last design column (df entry) filled.
            ' The intercept uses term 1 and column 1, has no variables and has a single degree of
            ' freedom.
            If X.Intercept = 0 Then
                CPTR = 0
                K0 = 0
            Else
                CPTR = 1
                K0 = 1
                With X.Terms(CPTR)
                    .Name = StringTable2.GetText(447695)
                    .Active = 1
                    .Type = 0
                    .Order = 1
                    .NumDF = 1
                    .NumVars = 0
                    .NumSubTerms = 0
                    ReDim .df(0 To 1)
                    .df(1) = K0
                End With
                With X.df(K0)
                    .Active = 1
                    .Term = 1
                    .Type = 0
                    .NumVars = 0
                End With
            End If
            ' Each formula term is split on the variable separator and its names are matched
            ' case-insensitively against Vars. Its design columns are then appended to X.df after
            ' the columns already made.
            For I = 1 To NumTrm

                CPTR = CPTR + 1
                With X.Terms(CPTR)
                    .Active = 1
                    .Name = V_Name0(I)
                    .NumVars = LineParser.GetColumnCount(.Name, StringTable2.GetText(181313), V_Name)
                    ReDim .VarId(0 To .NumVars)
                    ReDim RefIndex(0 To .NumVars)
                    ReDim NumLvls(0 To .NumVars)
                    ReDim C_Type(0 To .NumVars)
                    ReDim VarId(0 To .NumVars)

                    For J = 1 To .NumVars
                        '               LOCATE VARIABLE
                        ID = 0
                        For K = 1 To X.NumXVars
                            If V_Name(J) = UCase(X.Vars(K).VarName) Then
                                ID = K
                                Exit For
                            End If
                        Next K
                        ' An unmatched name sets FormError with that name embedded and returns at
                        ' once. Terms and df are then only partly built, so callers must check
                        ' FormError before using them.
                        If ID = 0 Then

                            X.FormError = StringTable2.GetText(1036906) & V_Name(J) & _
                                StringTable2.GetText(1036933)
                            Exit Sub

                        Else
                            .VarId(J) = ID
                            NumLvls(J) = X.Vars(ID).NumLevels
                            C_Type(J) = X.Vars(ID).C_Type
                            ' A variable with fewer than one level is counted as one level, so it
                            ' contributes a single column.
                            If NumLvls(J) < 1 Then
                                NumLvls(J) = 1
                            End If
                            RefIndex(J) = X.Vars(ID).RefIndex
                        End If
                    Next J
                    '-------------------------------------------------------------
                    Call ArrayUpdater.Rtn_NumXs(.NumDF, .NumVars, VarId, NumLvls, RefIndex, C_Type)
                    ' Rtn_NumXs sets .NumDF, the number of design columns this term needs, from
                    ' the variables' level counts, reference indices and types. df is grown with
                    ' ReDim Preserve so earlier columns are kept.
                    X.NumXs = X.NumXs + .NumDF
                    ReDim Preserve X.df(0 To X.NumXs)
                    ReDim .df(0 To .NumDF)

                    ' Each column of the term gets the next df index. It copies the term's
                    ' variable indices into VarId and the current level combination into Lvl; that
                    ' combination comes from the local VarId array, which is distinct from .VarId.
                    ' NxtComb then advances the combination, so successive columns hold successive
                    ' level combinations, which ComputeObservationWeights uses to pick contrast
                    ' values.
                    For J = 1 To .NumDF
                        K0 = K0 + 1
                        .df(J) = K0
                        X.df(K0).NumVars = .NumVars
                        X.df(K0).Active = 1
                        X.df(K0).Term = CPTR
                        ReDim X.df(K0).VarId(0 To .NumVars)
                        ReDim X.df(K0).Lvl(0 To .NumVars)
                        For K = 1 To .NumVars
                            X.df(K0).VarId(K) = .VarId(K)
                            X.df(K0).Lvl(K) = VarId(K)
                        Next K
                        Call ArrayUpdater.NxtComb(.NumVars, VarId, NumLvls, RefIndex)
                    Next J
                End With
            Next I

            '     DEFINE NAME FOR EACH TERM
            For J = 1 To X.NumTerms
                With X.Terms(J)

                    '         SET NAMECASE
                    Select Case .NumVars
                        ' NameCase keeps the original capitalisation of the variable names. The
                        ' intercept keeps its Name, a one-variable term takes that variable's
                        ' name, and larger terms join their names with the variable separator.
                        Case 0
                            .NameCase = .Name
                        Case 1
                            .NameCase = X.Vars(.VarId(1)).VarName
                        Case Else
                            For K = 1 To .NumVars
                                .NameCase = .NameCase & _
                                    X.Vars(.VarId(K)).VarName
                                If K < .NumVars Then _
                                    .NameCase = .NameCase & StringTable2.GetText(181313)
                            Next K

                            'DETERMINE SUBTERMS AND FIND COUNT
                            ReDim .SubTerms(0 To X.NumTerms)
                            ' Only terms with two or more variables get a SubTerms list. Another
                            ' term counts as a subterm when each of its variables appears in this
                            ' term; the K0 > 0 test excludes the intercept, which has no
                            ' variables. Example: with terms 1 intercept, 2 A, 3 B, 4 A and B, and
                            ' 5 A, B and C, term 4 gets SubTerms 2, 3 and term 5 gets 2, 3, 4.
                            .NumSubTerms = 0
                            For I = 1 To X.NumTerms
                                If J <> I Then
                                    K0 = 0
                                    For K = 1 To X.Terms(I).NumVars
                                        VV = X.Terms(I).VarId(K)
                                        ID = 0
                                        For L = 1 To .NumVars
                                            If .VarId(L) = VV Then
                                                ID = 1
                                                K0 = K0 + 1
                                                Exit For
                                            End If
                                        Next L
                                        If ID = 0 Then Exit For
                                    Next K
                                    If K0 = X.Terms(I).NumVars And K0 > 0 Then
                                        .NumSubTerms = .NumSubTerms + 1
                                        .SubTerms(.NumSubTerms) = I
                                    End If
                                End If
                            Next I
                            'STORE NUMBER OF SUBTERMS IN NumSubTerms
                            '                   STORE SUBTERM INDICATOR VARIABLES IN SubTerms
                            If .NumSubTerms > 0 Then
                                ' SubTerms was sized for the largest possible count and is trimmed
                                ' to the count found. When none are found, it keeps its full size
                                ' with NumSubTerms at 0.
                                ReDim Preserve .SubTerms(0 To .NumSubTerms)
                            End If
                    End Select
                End With
            Next J
        End Sub
        Public Sub AccumulateCountTables(ByRef Y As CoxRegression.ModelContext, _
                                         ByRef SbMdl As RegressionTypes.MLSubModelType, _
                                         ByRef X() As StatisticalRecords.MLObsType, _
                                         ByRef F As BRAVATRO.PanelFrm)
            '-------------------------------------------------------------------
            '     SUBROUTINE AccumulateCountTables(Y,SbMdl,X,F)

            '     PURPOSE:
            '          For each category, accumulate the weights of observations
            '          whose predicted probability falls above or below each
            '          point of a probability grid.

            '     INPUTS:
            '               Y    <-> Model context
            '               X    <-> Observations

            '-------------------------------------------------------------------

            Dim I As Int32
            Dim J As Int32
            Dim K As Int32
            Dim CI As Int32
            '     ******************************************************************
            '     SET UP PROBABILITY GRID
            If Y.NumSplits < 1 Then Exit Sub
            ' The grid holds K/(NumSplits+1) for K = 1 to NumSplits+1, ending at 1, while
            ' GridProbs(0) stays 0 from ReDim. Example: NumSplits = 3 gives 0, 0.25, 0.5, 0.75, 1.
            ReDim Y.GridProbs(0 To Y.NumSplits + 1)
            ' CountGrid(1, J, K) sums the weights of observations in category J whose predicted
            ' probability for J is at least grid point K. CountGrid(0, J, K) sums the weights of
            ' observations outside J whose probability for J is below that point. ReDim clears any
            ' earlier totals.
            ReDim Y.CountGrid(0 To 1, 0 To Y.NumCats, 0 To Y.NumSplits + 1)
            For K = 1 To Y.NumSplits + 1
                Y.GridProbs(K) = K / (Y.NumSplits + 1)
            Next K
            '   SET UP THE GRID
            For I = 1 To Y.NumObs
                ' Tick is called once per 50 observations.
                If I Mod 50 = 0 Then Call AppHelpers.Tick()

                CI = X(I).CI(0)
                ' Observations without a category (CI(0) <= 0) add nothing. Pred(J).Value must
                ' already hold fitted probabilities, which FitLogisticModel writes when SavePred
                ' is 1.
                If CI <= 0 Then GoTo SkipIt
                For J = 1 To Y.NumCats
                    For K = 0 To Y.NumSplits + 1
                        ' Example with the grid above: an observation of category 2 with weight
                        ' 1.5 and Pred(2) = 0.6 adds 1.5 to CountGrid(1, 2, K) for K = 0, 1, 2. If
                        ' its Pred(1) = 0.3, it adds 1.5 to CountGrid(0, 1, K) for K = 2, 3, 4.
                        If X(I).Pred(J).Value >= Y.GridProbs(K) Then
                            If CI = J Then
                                Y.CountGrid(1, J, K) = Y.CountGrid(1, J, K) + X(I).Weight
                            End If
                        Else
                            If CI <> J Then
                                Y.CountGrid(0, J, K) = Y.CountGrid(0, J, K) + X(I).Weight
                            End If
                        End If
                    Next K
                Next J
SkipIt:
            Next I


        End Sub
        Public Function IsTermAddable(ByRef J As Int32, _
                           ByRef Interc As Int32, _
                           ByRef X As Statistics.MdlModelType, _
                           ByRef Flag() As Int32) As Int32
            '     ******************************************************************
            '     INTEGER Function IsTermAddable(J,Interc,X,Flag)

            '     PURPOSE:
            '       Determine whether term J, which is not in the model, may be
            '       added, i.e. all of its sub terms are in the model.
            '       Interc is 1 if and only if the hierarchy is to be checked.
            '       Returns 1 if the term may be added and 0 otherwise.

            '     PARAMETERS:
            '     J       ==> (I) Term to test
            '     Interc  ==> (I) 0/1
            '     X       ==> Term model Structure
            '     Flag    ==> (I) Indicators 0/1 that evaluate whether model contains term

            '      ******************************************************************
            Dim K As Int32

            '====================================================================
            If Flag(J) = 0 Then
                ' With Interc = 0 the hierarchy is ignored, and any term not in the model may be
                ' added.
                If Interc = 0 Then
                    IsTermAddable = 1
                    Exit Function
                Else
                    ' Under the hierarchy rule, each subterm listed by BuildModelTerms must
                    ' already be flagged; a term with no subterms is addable. Example: with A
                    ' flagged and B not, the term made of A and B returns 0 until B is added.
                    If X.Terms(J).NumSubTerms > 0 Then
                        IsTermAddable = 1
                        '	        Look for sub terms that are not in the model.
                        For K = 1 To X.Terms(J).NumSubTerms
                            If Flag(X.Terms(J).SubTerms(K)) = 0 Then
                                IsTermAddable = 0
                                Exit For
                            End If
                        Next K
                    Else
                        IsTermAddable = 1
                    End If
                End If
            Else
                ' A term already in the model cannot be added again.
                IsTermAddable = 0
            End If
        End Function

        Public Sub BuildFormattedEquations(ByRef RC As CoxRegression.ModelContext, _
                                           ByRef SbMdl As RegressionTypes.MLSubModelType, _
                                           ByVal Fmt As String, _
                                           ByRef Eqn() As String)
            '     ******************************************************************
            '     SUBROUTINE BuildFormattedEquations(RC,SbMdl,Fmt,Eqn)

            '     PURPOSE:
            '       Build the equation of each category using formatted coefficients.
            '     ******************************************************************
            Dim I As Int32
            Dim J As Int32
            Dim AbsBeta As Double
            Dim AbsStr As String
            Dim BetaStr As String
            Dim TermLabel As String

            ' Eqn is indexed by category from 1. The reference category gets an empty string,
            ' since FitLogisticModel fills no Beta row for it.
            ReDim Eqn(0 To RC.NumCats)
            For I = 1 To RC.NumCats
                If I = RC.RefCategory Then
                    Eqn(I) = ""
                Else
                    Eqn(I) = ""
                    For J = 1 To SbMdl.NumActiveXs
                        ' IXD maps the J-th active column to its df entry, whose Label names the
                        ' term in the equation.
                        TermLabel = RC.Model.df(SbMdl.IXD(J)).Label
                        ' The magnitude is taken only when the coefficient is not -1.7E+308;
                        ' otherwise that value goes to FormatNumber unchanged for both strings.
                        AbsBeta = -1.7E+308
                        If SbMdl.Beta(I, J) <> -1.7E+308 Then
                            AbsBeta = Math.Abs(SbMdl.Beta(I, J))
                        End If
                        BetaStr = FormatHelpers.FormatNumber(SbMdl.Beta(I, J), Fmt)
                        AbsStr = FormatHelpers.FormatNumber(AbsBeta, Fmt)
                        ' With an intercept, the first active column is written as the bare
                        ' coefficient. The first labelled term carries its own sign in BetaStr.
                        ' Later terms get one of two joining texts chosen by sign, followed by the
                        ' magnitude, so the sign is not written twice. Example: intercept 1.2 and
                        ' coefficient -0.5 on X1 give 1.2, the negative joining text, 0.5,
                        ' GetText(971654) and X1.
                        If J = 1 And RC.Model.Intercept = 1 Then
                            Eqn(I) = BetaStr
                        ElseIf Len(Eqn(I)) = 0 Then
                            Eqn(I) = BetaStr & StringTable2.GetText(971654) & TermLabel
                        Else
                            If SbMdl.Beta(I, J) >= 0.0# Then
                                Eqn(I) = Eqn(I) & StringTable2.GetText(532058)
                            Else
                                Eqn(I) = Eqn(I) & StringTable2.GetText(1741)
                            End If
                            Eqn(I) = Eqn(I) & AbsStr & StringTable2.GetText(971654) & TermLabel
                        End If
                    Next J
                End If
            Next I
        End Sub

        Public Sub BuildEquationStrings(ByRef RC As CoxRegression.ModelContext, _
                                        ByRef SbMdl As RegressionTypes.MLSubModelType)
            '     ******************************************************************
            '     SUBROUTINE BuildEquationStrings(RC,SbMdl)

            '     PURPOSE:
            '       Build the equation of each category using unformatted coefficients.
            '     ******************************************************************
            Dim I As Int32
            Dim J As Int32
            Dim Coef As String
            Dim TermLabel As String

            ReDim RC.Equations(0 To RC.NumCats)
            For I = 1 To RC.NumCats
                If I = RC.RefCategory Then
                    RC.Equations(I) = ""
                Else
                    RC.Equations(I) = ""
                    For J = 1 To SbMdl.NumActiveXs
                        TermLabel = RC.Model.df(SbMdl.IXD(J)).Label
                        ' With Precision 2 the coefficient passes through Single before conversion
                        ' to text, giving fewer digits; otherwise the full Double text is used.
                        If RC.Precision = 2 Then
                            Coef = Trim(CStr(CSng(SbMdl.Beta(I, J))))
                        Else
                            Coef = Trim(CStr(SbMdl.Beta(I, J)))
                        End If
                        ' The layout follows BuildFormattedEquations, with three differences. The
                        ' coefficient text keeps its own sign, coefficient and label are joined by
                        ' GetText(181313), and a negative coefficient is preceded by
                        ' GetText(50052).
                        If J = 1 And RC.Model.Intercept = 1 Then
                            RC.Equations(I) = Coef
                        ElseIf Len(RC.Equations(I)) = 0 Then
                            RC.Equations(I) = Coef & StringTable2.GetText(181313) & TermLabel
                        Else
                            If SbMdl.Beta(I, J) >= 0.0# Then
                                RC.Equations(I) = RC.Equations(I) & StringTable2.GetText(532058)
                            Else
                                RC.Equations(I) = RC.Equations(I) & StringTable2.GetText(50052)
                            End If
                            RC.Equations(I) = RC.Equations(I) & Coef & StringTable2.GetText(181313) & TermLabel
                        End If
                    Next J
                End If
            Next I
        End Sub

        Public Sub AddUniqueValue(ByRef Value As Object, _
                                  ByRef Kind As Int32, _
                                  ByRef NumValues As Int32, _
                                  ByRef Values() As Object, _
                                  ByRef Index As Int32)
            '     ******************************************************************
            '     SUBROUTINE AddUniqueValue(Value,Kind,NumValues,Values,Index)

            '     PURPOSE:
            '       Locate a value in a list of unique values, adding it when
            '       it is not present. Index returns its position in the list.
            '     ******************************************************************
            Dim M As Int32
            ' Value is converted according to Kind before both comparison and storage, so entries
            ' this method stores are in converted form.
            Dim V As Object = SpreadHelpers.ConvertValueByKind(Value, CType(Kind, ValueModule.DataKind))

            ' NumValues = 0 starts a fresh list with the value at index 1, discarding whatever
            ' Values held.
            If NumValues = 0 Then
                NumValues = 1
                ReDim Values(0 To NumValues)
                Values(1) = V
                Index = 1
            Else
                ' A linear search with AreVariantsEqual for the Kind returns the first matching
                ' position; a miss appends the value and returns the new count. Example: list 5, 7
                ' and value 7 gives Index 2; value 9 makes NumValues 3 and Index 3.
                Index = 0
                For M = 1 To NumValues
                    If StatisticsFunctions.AreVariantsEqual(CType(Kind, ValueModule.DataKind), V, Values(M)) Then
                        Index = M
                        Exit For
                    End If
                Next M
                If Index = 0 Then
                    NumValues = NumValues + 1
                    Index = NumValues
                    ReDim Preserve Values(0 To NumValues)
                    Values(Index) = V
                End If
            End If
        End Sub

        Public Sub ComputeObservationWeights(ByRef RC As CoxRegression.ModelContext, _
                                             ByRef XC() As StatisticalRecords.MLObsType)
            '     ******************************************************************
            '     SUBROUTINE ComputeObservationWeights(RC,XC)

            '     PURPOSE:
            '       Count and weight the observations of each category and
            '       build the design values of each observation.
            '     ******************************************************************

            Dim I As Int32
            Dim IX As Int32
            Dim J As Int32
            Dim K As Int32
            Dim ValX As Double
            Dim IG As Int32
            Dim IJ As Int32
            Dim S As Double

            ' With no design columns nothing is computed, and CatCounts and CatWeights keep their
            ' earlier contents.
            If RC.Model.NumXs = 0 Then Exit Sub

            ' Index 0 of CatCounts and CatWeights holds the total over categories, and ReDim
            ' starts each entry at 0.
            ReDim RC.CatCounts(0 To RC.NumCats)
            ReDim RC.CatWeights(0 To RC.NumCats)

            For I = 1 To RC.NumObs

                ReDim XC(I).Xd(0 To RC.Model.NumXs)
                ' CI(0) is the observation's response category. Only observations with a category
                ' and Validate = 1 are marked Used and counted, and FitLogisticModel fits only
                ' Used observations.
                J = XC(I).CI(0)

                If J > 0 Then
                    If XC(I).Validate = 1 Then
                        XC(I).Used = 1

                        RC.CatCounts(J) = RC.CatCounts(J) + 1
                        RC.CatCounts(0) = RC.CatCounts(0) + 1
                        RC.CatWeights(J) = RC.CatWeights(J) + XC(I).Weight
                        RC.CatWeights(0) = RC.CatWeights(0) + XC(I).Weight
                    Else
                        XC(I).Used = 0
                    End If
                Else
                    XC(I).Used = 0
                End If
                ' Design values are built for each observation, Used or not, so predictions can
                ' later be computed for rows left out of the fit. IG numbers only active df
                ' entries, so Xd(IG) is packed over the active columns in df order.
                IG = 0
                For IX = 1 To RC.Model.NumXs
                    With RC.Model.df(IX)
                        If .Active = 1 Then
                            IG = IG + 1
                            ' A column with no variables is the intercept and takes the constant
                            ' 1.
                            If .NumVars = 0 Then
                                XC(I).Xd(IG) = 1.0#
                            Else
                                For K = 1 To .NumVars
                                    IJ = .VarId(K)
                                    ' A variable with at most one level contributes its raw value
                                    ' X(IJ). A categorical variable contributes the contrast value
                                    ' for this column's level Lvl(K) and the observation's
                                    ' category of that variable, CI(IJ - CatOffset). The factors
                                    ' are multiplied, which gives interaction columns. Example: a
                                    ' continuous value 2.5 times a contrast value of -1 gives Xd =
                                    ' -2.5.
                                    If RC.Model.Vars(IJ).NumLevels <= 1 Then
                                        If K = 1 Then
                                            ValX = XC(I).X(IJ)
                                        Else
                                            ValX = ValX * XC(I).X(IJ)
                                        End If
                                    Else
                                        S = RC.Model.Vars(IJ).Contrast(.Lvl(K), XC(I).CI(IJ - RC.CatOffset))
                                        If K = 1 Then
                                            ValX = S
                                        Else
                                            ValX = ValX * S
                                        End If
                                    End If
                                Next K
                                XC(I).Xd(IG) = ValX
                            End If
                        End If
                    End With
                Next IX
            Next I


            ' Log weights feed the null log-likelihood in FitLogisticModel. A category with zero
            ' weight gets 0 instead of a logarithm, so its term there is 0.
            ReDim RC.LogCatWeights(0 To RC.NumCats)
            For I = 1 To RC.NumCats
                If RC.CatWeights(I) > 0.0# Then
                    RC.LogCatWeights(I) = Math.Log(RC.CatWeights(I))
                Else
                    RC.LogCatWeights(I) = 0.0#
                End If
            Next I

            ' The log of the total is set only for positive total weight; otherwise it stays 0.
            If RC.CatWeights(0) > 0.0# Then
                RC.LogCatWeights(0) = Math.Log(RC.CatWeights(0))
            End If
            ' Fewer used observations than design columns, or fewer observations than categories,
            ' sets ErrorMessage and returns. The counts and design values computed above remain
            ' filled.
            If RC.CatCounts(0) < RC.Model.NumXs Then
                RC.ErrorMessage = StringTable2.GetText(712851)
                Exit Sub
            End If
            If RC.NumObs < RC.NumCats Then
                RC.ErrorMessage = StringTable2.GetText(722454)
                Exit Sub
            End If
        End Sub

        Public Sub CholeskyDecompose(ByRef A() As Double, _
                                     ByRef P As Int32, _
                                     ByRef U() As Double, _
                                     ByRef NULLTY As Int32, _
                                     ByRef IFAULT As Int32)

            '====================================================================
            '     SUBROUTINE CholeskyDecompose(A,P,U,NULLTY,IFAULT)

            '     PURPOSE:
            '          COMPUTE THE CHOLESKY DECOMPOSITION OF A SYMMETRIC
            '          MATRIX STORED IN PACKED FORM

            '     INPUTS:
            '               A      ==> P(P+1)/2 packed symmetric matrix
            '               P      ==> Dimension of A
            '               U      <== Packed triangular factor of A
            '               NULLTY <== Rank deficiency of A
            '               IFAULT <== Error indicators:
            '                            IFAULT = 1 if P < 1
            '                            IFAULT = 2 if A not +ve definite
            '                            IFAULT = 0 otherwise

            '      ******************************************************************
            Dim I As Int32
            Dim J As Int32
            Dim K As Int32
            Dim L As Int32
            Dim II As Int32
            Dim KK As Int32
            Dim M As Int32
            Dim W As Double
            Dim X As Double
            Dim EPS As Double
            ' EPS is a relative tolerance: a diagonal remainder no larger than EPS times the
            ' original diagonal is treated as zero.
            EPS = ReportSettings.Tolerance

            '====================================================================
            '     INITIALIZE
            IFAULT = 1
            ' P <= 0 returns with IFAULT = 1. IFAULT is then preset to 2, so each early exit
            ' inside the loop reports a matrix that is not positive definite; only a completed
            ' factorisation sets 0.
            If P <= 0 Then Exit Sub
            IFAULT = 2
            NULLTY = 0
            ' A and U use the packed lower-triangle layout, with element (I, K), K <= I, at
            ' I(I-1)/2 + K. II walks A and U in that order, KK is the start of row I, and J runs
            ' along row K, ending on its diagonal.
            KK = 1
            II = 0
            '
            '     FACTORIZE COLUMN BY COLUMN
            '
            For I = 1 To P
                J = 0
                For K = 1 To I
                    II = II + 1
                    X = A(II)
                    M = KK
                    For L = 1 To K
                        J = J + 1
                        If L = K Then Exit For
                        W = U(J) * U(M)
                        X = X - W
                        M = M + 1
                    Next L
                    If K < I Then
                        ' If the pivot U(K, K) is zero, the entry is set to zero. The method gives
                        ' up unless the remaining X is negligible against EPS times A(II).
                        If U(J) = 0.0# Then
                            U(II) = 0.0#
                            If Math.Abs(X) > Math.Abs(EPS * A(II)) Then Exit Sub
                        Else
                            U(II) = X / U(J)
                        End If
                    End If
                Next K
                '
                '     if diagonal element is zero, the matrix is rank deficient
                '
                If Math.Abs(X) <= Math.Abs(EPS * A(II)) Then
                    ' After the K loop, X is the remaining diagonal value of row I. A negligible
                    ' value zeroes the diagonal and counts one rank deficiency instead of failing,
                    ' while a clearly negative value exits with IFAULT = 2. Example: packed A = 4,
                    ' 2, 5 gives U = 2, 1, 2, since 2·2 = 4, 1·2 = 2 and 1·1 + 2·2 = 5.
                    U(II) = 0.0#
                    NULLTY = NULLTY + 1
                Else
                    If X < 0.0# Then Exit Sub
                    U(II) = Math.Sqrt(X)
                End If
                KK = KK + I
            Next I
            IFAULT = 0
        End Sub

        Public Sub MultiplyPackedSymmetric(ByRef A() As Double, _
                       ByRef N As Int32, _
                       ByRef B() As Double, _
                       ByRef C() As Double)

            '     ******************************************************************
            '     SUBROUTINE MultiplyPackedSymmetric (A,N,B,C)

            '     PURPOSE:
            '          Evaluate C = A*B where A is a packed symmetric matrix

            '     PARAMETERS:
            '               A      ==> Input: packed symmetric matrix
            '               N      ==> Dimension of problem
            '               B      ==> Input: Vector
            '               C      <== Output: A*B

            '     ******************************************************************
            Dim i As Int32
            Dim J As Int32
            Dim K As Int32
            Dim IC As Int32
            Dim ISing As Int32
            Dim X As Double
            Dim Tmp As Int32

            For i = 1 To N

                ' Tmp is the packed offset before row i, so A(Tmp + J) for J = 1 to i is the row
                ' up to its diagonal. The product i(i-1) is even, so dividing by 2 is exact.
                Tmp = (i * (i - 1)) / 2
                X = 0.0#
                IC = Tmp
                For J = 1 To i
                    IC = IC + 1
                    X = X + (A(IC) * B(J))
                Next J

                ' Entries right of the diagonal live in later rows of the packed lower triangle.
                ' IC starts at the diagonal index, and adding K - 1 moves down column i to element
                ' (K, i). Example: N = 2, A = 4, 2, 5 and B = 1, 1 give C = 6, 7.
                If i <> N Then
                    IC = Tmp + i
                    ISing = i + 1

                    For K = ISing To N
                        IC = IC + K - 1
                        X = X + (A(IC) * B(K))
                    Next K
                End If

                C(i) = X
            Next i

        End Sub
        Public Sub InvertPackedMatrix(ByRef V() As Double, _
                   ByRef N As Int32, _
                   ByRef W() As Double, _
                   ByRef FLAG() As Double, _
                   ByRef NULLTY As Int32, _
                   ByRef IFAULT As Int32)

            '     ******************************************************************
            '     SUBROUTINE InvertPackedMatrix(V,N,W,FLAG,NULLTY,IFAULT)

            '     PURPOSE:
            '       Invert a symmetric matrix using the Cholesky decomposition.

            '     PARAMETERS:
            '          V      ==> p(p+1)/2 packed symmetric matrix
            '          N      ==> Dimension of V
            '          W      <== Packed inverse of V
            '          FLAG   <=> Work vector of dimension N
            '          NULLTY <== Rank deficiency of V
            '          IFAULT <== Nonzero if the decomposition failed

            '     ******************************************************************

            '====================================================================

            Dim I As Int32
            Dim J As Int32
            Dim K As Int32
            Dim L As Int32
            Dim IROW As Int32
            Dim ICOL As Int32
            Dim JCOL As Int32
            Dim MDIAG As Int32
            Dim NDIAG As Int32
            Dim NN As Int32
            Dim Done As Int32
            Dim X As Double
            Dim NP As Int32 = N

            '   Initialize
            IFAULT = 1
            If NP <= 0 Then Exit Sub
            IFAULT = 0
            ' The Cholesky factor is written into W, which is also where the inverse is built.
            ' FitLogisticModel passes the same array for V and W, so its matrix is replaced. A
            ' decomposition failure returns with CholeskyDecompose's IFAULT, and W holds whatever
            ' the factorisation wrote.
            Call CholeskyDecompose(V, NP, W, NULLTY, IFAULT)
            If IFAULT <> 0 Then Exit Sub
            '   form inverse of Cholesky factor by rows
            '
            NN = CInt(N * (N + 1) / 2)
            ' NN is the packed index of the last diagonal. Rows are processed from the last to the
            ' first; NDIAG is the packed index of row IROW's diagonal and steps back by IROW each
            ' time.
            IROW = N
            NDIAG = NN
            Do
                ' A zero diagonal, already counted in NULLTY by CholeskyDecompose, zeroes column
                ' IROW from the diagonal down; L steps by J to reach the next row. A
                ' rank-deficient matrix therefore yields an inverse with zero rows and columns at
                ' those positions.
                If W(NDIAG) = 0.0# Then
                    L = NDIAG
                    For J = IROW To N
                        W(L) = 0.0#
                        L = L + J
                    Next J
                Else
                    L = NDIAG
                    ' FLAG receives column IROW of the factor from the diagonal down, because the
                    ' loop below overwrites those same packed entries with inverse values.
                    For I = IROW To N
                        FLAG(I) = W(L)
                        L = L + I
                    Next I
                    ICOL = N
                    JCOL = NN
                    MDIAG = NN
                    ' For each column from N down to IROW, X starts at 1/FLAG(IROW) on the
                    ' diagonal and subtracts products of FLAG with inverse entries already
                    ' finished; dividing by FLAG(IROW) gives the new entry. The K loop walks those
                    ' entries along the packed row and then down the column. Example: V = 4 gives
                    ' factor 2 and inverse (1/2)/2 = 0.25.
                    Do
                        L = JCOL
                        X = 0.0#
                        If ICOL = IROW Then X = 1.0# / FLAG(IROW)
                        K = N
                        Do While K <> IROW
                            X = X - (FLAG(K) * W(L))
                            K = K - 1
                            L = L - 1
                            If L > MDIAG Then
                                L = L - K + 1
                            End If
                        Loop
                        W(L) = X / FLAG(IROW)
                        Done = 0
                        If ICOL = IROW Then
                            Done = 1
                        Else
                            MDIAG = MDIAG - ICOL
                            ICOL = ICOL - 1
                            JCOL = JCOL - 1
                        End If
                    Loop While Done = 0
                End If
                NDIAG = NDIAG - IROW
                IROW = IROW - 1
            Loop While IROW <> 0
            '--------------------------------------------------------------------
        End Sub
        Public Sub ComputeClassProbabilities(ByRef X() As Double, _
                 ByRef Y() As Double, _
                 ByRef NumCats As Int32, _
                 ByRef RefCat As Int32)

            '     ******************************************************************
            '     SUBROUTINE ComputeClassProbabilities(X,Y,NumCats,RefCat)

            '     PURPOSE:
            '          COMPUTE THE SOFTMAX PROBABILITIES OF THE CATEGORIES

            '     INPUTS:
            '               X      <-> Linear predictors (set to zero for RefCat)
            '               Y      <-- Probabilities of the categories
            '               NumCats ==> Number of categories
            '               RefCat  ==> Reference category

            '      ******************************************************************
            Dim J As Int32
            Dim K As Int32
            Dim W0 As Double
            Dim R As Double
            Dim X0() As Double
            Dim CapV As Double
            '
            ReDim X0(0 To NumCats)
            ' CapV bounds the exponent: differences of magnitude 50 or more are cut to ±49, so exp
            ' cannot overflow and a probability stays above 0. Magnitudes of 1.0E+300 and above
            ' are left as they are.
            CapV = 50.0#
            '
            '     linear predictors
            '
            X(RefCat) = 0.0#
            ' The reference predictor is forced to 0 in the caller's array just before this. Y(J)
            ' is 1 over the sum of exp(X(K) - X(J)), which equals the usual ratio of exponentials
            ' but uses only differences. Example: two categories with predictors 0 and ln 3 give
            ' 1/(1 + 3) = 0.25 and 1/(1/3 + 1) = 0.75.
            For J = 1 To NumCats
                Y(J) = 0.0#
                For K = 1 To NumCats
                    If J <> K Then
                        X0(K) = X(K) - X(J)
                    Else
                        X0(K) = 0.0#
                    End If
                    W0 = Math.Abs(X0(K))
                    If W0 >= CapV And W0 < 1.0E+300 Then
                        R = X0(K) / W0
                        X0(K) = R * (CapV - 1.0#)
                    End If
                Next K
                '       soft-max probabilities
                For K = 1 To NumCats
                    Y(J) = Y(J) + Math.Exp(X0(K))
                Next K
                Y(J) = 1.0# / Y(J)
            Next J
        End Sub
        Public Sub FitLogisticModel(ByRef X() As StatisticalRecords.MLObsType, _
                        ByRef RC As CoxRegression.ModelContext, _
                        ByRef SbMdl As RegressionTypes.MLSubModelType, _
                        ByRef ParentModel As BRAVATRO.PanelFrm)
            '     ******************************************************************
            '     SUBROUTINE FitLogisticModel(X,RC,SbMdl,ParentModel)

            '     PURPOSE:
            '       MAXIMIZE THE LIKELIHOOD OF THE MULTINOMIAL LOGISTIC MODEL
            '       BY NEWTON-RAPHSON ITERATIONS AND COMPUTE THE CLASSIFICATION
            '       TABLE, PREDICTED VALUES, RESIDUALS AND DIAGNOSTICS

            '     PARAMETERS:
            '          X           <-> Observations
            '          RC          <-> (I) Contains model
            '          SbMdl       <-> (M) Contains current sub model
            '          ParentModel ==> Owner form that receives iteration notes
            '     ******************************************************************

            Dim I As Int32
            Dim K As Int32
            Dim P As Int32
            Dim P2 As Int32
            Dim Q As Int32
            Dim L As Int32
            Dim IC As Int32
            Dim KC As Int32
            Dim Obs As Int32
            Dim Pos As Int32
            Dim Offset As Int32
            Dim GIdx As Int32
            Dim R1 As Int32
            Dim R2 As Int32
            Dim DiagIdx As Int32
            Dim PackIdx As Int32
            Dim PMax As Int32
            Dim Actual As Int32
            Dim Pred As Int32
            Dim Done As Int32
            Dim UpdateHess As Int32
            Dim AllCorrect As Int32
            Dim Decreasing As Int32
            Dim IHCount As Int32
            Dim IFault As Int32
            Dim Nullity As Int32
            Dim NumInversions As Int32
            Dim HessSize As Int32
            Dim B() As Double
            Dim Grad() As Double
            Dim Delta() As Double
            Dim Work() As Double
            Dim Hess() As Double
            Dim Probs() As Double
            Dim Scores() As Double
            Dim SE() As Double
            Dim SumP() As Double
            Dim SumPP() As Double
            Dim SumYP() As Double
            Dim SumY() As Double
            Dim SumYY() As Double
            Dim LogLike As Double
            Dim PrevLogLike As Double
            Dim MaxProb As Double
            Dim ProbLimit As Double
            Dim Tol As Double
            Dim Tmp As Double
            Dim HVal As Double
            Dim MaxP As Double
            Dim SEDiag As Double
            Dim Prob As Double
            Dim Mj As Double
            Dim Wt As Double
            Dim YVal As Double
            Dim Indicator As Double
            Dim Observed As Double
            Dim Expected As Double
            Dim RawResid As Double
            Dim DevPart As Double
            Dim VarP As Double
            Dim VarY As Double
            Dim CovYP As Double
            Dim Denom As Double
            Dim MinMaxVal As Double

            '--------------------------------------------------------------------
            '   SET UP DIMENSIONS AND ARRAYS
            RC.NumNonRefCats = RC.NumCats - 1
            ' Coefficients are stored as one block of NumActiveXs per non-reference category, in
            ' category order. DimHess also counts the reference block and sizes the full Hessian
            ' saved at the end. Example: 3 active columns and 4 categories give NumBs = 9, DimHess
            ' = 12 and a packed matrix of 45 entries.
            SbMdl.DimHess = SbMdl.NumActiveXs * RC.NumCats
            SbMdl.NumBs = SbMdl.NumActiveXs * (RC.NumCats - 1)
            HessSize = CInt(SbMdl.NumBs * (SbMdl.NumBs + 1) / 2)
            RC.RefCategory = RC.Model.Cat(0).RefIndex

            ReDim SbMdl.Classified(0 To RC.NumCats, 0 To RC.NumCats)
            ReDim Hess(0 To HessSize)
            ' B starts at zero, so the first iteration evaluates each category at equal
            ' probability 1/NumCats.
            ReDim B(0 To SbMdl.NumBs)
            ReDim Delta(0 To SbMdl.NumBs)
            ReDim Work(0 To SbMdl.NumBs)
            ReDim Grad(0 To SbMdl.NumBs)
            ReDim Probs(0 To RC.NumCats)
            ReDim Scores(0 To RC.NumCats)

            SbMdl.Iterations = 0
            SbMdl.CSeparation = 0
            ' Tol is a working copy that the quasi-separation test may lower; the convergence test
            ' uses RC.ConvergenceTolerance itself.
            Tol = RC.ConvergenceTolerance
            SbMdl.QSeparation = 0
            SbMdl.IError = 0
            NumInversions = 0

            '   LOG-LIKELIHOOD OF THE NULL MODEL
            RC.LogLikeNull = 0.0#
            ' The null log-likelihood is the sum over categories of w ln w minus W ln W for the
            ' total W, which equals the sum of w ln(w / W). Example: weights 30 and 70 give 30 ln
            ' 0.3 + 70 ln 0.7 ≈ -61.09. It relies on ComputeObservationWeights having filled the
            ' weights and their logs.
            For L = 1 To RC.NumCats
                RC.LogLikeNull = RC.LogLikeNull + RC.CatWeights(L) * RC.LogCatWeights(L)
            Next L
            RC.LogLikeNull = RC.LogLikeNull - RC.CatWeights(0) * RC.LogCatWeights(0)

            ' LogLike is seeded with -1 so the first relative change, computed against
            ' SbMdl.LogLike, never divides by zero.
            LogLike = -1.0#
            PrevLogLike = -1.0#
            Decreasing = 0
            Done = 0

            Do
                Call AppHelpers.Tick()

                If RC.SuppressNotes = 0 Then
                    Call RichTextHelper.AppendNote(ParentModel.RichTextBox_Notes, _
                        StringTable2.GetText(533579) & SbMdl.Model & StringTable2.GetText(845510) & CStr(SbMdl.Iterations))
                End If

                ' This block runs only on the pass after Done is set, to reclassify with the final
                ' coefficients, and is further gated by FinalClassify and CSeparation. It shifts
                ' the first coefficient of each non-reference block by ln(w_ref · prior_I) -
                ' ln(w_I · prior_ref), replacing the sample's category shares with the prior
                ' probabilities. Example: w_ref = 40, w_I = 60 and equal priors give a shift of
                ' ln(2/3) ≈ -0.405.
                If (Done Or (SbMdl.Iterations = 0)) AndAlso Done <> 0 AndAlso (Not ((RC.FinalClassify = 0) Or SbMdl.CSeparation)) Then
                    '   CLASSIFY THE OBSERVATIONS USING THE FINAL COEFFICIENTS
                    ReDim SbMdl.Classified(0 To RC.NumCats, 0 To RC.NumCats)
                    Pos = 1
                    For I = 1 To RC.NumCats
                        If I <> RC.RefCategory Then
                            If RC.CatWeights(RC.RefCategory) > 0.0# Then
                                B(Pos) = B(Pos) + Math.Log(RC.CatWeights(RC.RefCategory) * RC.PriorProbs(I)) _
                                    - Math.Log(RC.CatWeights(I) * RC.PriorProbs(RC.RefCategory))
                            End If
                            Pos = Pos + SbMdl.NumActiveXs
                        End If
                    Next I
                    ' Matching entries of the inverted matrix are then reduced. Offset is the
                    ' packed start of the row of block IC's first coefficient, and Pos picks block
                    ' KC's first coefficient in that row. HVal is 1 except on the diagonal block,
                    ' so off-diagonal entries lose 1/w_ref and diagonal ones lose 1/w_ref + 1/w_I;
                    ' for 40 and 60 these are 0.025 and about 0.0417.
                    IC = 0
                    For I = 1 To RC.NumCats
                        If I <> RC.RefCategory Then
                            IC = IC + 1
                            Offset = (IC - 1) * SbMdl.NumActiveXs
                            Offset = CInt(Offset * (Offset + 1) / 2)
                            HVal = 1.0#
                            KC = 0
                            For K = 1 To I
                                If K <> RC.RefCategory Then
                                    KC = KC + 1
                                    If I = K Then
                                        HVal = 1.0# + RC.CatWeights(RC.RefCategory) / RC.CatWeights(I)
                                    End If
                                    Pos = Offset + (KC - 1) * SbMdl.NumActiveXs + 1
                                    If RC.CatWeights(RC.RefCategory) > 0.0# Then
                                        Hess(Pos) = Hess(Pos) - HVal / RC.CatWeights(RC.RefCategory)
                                    End If
                                End If
                            Next K
                        End If
                    Next I
                    ' The Classified table, cleared just above, is rebuilt from the adjusted
                    ' coefficients over the Used observations.
                    For Obs = 1 To RC.NumObs
                        With X(Obs)
                            If .Used = 1 Then
                                Pos = 1
                                For I = 1 To RC.NumCats
                                    If I <> RC.RefCategory Then
                                        Scores(I) = 0.0#
                                        For P = 1 To SbMdl.NumActiveXs
                                            Scores(I) = Scores(I) + B(P + Pos - 1) * .Xd(SbMdl.IXD(P))
                                        Next P
                                        Pos = Pos + SbMdl.NumActiveXs
                                    End If
                                Next I
                                Call ComputeClassProbabilities(Scores, Probs, RC.NumCats, RC.RefCategory)
                                MaxP = 0.0#
                                For I = 1 To RC.NumCats
                                    ' The strict comparison gives ties to the lowest category
                                    ' number.
                                    If Probs(I) > MaxP Then
                                        Pred = I
                                        MaxP = Probs(Pred)
                                    End If
                                Next I
                                Actual = .CI(0)
                                If SbMdl.SavePred = 1 Then
                                    .PredGroup = Pred
                                End If
                                SbMdl.Classified(Actual, Pred) = SbMdl.Classified(Actual, Pred) + .Weight
                            End If
                        End With
                    Next Obs
                End If

                ' Done ends the loop here, after the optional final classification.
                If Done <> 0 Then Exit Do

                ' The counter is tested before it is incremented, so up to MaxIterations + 1
                ' Newton iterations run before IError 3 is set.
                If SbMdl.Iterations > RC.MaxIterations Then
                    SbMdl.Message = StringTable2.GetText(1043560)
                    SbMdl.IError = 3
                    Exit Do
                End If

                ' SbMdl.LogLike keeps the previous pass's value while LogLike accumulates the new
                ' one. Once Done is set, the loop exits before reaching this line, so at the end
                ' SbMdl.LogLike holds the value stored at the start of the last full pass.
                SbMdl.LogLike = LogLike
                ReDim SbMdl.Classified(0 To RC.NumCats, 0 To RC.NumCats)

                MaxProb = 0.0#
                AllCorrect = 1
                LogLike = 0.0#
                SbMdl.Iterations = SbMdl.Iterations + 1

                'BEGIN NEWTONS METHOD
                UpdateHess = 0
                ' The gradient and the matrix are rebuilt from scratch on each iteration, and
                ' UpdateHess is 1 from here on.
                ReDim Grad(0 To SbMdl.NumBs)
                ReDim Hess(0 To HessSize)
                UpdateHess = 1

                For Obs = 1 To RC.NumObs
                    With X(Obs)
                        If .Used = 1 Then
                            Actual = .CI(0)
                            '   LINEAR PREDICTORS AND PROBABILITIES
                            Pos = 1
                            For I = 1 To RC.NumCats
                                If I <> RC.RefCategory Then
                                    Scores(I) = 0.0#
                                    For P = 1 To SbMdl.NumActiveXs
                                        Scores(I) = Scores(I) + B(P + Pos - 1) * .Xd(SbMdl.IXD(P))
                                    Next P
                                    Pos = Pos + SbMdl.NumActiveXs
                                End If
                            Next I
                            Call ComputeClassProbabilities(Scores, Probs, RC.NumCats, RC.RefCategory)
                            ' Because ComputeClassProbabilities caps predictor differences,
                            ' Probs(Actual) stays above 0 for ordinary predictor values and the
                            ' weighted log term is finite.
                            LogLike = LogLike + Math.Log(Probs(Actual)) * .Weight

                            '   GRADIENT
                            IC = 0
                            ' The gradient for block IC is the weighted sum over observations of
                            ' (y - p) times each design value, with y = 1 only for the actual
                            ' category. GIdx addresses that block's entry for column P.
                            For I = 1 To RC.NumCats
                                If I <> RC.RefCategory Then
                                    IC = IC + 1
                                    For P = 1 To SbMdl.NumActiveXs
                                        GIdx = (IC - 1) * SbMdl.NumActiveXs + P
                                        Grad(GIdx) = Grad(GIdx) - Probs(I) * .Xd(SbMdl.IXD(P)) * .Weight
                                        If I = Actual Then
                                            Grad(GIdx) = Grad(GIdx) + .Xd(SbMdl.IXD(P)) * .Weight
                                        End If
                                    Next P
                                End If
                            Next I

                            '   HESSIAN
                            If UpdateHess = 1 Then
                                ' The packed matrix accumulates the negative second derivative.
                                ' Within a block it adds p(1 - p) x_P x_Q, and across blocks -p_I
                                ' p_K x_P x_Q, each times the weight. Only block pairs with KC <=
                                ' IC are visited, and inside a diagonal block only Q <= P, because
                                ' the matrix is symmetric and each pair is stored once.
                                IC = 0
                                For I = 1 To RC.NumCats
                                    If I <> RC.RefCategory Then
                                        IC = IC + 1
                                        KC = 0
                                        For K = 1 To I
                                            If K <> RC.RefCategory Then
                                                KC = KC + 1
                                                For P = 1 To SbMdl.NumActiveXs
                                                    R1 = (IC - 1) * SbMdl.NumActiveXs + P
                                                    If I = K Then
                                                        PMax = P
                                                        HVal = -Probs(I) * (1.0# - Probs(I)) * .Xd(SbMdl.IXD(P))
                                                    Else
                                                        PMax = SbMdl.NumActiveXs
                                                        HVal = Probs(I) * Probs(K) * .Xd(SbMdl.IXD(P))
                                                    End If
                                                    For Q = 1 To PMax
                                                        R2 = (KC - 1) * SbMdl.NumActiveXs + Q
                                                        If R1 < R2 Then
                                                            ' The packed index of element (R1, R2) is the
                                                            ' smaller index plus the larger times its
                                                            ' predecessor over 2; for R1 = 3 and R2 = 2 that is
                                                            ' 2 + 3 = 5.
                                                            PackIdx = CInt(R1 + R2 * (R2 - 1) / 2)
                                                        Else
                                                            PackIdx = CInt(R2 + R1 * (R1 - 1) / 2)
                                                        End If
                                                        Hess(PackIdx) = Hess(PackIdx) - HVal * .Xd(SbMdl.IXD(Q)) * .Weight
                                                    Next Q
                                                Next P
                                            End If
                                        Next K
                                    End If
                                Next I
                            End If

                            '   CLASSIFY
                            MaxP = 0.0#
                            For I = 1 To RC.NumCats
                                If Probs(I) > MaxP Then
                                    Pred = I
                                    MaxP = Probs(I)
                                End If
                            Next I
                            If SbMdl.SavePred = 1 Then
                                .PredGroup = Pred
                            End If
                            ' Classified receives this iteration's weighted cross-tabulation of
                            ' actual against predicted category.
                            SbMdl.Classified(Actual, Pred) = SbMdl.Classified(Actual, Pred) + .Weight
                            If Pred <> Actual Then
                                AllCorrect = 0
                            End If
                            ' MaxProb is the largest fitted probability of an actual category,
                            ' tracked from iteration 2 on for the quasi-separation test.
                            If SbMdl.Iterations > 1 And Probs(Actual) > MaxProb Then
                                MaxProb = Probs(Actual)
                            End If
                        End If
                    End With
                Next Obs

                ' Decreasing records that the log-likelihood fell below the previous pass and
                ' saves that earlier level in PrevLogLike. It clears once the log-likelihood
                ' climbs back above that level.
                If Decreasing = 0 And LogLike < SbMdl.LogLike Then
                    Decreasing = 1
                    PrevLogLike = SbMdl.LogLike
                End If
                If Decreasing = 1 And LogLike > PrevLogLike Then
                    Decreasing = 0
                End If

                '   CHECK FOR SEPARATION
                If SbMdl.Iterations <> 1 Then
                    ' From iteration 2 on, if each observation is classified correctly, that is
                    ' complete separation: IError 4 is set and the loop ends at once, before this
                    ' pass's matrix is inverted.
                    If AllCorrect = 1 Then
                        SbMdl.Message = StringTable2.GetText(1043597)
                        SbMdl.IError = 4
                        SbMdl.CSeparation = 1
                        Exit Do
                    End If
                    If SbMdl.QSeparation <> 1 Then
                        ' From iteration 8 on, quasi-separation is flagged when MaxProb exceeds
                        ' ProbLimit. Until it is flagged, Tol shrinks to 1 - MaxProb whenever that
                        ' is smaller, and ProbLimit = 1 - Tol, so the limit only rises. Example:
                        ' Tol 1E-8 and MaxProb 0.99 keep ProbLimit at 1 - 1E-8.
                        If SbMdl.Iterations >= 8 AndAlso MaxProb > ProbLimit Then
                            SbMdl.QSeparation = 1
                            SbMdl.Message = StringTable2.GetText(1043636)
                            SbMdl.IError = 2
                        Else
                            Tmp = 1.0# - MaxProb
                            If Tol > Tmp Then
                                Tol = Tmp
                            End If
                            ProbLimit = 1.0# - Tol
                        End If
                    Else
                        ' Once quasi-separation is flagged, the next pass inverts the matrix for
                        ' the standard errors, sets Done and skips the coefficient update.
                        If UpdateHess = 1 Then
                            NumInversions = NumInversions + 1
                            Call InvertPackedMatrix(Hess, SbMdl.NumBs, Hess, Work, Nullity, IFault)
                        End If
                        Done = 1
                        Continue Do
                    End If
                End If

                If UpdateHess = 1 Then
                    ' The packed matrix is inverted in place. A failed Cholesky factorisation sets
                    ' IError 1 and stops the loop.
                    Call InvertPackedMatrix(Hess, SbMdl.NumBs, Hess, Work, Nullity, IFault)
                    If IFault > 0 Then
                        SbMdl.Message = StringTable2.GetText(1043669)
                        SbMdl.IError = 1
                        Exit Do
                    End If
                    NumInversions = NumInversions + 1
                End If

                '   CHECK CONVERGENCE AND UPDATE COEFFICIENTS
                SbMdl.ConEps = Math.Abs((LogLike - SbMdl.LogLike) / SbMdl.LogLike)
                ' ConEps is the relative change from the previous log-likelihood; for example,
                ' -100 to -99.99 gives 1E-4. Below the tolerance, the loop finishes without a last
                ' step. Otherwise B moves by the inverse matrix times the gradient.
                If SbMdl.ConEps < RC.ConvergenceTolerance Then
                    SbMdl.Message = StringTable2.GetText(1043724)
                    If UpdateHess = 1 Then
                        Done = 1
                    End If
                Else
                    Call MultiplyPackedSymmetric(Hess, SbMdl.NumBs, Grad, Delta)
                    For L = 1 To SbMdl.NumBs
                        B(L) = B(L) + Delta(L)
                    Next L
                End If
            Loop

            '   SAVE COEFFICIENTS
            If SbMdl.SaveBeta = 1 Then
                ' Beta rows follow B's block layout, and the reference category's row stays zero
                ' from ReDim.
                ReDim SbMdl.Beta(0 To RC.NumCats, 0 To SbMdl.NumActiveXs)
                Pos = 0
                For I = 1 To RC.NumCats
                    If I <> RC.RefCategory Then
                        For P = 1 To SbMdl.NumActiveXs
                            Pos = Pos + 1
                            SbMdl.Beta(I, P) = B(Pos)
                        Next P
                    End If
                Next I
            End If

            '   SAVE HESSIAN
            If SbMdl.SaveHessian = 1 Or SbMdl.SavePred = 1 Then
                ' Each range is seeded with 0: an unset range becomes 0 to 0, and a set one only
                ' widens to include 0. Each later value passed in is a magnitude.
                MinMaxVal = 0.0#
                Call UpdateMinMax(MinMaxVal, RC.ResidRange)
                MinMaxVal = 0.0#
                Call UpdateMinMax(MinMaxVal, RC.ResidDRange)
                MinMaxVal = 0.0#
                Call UpdateMinMax(MinMaxVal, RC.ResidPRange)
                MinMaxVal = 0.0#
                Call UpdateMinMax(MinMaxVal, RC.HatRange)
                MinMaxVal = 0.0#
                Call UpdateMinMax(MinMaxVal, RC.DFCRange)
                MinMaxVal = 0.0#
                Call UpdateMinMax(MinMaxVal, RC.DFCBarRange)
                MinMaxVal = 0.0#
                Call UpdateMinMax(MinMaxVal, RC.DFDevRange)
                MinMaxVal = 0.0#
                Call UpdateMinMax(MinMaxVal, RC.DFChi2Range)
                ReDim RC.DFBetaRange(0 To SbMdl.NumActiveXs)
                For P = 1 To SbMdl.NumActiveXs
                    MinMaxVal = 0.0#
                    Call UpdateMinMax(MinMaxVal, RC.DFBetaRange(P))
                Next P
                ' Hessian is the full DimHess-square matrix, so the reference block takes rows and
                ' columns that stay zero.
                ReDim SbMdl.Hessian(0 To SbMdl.DimHess, 0 To SbMdl.DimHess)
                RC.HessianDim = SbMdl.DimHess
                ReDim SbMdl.IH(0 To SbMdl.DimHess)
                ' IH maps each packed coefficient to its position in the full layout that includes
                ' every category. Example: 2 active columns, 3 categories and reference 2 give IH
                ' = 1, 2, 5, 6.
                L = 0
                IHCount = 0
                For I = 1 To RC.NumCats
                    For P = 1 To SbMdl.NumActiveXs
                        IHCount = IHCount + 1
                        If I <> RC.RefCategory Then
                            L = L + 1
                            SbMdl.IH(L) = IHCount
                        End If
                    Next P
                Next I
                For L = 1 To SbMdl.NumBs
                    ' P never exceeds L, so each packed element at P + L(L-1)/2 is copied into
                    ' both mirror positions.
                    For P = 1 To L
                        If L < P Then
                            Pos = CInt(L + P * (P - 1) / 2)
                        Else
                            Pos = CInt(P + L * (L - 1) / 2)
                        End If
                        SbMdl.Hessian(SbMdl.IH(L), SbMdl.IH(P)) = Hess(Pos)
                        SbMdl.Hessian(SbMdl.IH(P), SbMdl.IH(L)) = Hess(Pos)
                    Next P
                Next L
            End If

            '   PREDICTED VALUES, RESIDUALS AND DIAGNOSTICS
            If SbMdl.SavePred = 1 Then
                ' Each observation, Used or not, gets scores, probabilities and confidence limits.
                ' The tables and correlation sums cover only observations with a category.
                ReDim RC.ClassTable(0 To RC.NumCats, 0 To RC.NumCats)
                ReDim RC.ValidationTable(0 To RC.NumCats, 0 To RC.NumCats)
                ReDim RC.PredCorr(0 To RC.NumCats)
                ReDim SbMdl.Residuals(0 To RC.NumCats)
                ReDim SumYY(0 To RC.NumCats)
                ReDim SumYP(0 To RC.NumCats)
                ReDim SumPP(0 To RC.NumCats)
                ReDim SumP(0 To RC.NumCats)
                ReDim SumY(0 To RC.NumCats)
                SbMdl.Deviance = 0.0#
                For Obs = 1 To RC.NumObs
                    With X(Obs)
                        ReDim .Pred(0 To RC.NumCats)
                        ReDim .Score(0 To RC.NumCats)
                        ReDim SE(0 To RC.NumCats)
                        If RC.ComputeDFBeta <> 0 Then
                            ReDim .DFBeta(0 To RC.NumCats, 0 To SbMdl.NumActiveXs)
                        End If
                        Pos = 1
                        For I = 1 To RC.NumCats
                            SE(I) = 0.0#
                            ' IC numbers the coefficient blocks while skipping the reference: with
                            ' reference 2, categories 1 and 3 use blocks 1 and 2.
                            If I <= RC.RefCategory Then
                                IC = I
                            Else
                                IC = I - 1
                            End If
                            If I <> RC.RefCategory Then
                                Scores(I) = 0.0#
                                For P = 1 To SbMdl.NumActiveXs
                                    Scores(I) = Scores(I) + B(P + Pos - 1) * .Xd(SbMdl.IXD(P))
                                    R1 = (IC - 1) * SbMdl.NumActiveXs + P
                                    ' SEDiag is the standard error of coefficient R1, taken from
                                    ' the inverted matrix's diagonal; the absolute value keeps the
                                    ' square root real.
                                    DiagIdx = CInt(R1 + R1 * (R1 - 1) / 2)
                                    SEDiag = Math.Sqrt(Math.Abs(Hess(DiagIdx)))
                                    For P2 = 1 To SbMdl.NumActiveXs
                                        R2 = (IC - 1) * SbMdl.NumActiveXs + P2
                                        If R1 < R2 Then
                                            PackIdx = CInt(R1 + R2 * (R2 - 1) / 2)
                                        Else
                                            PackIdx = CInt(R2 + R1 * (R1 - 1) / 2)
                                        End If
                                        ' SE(I) accumulates x'Vx over this block's covariance
                                        ' entries, giving the standard error of the score; entries
                                        ' of magnitude 1.0E+300 or more are skipped. DFBeta first
                                        ' holds (Vx)_P / SEDiag and is scaled by the residual
                                        ' further down.
                                        If Math.Abs(Hess(PackIdx)) < 1.0E+300 Then
                                            SE(I) = SE(I) + .Xd(SbMdl.IXD(P)) * .Xd(SbMdl.IXD(P2)) * Hess(PackIdx)
                                            If (RC.ComputeDFBeta And (SEDiag > 0.0#)) <> 0 Then
                                                If .CI(0) > 0 Then
                                                    .DFBeta(I, P) = .DFBeta(I, P) + .Xd(SbMdl.IXD(P2)) * Hess(PackIdx) / SEDiag
                                                Else
                                                    .DFBeta(I, P) = -1.7E+308
                                                End If
                                            End If
                                        End If
                                    Next P2
                                Next P
                                SE(I) = Math.Sqrt(Math.Abs(SE(I)))
                                Pos = Pos + SbMdl.NumActiveXs
                            End If
                        Next I
                        Call ComputeClassProbabilities(Scores, Probs, RC.NumCats, RC.RefCategory)
                        MaxP = 0.0#
                        Pred = 0
                        For I = 1 To RC.NumCats
                            ' The indicator is 2 for the actual category and 1 otherwise. A
                            ' correlation is unchanged by adding a constant, so this gives the
                            ' same result as a 0/1 indicator.
                            If .CI(0) > 0 Then
                                If .CI(0) = I Then
                                    Indicator = 2.0#
                                Else
                                    Indicator = 1.0#
                                End If
                                SumYY(I) = SumYY(I) + Indicator * Indicator * .Weight
                                SumPP(I) = SumPP(I) + Probs(I) * Probs(I) * .Weight
                                SumYP(I) = SumYP(I) + Indicator * Probs(I) * .Weight
                                SumP(I) = SumP(I) + Probs(I) * .Weight
                                SumY(I) = SumY(I) + Indicator * .Weight
                            End If
                            If Probs(I) > MaxP Then
                                Pred = I
                                MaxP = Probs(I)
                            End If
                            .Score(I).SE = SE(I)
                            .Score(I).Value = Scores(I)
                            ' The score limits are the score plus or minus ZValue standard errors.
                            ' The reference category has score 0 and SE 0.
                            .Score(I).Lower = Scores(I) - RC.ZValue * SE(I)
                            .Score(I).Upper = Scores(I) + RC.ZValue * SE(I)
                            .Pred(I).Value = Probs(I)
                        Next I
                        Actual = .CI(0)
                        ' Observations with positive weight go to ClassTable, with row and column
                        ' totals in index 0. Zero-weight observations with Validate = 0 are
                        ' counted once each in ValidationTable, which also keeps a grand total.
                        If Actual > 0 Then
                            If .Weight > 0.0# Then
                                RC.ClassTable(Actual, Pred) = RC.ClassTable(Actual, Pred) + .Weight
                                RC.ClassTable(0, Pred) = RC.ClassTable(0, Pred) + .Weight
                                RC.ClassTable(Actual, 0) = RC.ClassTable(Actual, 0) + .Weight
                            ElseIf .Validate = 0 Then
                                RC.ValidationTable(Actual, Pred) = RC.ValidationTable(Actual, Pred) + 1.0#
                                RC.ValidationTable(0, Pred) = RC.ValidationTable(0, Pred) + 1.0#
                                RC.ValidationTable(Actual, 0) = RC.ValidationTable(Actual, 0) + 1.0#
                                RC.ValidationTable(0, 0) = RC.ValidationTable(0, 0) + 1.0#
                            End If
                        End If

                        '   CONFIDENCE LIMITS OF THE PROBABILITIES
                        For I = 1 To RC.NumCats
                            ' Probabilities at the lower and at the upper score limits give the
                            ' probability limits. Each probability also depends on the other
                            ' scores, so the two can come out reversed and are swapped when
                            ' needed.
                            Scores(I) = .Score(I).Lower
                        Next I
                        Call ComputeClassProbabilities(Scores, Probs, RC.NumCats, RC.RefCategory)
                        For I = 1 To RC.NumCats
                            .Pred(I).Upper = Probs(I)
                        Next I
                        For I = 1 To RC.NumCats
                            Scores(I) = .Score(I).Upper
                        Next I
                        Call ComputeClassProbabilities(Scores, Probs, RC.NumCats, RC.RefCategory)
                        For I = 1 To RC.NumCats
                            .Pred(I).Lower = Probs(I)
                            If .Pred(I).Upper < .Pred(I).Lower Then
                                Call MathHelper.Swap(.Pred(I).Lower, .Pred(I).Upper)
                            End If
                        Next I
                        ' Pred(0).Value holds the largest probability, and PredGroup the category
                        ' chosen here, replacing any value set during the iterations.
                        .Pred(0).Value = MaxP
                        .PredGroup = Pred

                        '   RESIDUALS
                        ReDim .Resid(0 To RC.NumCats)
                        ReDim .DFC(0 To RC.NumCats)
                        ReDim .DFCBar(0 To RC.NumCats)
                        ReDim .DFDev(0 To RC.NumCats)
                        ReDim .DFChi2(0 To RC.NumCats)
                        ReDim .Hat(0 To RC.NumCats)
                        .ResidD = 0.0#
                        .ResidP = 0.0#
                        For I = 1 To RC.NumCats
                            ' Hat starts at -1.7E+308, the value this method writes where nothing
                            ' is computed. Observations with Validate = 1 use their own Mj and
                            ' weight; others use 1 and 1.
                            .Hat(I) = -1.7E+308
                            If .CI(0) > 0 Then
                                Prob = .Pred(I).Value
                                If .Validate = 1 Then
                                    Mj = .Mj
                                    Wt = .Weight
                                Else
                                    Mj = 1.0#
                                    Wt = 1.0#
                                End If
                                If .CI(0) = I Then
                                    YVal = 1.0#
                                    .Resid(I) = YVal - Prob
                                    Observed = Wt
                                Else
                                    YVal = 0.0#
                                    .Resid(I) = -Prob
                                    Observed = 0.0#
                                End If
                                Expected = Mj * Prob
                                RawResid = Observed - Expected
                                If I <> RC.RefCategory And .Validate = 1 Then
                                    ' Only non-reference categories of fitted observations get a
                                    ' leverage, equal to Mj p(1 - p) times the score variance.
                                    ' DFBeta is then scaled by the raw residual over 1 - h.
                                    .Hat(I) = Expected * (1.0# - Prob) * .Score(I).SE * .Score(I).SE
                                    If RC.ComputeDFBeta = 1 Then
                                        For P = 1 To SbMdl.NumActiveXs
                                            If .Hat(I) <> 1.0# And .DFBeta(I, P) <> -1.7E+308 Then
                                                .DFBeta(I, P) = .DFBeta(I, P) * RawResid / (1.0# - .Hat(I))
                                                MinMaxVal = Math.Abs(.DFBeta(I, P))
                                                Call UpdateMinMax(MinMaxVal, RC.DFBetaRange(P))
                                            End If
                                        Next P
                                    End If
                                Else
                                    .Hat(I) = 0.0#
                                End If
                                ' For probabilities strictly between 0 and 1, each category adds
                                ' (O - E)^2 / E to the Pearson sum and 2 O ln(O / E) to the
                                ' deviance. Example: Mj = 1, weight 1 and p = 0.8 for the actual
                                ' category add 0.05 and 2 ln 1.25 ≈ 0.446; another category with p
                                ' = 0.2 adds 0.2 and 0.
                                If Prob > 0.0# And Prob < 1.0# And Mj > 0.0# Then
                                    If Expected > 0.0# Then
                                        .ResidP = .ResidP + RawResid * RawResid / Expected
                                    End If
                                    If Observed > 0.0# And Mj > 0.0# And Prob > 0.0# Then
                                        DevPart = Observed * Math.Log(Observed / Expected)
                                        DevPart = DevPart + DevPart
                                    Else
                                        DevPart = 0.0#
                                    End If
                                    SbMdl.Deviance = SbMdl.Deviance + DevPart
                                    .ResidD = .ResidD + DevPart
                                    MinMaxVal = Math.Abs(.Resid(I))
                                    Call UpdateMinMax(MinMaxVal, RC.ResidRange)
                                    MinMaxVal = Math.Abs(.Hat(I))
                                    Call UpdateMinMax(MinMaxVal, RC.HatRange)
                                End If
                            Else
                                .Resid(I) = -1.7E+308
                                .Hat(I) = -1.7E+308
                            End If
                        Next I
                        If .CI(0) > 0 Then
                            ' The sums become the magnitudes of the deviance and Pearson
                            ' residuals. Both are made negative when the reference residual is
                            ' positive, which happens when the observation is in the reference
                            ' category and its probability is below 1.
                            .ResidD = Math.Sqrt(Math.Abs(.ResidD))
                            .ResidP = Math.Sqrt(Math.Abs(.ResidP))
                            If .Validate = 1 Then
                                For I = 1 To RC.NumCats
                                    If .Hat(I) > 0.0# And .Hat(I) < 1.0# Then
                                        ' With r² = ResidP² and leverage h, DFCBar = r² h/(1 - h),
                                        ' DFC = DFCBar/(1 - h), DFDev = ResidD² + DFCBar and
                                        ' DFChi2 = DFCBar/h. Example: r² = 0.25 and h = 0.2 give
                                        ' DFCBar 0.0625, DFC 0.078125 and DFChi2 0.3125.
                                        .DFCBar(I) = .ResidP * .ResidP * .Hat(I) / (1.0# - .Hat(I))
                                        .DFC(I) = .DFCBar(I) / (1.0# - .Hat(I))
                                        .DFDev(I) = .ResidD * .ResidD + .DFCBar(I)
                                        .DFChi2(I) = .DFCBar(I) / .Hat(I)
                                        MinMaxVal = Math.Abs(.DFC(I))
                                        Call UpdateMinMax(MinMaxVal, RC.DFCRange)
                                        MinMaxVal = Math.Abs(.DFCBar(I))
                                        Call UpdateMinMax(MinMaxVal, RC.DFCBarRange)
                                        MinMaxVal = Math.Abs(.DFDev(I))
                                        Call UpdateMinMax(MinMaxVal, RC.DFDevRange)
                                        MinMaxVal = Math.Abs(.DFChi2(I))
                                        Call UpdateMinMax(MinMaxVal, RC.DFChi2Range)
                                    End If
                                Next I
                            End If
                            If .Resid(RC.RefCategory) > 0.0# Then
                                .ResidD = -.ResidD
                                .ResidP = -.ResidP
                            End If
                            MinMaxVal = Math.Abs(.ResidD)
                            Call UpdateMinMax(MinMaxVal, RC.ResidDRange)
                            MinMaxVal = Math.Abs(.ResidP)
                            Call UpdateMinMax(MinMaxVal, RC.ResidPRange)
                        Else
                            .ResidD = -1.7E+308
                            .ResidP = -1.7E+308
                        End If
                    End With
                Next Obs

                ' The saturated log-likelihood is LogLike + Deviance/2. A positive result is
                ' clipped to 0, and Deviance is reset to -2 LogLike.
                SbMdl.LogLikeSat = SbMdl.LogLike + SbMdl.Deviance / 2.0#
                If SbMdl.LogLikeSat > 0.0# Then
                    SbMdl.LogLikeSat = 0.0#
                    SbMdl.Deviance = -2.0# * SbMdl.LogLike
                End If

                '   CORRELATION BETWEEN OBSERVED AND PREDICTED
                For I = 1 To RC.NumCats
                    ' Residuals(I) receives the weighted correlation between the category
                    ' indicator and its probability, using CatWeights(0) as the total weight. A
                    ' zero denominator leaves it at 0 from ReDim.
                    VarP = SumPP(I) - SumP(I) * SumP(I) / RC.CatWeights(0)
                    VarY = SumYY(I) - SumY(I) * SumY(I) / RC.CatWeights(0)
                    CovYP = SumYP(I) - SumP(I) * SumY(I) / RC.CatWeights(0)
                    Denom = Math.Sqrt(Math.Abs(VarP * VarY))
                    If Denom > 0.0# Then
                        SbMdl.Residuals(I) = CovYP / Denom
                    End If
                Next I

                ' ClassTable(0, 0) is the grand total, summed from the row totals.
                RC.ClassTable(0, 0) = 0.0#
                For I = 1 To RC.NumCats
                    RC.ClassTable(0, 0) = RC.ClassTable(0, 0) + RC.ClassTable(I, 0)
                Next I
            End If

        End Sub


    End Module
End Namespace
