' Sets up the arrays and symbol tables of a CurveFit.CFitType record, then turns its selected
' inputs into readable model strings. InitializeFitArrays must run first: it sizes the
' coefficient, name and transform arrays and fills FuncSym and FuncSym0, which BuildModelStrings
' indexes with each input's Inn value. BuildModelStrings walks inputs 1 to InnLimit and gives each
' input with a positive Inn a coefficient name and a term name. It then builds Mdl with the scaled
' and shifted argument substituted into the FuncSym symbol, Mdl0 with the plain FuncSym0 symbol,
' and Model. ModelClass chooses a plain sum (0 or 1) or a numerator/denominator split (2), and
' both routines change the caller's record through ByRef.
Namespace Charting
Partial Friend NotInheritable Class FitReportWriter

    ''' <summary>
    ''' ReDim without Preserve discards earlier contents, so calling this on a filled record wipes
    ''' its coefficients and transforms. Upper bounds are inclusive, so a bound of 99 gives indices
    ''' 0 to 99, and the code here fills from 1 upward.
    ''' </summary>
    Private Sub InitializeFitArrays(ByRef d As CurveFit.CFitType)
        With d
            ReDim .SectionList(1)
            ' Only slots 1 to 26 are filled below and slot 0 stays Nothing, so an Inn value of 0
            ' must never index these tables; BuildModelStrings guards this with Inn(I) > 0.
            ReDim .FuncSym(26)
            ReDim .FuncSym0(26)
            ReDim .FPT.Add(99)
            ReDim .FPT.Inn(99)
            ReDim .FPT.Mult(99)
            ReDim .FPT.LabTranXs(99)
            ReDim .FPT.LabXs(99)
            ReDim .FPT.PPlotIndx(99)
            ReDim .FPT.Rplotindx(99)
            ReDim .FPT.SV(4)
            ReDim .FPT.Xtrans(99)
            ReDim .FPT.Xtransnos(99)
            ReDim .FPT.Ytrans(99)
            ArrayHelper.InitialiseSpecialFunctions(.FPT.InSp)
            .FPT.NumPlots = 0
            ' With NumPlots at zero, WmfName gets a single element, index 0.
            ReDim .WmfName(.FPT.NumPlots)
            .FPT.rt1 = 52
            .Dbl = 0
            .PrecDbl = 1.192093E-07
            ' MaxBetas is the shared upper bound of every per-coefficient array, so one index
            ' refers to the name, bounds and value of the same coefficient in each of them.
            .MaxBetas = 99
            ReDim .BetaName(.MaxBetas), .TermName(.MaxBetas), .LowerBound(.MaxBetas), .FPT.Beta(.MaxBetas), .FBeta(.MaxBetas), .FPT.FixedBound(.MaxBetas), .UpperBound(.MaxBetas)

            ' FuncSym holds the symbols used with the argument substituted; entry n serves inputs
            ' whose Inn value is n.
            .FuncSym(1) = StringTable2.GetText(823594)
            .FuncSym(2) = StringTable2.GetText(823609)
            .FuncSym(3) = StringTable2.GetText(823616)
            .FuncSym(4) = StringTable2.GetText(823635)
            .FuncSym(5) = StringTable2.GetText(823646)
            ' Entry 6 uses the same text id, 3920, that BuildModelStrings passes as the
            ' placeholder to ReplaceAllOccurrences.
            .FuncSym(6) = StringTable2.GetText(3920)
            .FuncSym(7) = StringTable2.GetText(834780)
            .FuncSym(8) = StringTable2.GetText(834787)
            .FuncSym(9) = StringTable2.GetText(834794)
            .FuncSym(10) = StringTable2.GetText(834801)
            .FuncSym(11) = StringTable2.GetText(834808)
            .FuncSym(12) = StringTable2.GetText(834821)
            .FuncSym(13) = StringTable2.GetText(834836)
            .FuncSym(14) = StringTable2.GetText(834849)
            .FuncSym(15) = StringTable2.GetText(834862)
            .FuncSym(16) = StringTable2.GetText(834875)
            .FuncSym(17) = StringTable2.GetText(834890)
            .FuncSym(18) = StringTable2.GetText(834905)
            .FuncSym(19) = StringTable2.GetText(1132256)
            .FuncSym(20) = StringTable2.GetText(1132279)
            .FuncSym(21) = StringTable2.GetText(1132294)
            .FuncSym(22) = StringTable2.GetText(1132321)
            .FuncSym(23) = StringTable2.GetText(1132344)
            .FuncSym(24) = StringTable2.GetText(1132371)
            .FuncSym(25) = StringTable2.GetText(1132386)
            .FuncSym(26) = StringTable2.GetText(1132405)

            ' FuncSym0 is the parallel table used for Mdl0 and TermName; entries 9 to 18 read the
            ' same text ids as FuncSym, and the others read different ones.
            .FuncSym0(1) = StringTable2.GetText(676518)
            .FuncSym0(2) = StringTable2.GetText(676502)
            .FuncSym0(3) = StringTable2.GetText(676509)
            .FuncSym0(4) = StringTable2.GetText(676486)
            .FuncSym0(5) = StringTable2.GetText(676497)
            .FuncSym0(6) = StringTable2.GetText(175841)
            .FuncSym0(7) = StringTable2.GetText(676476)
            .FuncSym0(8) = StringTable2.GetText(676481)
            .FuncSym0(9) = StringTable2.GetText(834794)
            .FuncSym0(10) = StringTable2.GetText(834801)
            .FuncSym0(11) = StringTable2.GetText(834808)
            .FuncSym0(12) = StringTable2.GetText(834821)
            .FuncSym0(13) = StringTable2.GetText(834836)
            .FuncSym0(14) = StringTable2.GetText(834849)
            .FuncSym0(15) = StringTable2.GetText(834862)
            .FuncSym0(16) = StringTable2.GetText(834875)
            .FuncSym0(17) = StringTable2.GetText(834890)
            .FuncSym0(18) = StringTable2.GetText(834905)
            .FuncSym0(19) = StringTable2.GetText(1132424)
            .FuncSym0(20) = StringTable2.GetText(1132441)
            .FuncSym0(21) = StringTable2.GetText(1132456)
            .FuncSym0(22) = StringTable2.GetText(676627)
            .FuncSym0(23) = StringTable2.GetText(1132473)
            .FuncSym0(24) = StringTable2.GetText(1132488)
            .FuncSym0(25) = StringTable2.GetText(1132501)
            .FuncSym0(26) = StringTable2.GetText(1132516)
        End With
    End Sub
    ''' <summary>
    ''' Requires InitializeFitArrays to have run and Inn, Mult, Add and InnLimit to be set, plus
    ''' InnNumerLimit for class 2. A ModelClass outside 0 to 2 leaves the record untouched.
    ''' </summary>
    Private Sub BuildModelStrings( _
    ByRef d As CurveFit.CFitType)
        Dim Mdl As String
        Dim Mdl1 As String
        Dim Mdl2 As String
        Dim Mdl3 As String
        Dim I As Integer
        Dim numeratorMdl0 As String
        Dim denominatorMdl0 As String
        Dim xTerm As String
        Dim NumTerms As Integer


        Select Case d.FPT.ModelClass
            Case 0
                With d
                    ' NumXs is rebuilt from zero on each call and ends as the count of inputs with
                    ' a positive Inn; Model1 is reallocated so mappings from an earlier build do
                    ' not survive.
                    .NumXs = 0
                    ReDim .FPT.Model1(99)
                    ' Coefficient 1 is the constant term; Id chooses which set of texts names the
                    ' coefficients.
                    If (.Id = 0) Then
                        .BetaName(1) = StringTable2.GetText(825422)
                    Else
                        .BetaName(1) = StringTable2.GetText(1132531)
                    End If
                    .TermName(1) = ""
                    Mdl = .BetaName(1)
                    .FPT.Mdl0 = .BetaName(1)
                    ' InnLimit must stay within Inn's bound of 99, and each positive Inn must be
                    ' at most 26 to index FuncSym. The k-th used input takes coefficient slot k +
                    ' 1, so at most 98 used inputs fit. Example: Inn = {0, 4, 0, 7} with InnLimit
                    ' 4 gives NumXs 2, Model1(1) = 2, Model1(2) = 4, and slots 2 and 3 named with
                    ' suffixes 2 and 4.
                    For I = 1 To .FPT.InnLimit
                        If (.FPT.Inn(I) > 0) Then
                            .NumXs = (.NumXs + 1)
                            .FPT.Model1(.NumXs) = I
                            ' Builds the argument text. It starts as the text at 413408, is
                            ' replaced by Mult followed by the 533282 text when Mult is not 1, and
                            ' gets the 181242 text and Add appended when Add is nonzero. It is
                            ' wrapped in the 37187 and 36886 texts only when it differs from the
                            ' starting text, so Mult 1 with Add 0 stays bare.
                            Mdl1 = StringTable2.GetText(413408)
                            If (.FPT.Mult(I) <> 1) Then _
                            Mdl1 = (CStr(.FPT.Mult(I)) & StringTable2.GetText(533282))
                            If (.FPT.Add(I) <> 0) Then
                                Mdl1 = (Mdl1 & _
                                StringTable2.GetText(181242) & _
                                CStr(.FPT.Add(I)))
                            End If
                            If (Mdl1 <> StringTable2.GetText(413408)) Then _
                            Mdl1 = (StringTable2.GetText(37187) & _
                             Mdl1 & StringTable2.GetText(36886))
                            ' NumTerms is set to zero before every helper call.
                            NumTerms = 0
                            Mdl2 = FormatHelpers.ReplaceAllOccurrences(NumTerms, _
                            .FuncSym(.FPT.Inn(I)), StringTable2.GetText(3920), Mdl1)
                            ' The name suffix is the input index I, not the running count, so the
                            ' numbering keeps gaps where inputs are unused.
                            If (.Id = 0) Then
                                .BetaName((.NumXs + 1)) = _
                                (StringTable2.GetText(2624) & I.ToString)
                            Else
                                .BetaName((.NumXs + 1)) = _
                                (StringTable2.GetText(2584) & I.ToString)
                            End If
                            .TermName((.NumXs + 1)) = .FuncSym0(.FPT.Inn(I))
                            ' Puts the coefficient name before the substituted term, closes it
                            ' with the 36886 text, and adds it to Mdl after the 181242 joiner.
                            Mdl2 = (.BetaName((.NumXs + 1)) & _
                            StringTable2.GetText(512696) & Mdl2 & _
                            StringTable2.GetText(36886))
                            Mdl = (Mdl & StringTable2.GetText(181242) & Mdl2)
                            ' Mdl0 joins the coefficient name to the FuncSym0 symbol with the
                            ' 181313 text and leaves out the Mult and Add argument.
                            .FPT.Mdl0 = (.FPT.Mdl0 & _
                            StringTable2.GetText(181242) & _
                            .BetaName((.NumXs + 1)) & _
                            StringTable2.GetText(181313) & _
                            .FuncSym0(.FPT.Inn(I)))
                        End If
                    Next
                    ' In this class Mdl and Model receive the same string.
                    .FPT.Mdl = Mdl
                    .FPT.Model = Mdl
                End With
            ' Same build as class 0, with Mdl1 as the accumulator and Mdl2 and Mdl3 as the
            ' per-term pieces, so the stored strings have the same form.
            Case 1
                With d
                    .NumXs = 0
                    ReDim .FPT.Model1(99)
                    If (.Id = 0) Then
                        .BetaName(1) = StringTable2.GetText(825422)
                    Else
                        .BetaName(1) = StringTable2.GetText(1132531)
                    End If
                    .TermName(1) = ""
                    Mdl1 = .BetaName(1)
                    .FPT.Mdl0 = .BetaName(1)
                    For I = 1 To .FPT.InnLimit
                        If (.FPT.Inn(I) > 0) Then
                            .NumXs = (.NumXs + 1)
                            .FPT.Model1(.NumXs) = I
                            Mdl2 = StringTable2.GetText(413408)
                            If (.FPT.Mult(I) <> 1) Then _
                            Mdl2 = (CStr(.FPT.Mult(I)) & StringTable2.GetText(533282))
                            If (.FPT.Add(I) <> 0) Then
                                Mdl2 = (Mdl2 & _
                                StringTable2.GetText(181242) & _
                                CStr(.FPT.Add(I)))
                            End If
                            If (Mdl2 <> StringTable2.GetText(413408)) Then _
                            Mdl2 = (StringTable2.GetText(37187) & _
                             Mdl2 & StringTable2.GetText(36886))
                            NumTerms = 0
                            Mdl3 = FormatHelpers.ReplaceAllOccurrences(NumTerms, _
                            .FuncSym(.FPT.Inn(I)), StringTable2.GetText(3920), Mdl2)
                            If (.Id = 0) Then
                                .BetaName((.NumXs + 1)) = _
                                (StringTable2.GetText(2624) & I.ToString)
                            Else
                                .BetaName((.NumXs + 1)) = _
                                (StringTable2.GetText(2584) & I.ToString)
                            End If
                            .TermName((.NumXs + 1)) = .FuncSym0(.FPT.Inn(I))
                            Mdl3 = (.BetaName((.NumXs + 1)) & _
                            StringTable2.GetText(512696) & Mdl3 & _
                            StringTable2.GetText(36886))
                            Mdl1 = (Mdl1 & StringTable2.GetText(181242) & Mdl3)
                            .FPT.Mdl0 = (.FPT.Mdl0 & _
                            StringTable2.GetText(181242) & _
                            .BetaName((.NumXs + 1)) & _
                            StringTable2.GetText(181313) & _
                            .FuncSym0(.FPT.Inn(I)))
                        End If
                    Next
                    .FPT.Mdl = Mdl1
                    .FPT.Model = Mdl1
                End With
            Case 2
                With d
                    .NumXs = 0
                    ReDim .FPT.Model1(99)

                    .BetaName(1) = StringTable2.GetText(825422)
                    If (.Id = 0) Then
                        .BetaName(1) = StringTable2.GetText(825422)
                    Else
                        .BetaName(1) = StringTable2.GetText(1132531)
                    End If
                    .TermName(1) = ""
                    Mdl1 = .BetaName(1)
                    ' Mdl2 starts as the text at 28068 and doubles as a marker: if it is unchanged
                    ' after the loop, no input went to the denominator.
                    Mdl2 = StringTable2.GetText(28068)
                    numeratorMdl0 = Mdl1
                    denominatorMdl0 = Mdl2
                    For I = 1 To .FPT.InnLimit
                        If (.FPT.Inn(I) > 0) Then
                            .NumXs = (.NumXs + 1)
                            .FPT.Model1(.NumXs) = I
                            xTerm = StringTable2.GetText(413408)
                            If (.FPT.Mult(I) <> 1) Then _
                            xTerm = (CStr(.FPT.Mult(I)) & StringTable2.GetText(533282))
                            If (.FPT.Add(I) <> 0) Then
                                xTerm = (xTerm & _
                                StringTable2.GetText(181242) & _
                                CStr(.FPT.Add(I)))
                            End If
                            If (xTerm <> StringTable2.GetText(413408)) Then _
                            xTerm = (StringTable2.GetText(37187) & _
                             xTerm & StringTable2.GetText(36886))
                            NumTerms = 0
                            Mdl = FormatHelpers.ReplaceAllOccurrences(NumTerms, _
                            .FuncSym(.FPT.Inn(I)), StringTable2.GetText(3920), xTerm)
                            ' Inputs 1 to InnNumerLimit go to the numerator and later ones to the
                            ' denominator, where the suffix restarts from 1. Example: with
                            ' InnNumerLimit 3, input I = 5 gets a denominator coefficient with
                            ' suffix 2.
                            If (I <= .FPT.InnNumerLimit) Then
                                If (.Id = 0) Then
                                    .BetaName((.NumXs + 1)) = _
                                    (StringTable2.GetText(2624) & I.ToString)
                                Else
                                    .BetaName((.NumXs + 1)) = _
                                    (StringTable2.GetText(2584) & I.ToString)
                                End If
                            Else
                                If (.Id = 0) Then
                                    .BetaName((.NumXs + 1)) = _
                                    (StringTable2.GetText(2604) & _
                                    (I - .FPT.InnNumerLimit).ToString)
                                Else
                                    .BetaName((.NumXs + 1)) = _
                                    (StringTable2.GetText(2547) & _
                                    (I - .FPT.InnNumerLimit).ToString)
                                End If
                            End If
                            .TermName((.NumXs + 1)) = .FuncSym0(.FPT.Inn(I))
                            Mdl = (.BetaName((.NumXs + 1)) & _
                            StringTable2.GetText(512696) & Mdl & _
                            StringTable2.GetText(36886))
                            ' Both sides share one slot numbering, NumXs + 1, so coefficient slots
                            ' follow input order whichever side a term lands on.
                            If (I <= .FPT.InnNumerLimit) Then
                                Mdl1 = (Mdl1 & StringTable2.GetText(181242) & Mdl)
                                numeratorMdl0 = (numeratorMdl0 & _
                                StringTable2.GetText(181242) & _
                                .BetaName((.NumXs + 1)) & _
                                StringTable2.GetText(181313) & _
                                .FuncSym0(.FPT.Inn(I)))
                            Else
                                Mdl2 = (Mdl2 & StringTable2.GetText(181242) & Mdl)
                                denominatorMdl0 = (denominatorMdl0 & _
                                StringTable2.GetText(181242) & _
                                .BetaName((.NumXs + 1)) & _
                                StringTable2.GetText(181313) & _
                                .FuncSym0(.FPT.Inn(I)))
                            End If
                        End If
                    Next
                    ' With no denominator terms, the numerator strings are stored alone, with no
                    ' division.
                    If (Mdl2 = StringTable2.GetText(28068)) Then
                        .FPT.Mdl = Mdl1
                        .FPT.Model = Mdl1
                        .FPT.Mdl0 = numeratorMdl0
                    ElseIf (Mdl1 = StringTable2.GetText(28068)) Then
                        .FPT.Mdl = (StringTable2.GetText(834957) & _
                        Mdl2 & StringTable2.GetText(36886))
                        .FPT.Mdl0 = (StringTable2.GetText(834964) & _
                        denominatorMdl0 & StringTable2.GetText(36886))
                        .FPT.Model = (StringTable2.GetText(834964) & _
                        Mdl2 & StringTable2.GetText(36886))
                    Else
                        ' General case: both sides sit inside one 37187 and 36886 pair, separated
                        ' by the 825442 text in Mdl and by the 823826 text in Mdl0 and Model.
                        .FPT.Mdl = (StringTable2.GetText(37187) & _
                         Mdl1 & StringTable2.GetText(825442) & _
                         Mdl2 & StringTable2.GetText(36886))
                        .FPT.Mdl0 = (StringTable2.GetText(37187) & _
                         numeratorMdl0 & StringTable2.GetText(823826) & _
                         denominatorMdl0 & StringTable2.GetText(36886))
                        .FPT.Model = (StringTable2.GetText(37187) & _
                         Mdl1 & StringTable2.GetText(823826) & _
                         Mdl2 & StringTable2.GetText(36886))
                    End If
                    Mdl2 = ""
                    Mdl1 = ""
                End With
        End Select

    End Sub
End Class
End Namespace
