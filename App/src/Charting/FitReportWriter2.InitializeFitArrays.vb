' Prepares a fit-description record and turns its per-slot settings into model strings.
' InitializeFitArrays resizes the record's arrays, sets counters and limits, and fills the two
' parallel symbol tables FuncSym and FuncSym0 from StringTable2. BuildModelStrings then reads
' those tables along with the slot arrays Inn, Mult and Add to name parameters and build FPT.Mdl,
' FPT.Model and FPT.Mdl0. BuildModelStrings indexes BetaName, TermName, FuncSym and FuncSym0
' directly, so these arrays must already be sized and filled when it runs. Both methods take the
' record ByRef and change it in place.
Namespace Charting
Partial Friend NotInheritable Class FitReportWriter2

#Region "Methods"
  ''' <summary>
  ''' ReDim without Preserve creates fresh arrays, so calling this on a record already in use wipes
  ''' its slots, bounds and names. Upper bounds are inclusive: ReDim X(99) gives indices 0 to 99.
  ''' </summary>
  Private Sub InitializeFitArrays(ByRef D As CurveFit.CFitType)
    ReDim D.SectionList(1)
    ReDim D.FuncSym(26)
    ReDim D.FuncSym0(26)
    ReDim D.FPT.Add(99)
    ReDim D.FPT.Inn(99)
    ReDim D.FPT.Mult(99)
    ReDim D.FPT.LabTranXs(99)
    ReDim D.FPT.LabXs(99)
    ReDim D.FPT.PPlotIndx(99)
    ReDim D.FPT.Rplotindx(99)
    ReDim D.FPT.SV(4)
    ReDim D.FPT.Xtrans(99)
    ReDim D.FPT.Xtransnos(99)
    ReDim D.FPT.Ytrans(99)
    ArrayHelper.InitialiseSpecialFunctions(D.FPT.InSp)
    D.FPT.NumPlots = 0
    ' With NumPlots at 0, WmfName gets a single element, index 0.
    ReDim D.WmfName(D.FPT.NumPlots)
    D.FPT.rt1 = 52
    D.Dbl = 0
    D.PrecDbl = 1.192093E-07
    ' MaxBetas is the upper bound of the seven per-parameter arrays below. BuildModelStrings
    ' writes BetaName and TermName at NumXs + 1, so the count of active slots must stay at or
    ' below MaxBetas - 1.
    D.MaxBetas = 99
    ReDim D.BetaName(D.MaxBetas)
    ReDim D.TermName(D.MaxBetas)
    ReDim D.LowerBound(D.MaxBetas)
    ReDim D.FPT.Beta(D.MaxBetas)
    ReDim D.FBeta(D.MaxBetas)
    ReDim D.FPT.FixedBound(D.MaxBetas)
    ReDim D.UpperBound(D.MaxBetas)
    ' Only entries 1 to 26 are filled, and index 0 stays Nothing. BuildModelStrings looks entries
    ' up by the code held in Inn, so an active Inn value must lie in 1..26.
    D.FuncSym(1) = StringTable2.GetText(823594)
    D.FuncSym(2) = StringTable2.GetText(823609)
    D.FuncSym(3) = StringTable2.GetText(823616)
    D.FuncSym(4) = StringTable2.GetText(823635)
    D.FuncSym(5) = StringTable2.GetText(823646)
    D.FuncSym(6) = StringTable2.GetText(3920)
    D.FuncSym(7) = StringTable2.GetText(834780)
    D.FuncSym(8) = StringTable2.GetText(834787)
    D.FuncSym(9) = StringTable2.GetText(834794)
    D.FuncSym(10) = StringTable2.GetText(834801)
    D.FuncSym(11) = StringTable2.GetText(834808)
    D.FuncSym(12) = StringTable2.GetText(834821)
    D.FuncSym(13) = StringTable2.GetText(834836)
    D.FuncSym(14) = StringTable2.GetText(834849)
    D.FuncSym(15) = StringTable2.GetText(834862)
    D.FuncSym(16) = StringTable2.GetText(834875)
    D.FuncSym(17) = StringTable2.GetText(834890)
    D.FuncSym(18) = StringTable2.GetText(834905)
    D.FuncSym(19) = StringTable2.GetText(1132256)
    D.FuncSym(20) = StringTable2.GetText(1132279)
    D.FuncSym(21) = StringTable2.GetText(1132294)
    D.FuncSym(22) = StringTable2.GetText(1132321)
    D.FuncSym(23) = StringTable2.GetText(1132344)
    D.FuncSym(24) = StringTable2.GetText(1132371)
    D.FuncSym(25) = StringTable2.GetText(1132386)
    D.FuncSym(26) = StringTable2.GetText(1132405)

    ' FuncSym0 matches FuncSym index for index. BuildModelStrings uses it for TermName and the
    ' Mdl0 text, while FuncSym feeds the substituted form in Mdl and Model. Entries 9 to 18 read
    ' the same keys as in FuncSym.
    D.FuncSym0(1) = StringTable2.GetText(676518)
    D.FuncSym0(2) = StringTable2.GetText(676502)
    D.FuncSym0(3) = StringTable2.GetText(676509)
    D.FuncSym0(4) = StringTable2.GetText(676486)
    D.FuncSym0(5) = StringTable2.GetText(676497)
    D.FuncSym0(6) = StringTable2.GetText(175841)
    D.FuncSym0(7) = StringTable2.GetText(676476)
    D.FuncSym0(8) = StringTable2.GetText(676481)
    D.FuncSym0(9) = StringTable2.GetText(834794)
    D.FuncSym0(10) = StringTable2.GetText(834801)
    D.FuncSym0(11) = StringTable2.GetText(834808)
    D.FuncSym0(12) = StringTable2.GetText(834821)
    D.FuncSym0(13) = StringTable2.GetText(834836)
    D.FuncSym0(14) = StringTable2.GetText(834849)
    D.FuncSym0(15) = StringTable2.GetText(834862)
    D.FuncSym0(16) = StringTable2.GetText(834875)
    D.FuncSym0(17) = StringTable2.GetText(834890)
    D.FuncSym0(18) = StringTable2.GetText(834905)
    D.FuncSym0(19) = StringTable2.GetText(1132424)
    D.FuncSym0(20) = StringTable2.GetText(1132441)
    D.FuncSym0(21) = StringTable2.GetText(1132456)
    D.FuncSym0(22) = StringTable2.GetText(676627)
    D.FuncSym0(23) = StringTable2.GetText(1132473)
    D.FuncSym0(24) = StringTable2.GetText(1132488)
    D.FuncSym0(25) = StringTable2.GetText(1132501)
    D.FuncSym0(26) = StringTable2.GetText(1132516)

  End Sub
  Private Sub BuildModelStrings(ByRef D As CurveFit.CFitType)
    Dim ModelInit As String
    Dim I As Integer
    Dim y As Integer
    Dim Mdl As String
    Dim j As Integer
    Dim xTerm As String
    Dim Mdx As String
    Dim denominatorMdl As String
    Dim numeratorMdl As String
    Dim intB As String
    Dim k As Integer
    Dim numeratorMdl0 As String
    Dim denominatorMdl0 As String
    Select Case D.FPT.ModelClass
      Case 0
        D.NumXs = 0
        ReDim D.FPT.Model1(99)
        ' Id chooses which of two text sets names the parameters, both here and for the slot
        ' parameters below.
        If D.Id = 0 Then
          D.BetaName(1) = StringTable2.GetText(825422)
        Else
          D.BetaName(1) = StringTable2.GetText(1132531)
        End If
        D.TermName(1) = ""
        ModelInit = D.BetaName(1)
        D.FPT.Mdl0 = D.BetaName(1)
        ' Slots are scanned in index order up to InnLimit and inactive ones are skipped, so
        ' parameter names follow the slot index rather than a running count. For example, with
        ' only Inn(3) and Inn(7) set, NumXs ends at 2, Model1(1) = 3 and Model1(2) = 7, and
        ' BetaName(2) and BetaName(3) end in "3" and "7".
        For I = 1 To D.FPT.InnLimit
          If D.FPT.Inn(I) > 0 Then
            D.NumXs = D.NumXs + 1
            D.FPT.Model1(D.NumXs) = I
            ' xTerm starts as the plain GetText(413408) text. If Mult(I) is 2, it becomes "2"
            ' followed by GetText(533282), dropping the plain text. If Add(I) is 3,
            ' GetText(181242) and "3" are then appended. Any change from the plain text wraps it
            ' in GetText(37187) and GetText(36886), and with Mult 1 and Add 0 it stays bare.
            xTerm = StringTable2.GetText(413408)
            If D.FPT.Mult(I) <> 1 Then
              xTerm = D.FPT.Mult(I) & StringTable2.GetText(533282)
            End If
            If D.FPT.Add(I) <> 0 Then
              xTerm = xTerm & StringTable2.GetText(181242) & D.FPT.Add(I)
            End If
            If xTerm <> StringTable2.GetText(413408) Then xTerm = StringTable2.GetText(37187) & xTerm & StringTable2.GetText(36886)
            ' y is set to 0 before each ReplaceAllOccurrences call, so every slot's call starts
            ' from the same value. The call works on the FuncSym template chosen by this slot's
            ' Inn code.
            y = 0
            Mdx = FormatHelpers.ReplaceAllOccurrences(y, D.FuncSym(D.FPT.Inn(I)), StringTable2.GetText(3920), xTerm)
            If D.Id = 0 Then
              D.BetaName(D.NumXs + 1) = StringTable2.GetText(2624) & I.ToString
            Else
              D.BetaName(D.NumXs + 1) = StringTable2.GetText(2584) & I.ToString
            End If
            D.TermName(D.NumXs + 1) = D.FuncSym0(D.FPT.Inn(I))
            ' Each term is its parameter name, GetText(512696), the substituted template and
            ' GetText(36886). It is appended to the running model after GetText(181242). Mdl0
            ' instead joins the parameter to its FuncSym0 name with GetText(181313).
            Mdx = D.BetaName(D.NumXs + 1) & StringTable2.GetText(512696) & Mdx & StringTable2.GetText(36886)
            ModelInit = ModelInit & StringTable2.GetText(181242) & Mdx
            D.FPT.Mdl0 += StringTable2.GetText(181242) & D.BetaName(D.NumXs + 1) & StringTable2.GetText(181313) & D.FuncSym0(D.FPT.Inn(I))
          End If
        Next I
        ' In this class, Mdl and Model receive identical text.
        D.FPT.Mdl = ModelInit
        D.FPT.Model = ModelInit
      ' Builds the strings the same way as ModelClass 0, using its own loop and accumulator
      ' variables.
      Case 1
        D.NumXs = 0
        ReDim D.FPT.Model1(99)
        If D.Id = 0 Then
          D.BetaName(1) = StringTable2.GetText(825422)
        Else
          D.BetaName(1) = StringTable2.GetText(1132531)
        End If
        D.TermName(1) = ""
        Mdl = D.BetaName(1)
        D.FPT.Mdl0 = D.BetaName(1)
        For j = 1 To D.FPT.InnLimit
          If D.FPT.Inn(j) > 0 Then
            D.NumXs = D.NumXs + 1
            D.FPT.Model1(D.NumXs) = j
            xTerm = StringTable2.GetText(413408)
            If D.FPT.Mult(j) <> 1 Then
              xTerm = D.FPT.Mult(j) & StringTable2.GetText(533282)
            End If
            If D.FPT.Add(j) <> 0 Then
              xTerm = xTerm & StringTable2.GetText(181242) & D.FPT.Add(j)
            End If
            If xTerm <> StringTable2.GetText(413408) Then xTerm = StringTable2.GetText(37187) & xTerm & StringTable2.GetText(36886)
            y = 0
            Mdx = FormatHelpers.ReplaceAllOccurrences(y, D.FuncSym(D.FPT.Inn(j)), StringTable2.GetText(3920), xTerm)
            If D.Id = 0 Then
              D.BetaName(D.NumXs + 1) = StringTable2.GetText(2624) & j.ToString
            Else
              D.BetaName(D.NumXs + 1) = StringTable2.GetText(2584) & j.ToString
            End If
            D.TermName(D.NumXs + 1) = D.FuncSym0(D.FPT.Inn(j))
            Mdx = D.BetaName(D.NumXs + 1) & StringTable2.GetText(512696) & Mdx & StringTable2.GetText(36886)
            Mdl = Mdl & StringTable2.GetText(181242) & Mdx
            D.FPT.Mdl0 += StringTable2.GetText(181242) & D.BetaName(D.NumXs + 1) & StringTable2.GetText(181313) & D.FuncSym0(D.FPT.Inn(j))
          End If
        Next j
        D.FPT.Mdl = Mdl
        D.FPT.Model = Mdl
      ' Slots up to InnNumerLimit feed the numerator, and later slots feed the denominator.
      Case 2
        D.NumXs = 0
        ReDim D.FPT.Model1(99)
        D.BetaName(1) = StringTable2.GetText(825422)
        If D.Id = 0 Then
          D.BetaName(1) = StringTable2.GetText(825422)
        Else
          D.BetaName(1) = StringTable2.GetText(1132531)
        End If
        D.TermName(1) = ""
        numeratorMdl = D.BetaName(1)
        ' Both denominator strings start from GetText(28068), and the test after the loop compares
        ' against that same text.
        denominatorMdl = StringTable2.GetText(28068)
        numeratorMdl0 = numeratorMdl
        denominatorMdl0 = denominatorMdl
        For k = 1 To D.FPT.InnLimit
          If D.FPT.Inn(k) > 0 Then
            D.NumXs = D.NumXs + 1
            D.FPT.Model1(D.NumXs) = k
            xTerm = StringTable2.GetText(413408)
            If D.FPT.Mult(k) <> 1 Then
              xTerm = D.FPT.Mult(k) & StringTable2.GetText(533282)
            End If
            If D.FPT.Add(k) <> 0 Then
              xTerm = xTerm & StringTable2.GetText(181242) & D.FPT.Add(k)
            End If
            If xTerm <> StringTable2.GetText(413408) Then xTerm = StringTable2.GetText(37187) & xTerm & StringTable2.GetText(36886)
            y = 0
            intB = FormatHelpers.ReplaceAllOccurrences(y, D.FuncSym(D.FPT.Inn(k)), StringTable2.GetText(3920), xTerm)
            ' Denominator parameters restart their numbering with other prefixes. With
            ' InnNumerLimit 4, slot 6 gets GetText(2604), or GetText(2547) when Id is not 0,
            ' followed by "2". NumXs still counts across both parts, so BetaName indices keep
            ' rising.
            If k <= D.FPT.InnNumerLimit Then
              If D.Id = 0 Then
                D.BetaName(D.NumXs + 1) = StringTable2.GetText(2624) & k.ToString
              Else
                D.BetaName(D.NumXs + 1) = StringTable2.GetText(2584) & k.ToString
              End If
            Else
              If D.Id = 0 Then
                D.BetaName(D.NumXs + 1) = StringTable2.GetText(2604) & (k - D.FPT.InnNumerLimit).ToString
              Else
                D.BetaName(D.NumXs + 1) = StringTable2.GetText(2547) & (k - D.FPT.InnNumerLimit).ToString
              End If
            End If
            D.TermName(D.NumXs + 1) = D.FuncSym0(D.FPT.Inn(k))
            intB = D.BetaName(D.NumXs + 1) & StringTable2.GetText(512696) & intB & StringTable2.GetText(36886)
            ' The same term goes to one side only, and its Mdl0 form goes to the matching Mdl0
            ' side.
            If k <= D.FPT.InnNumerLimit Then
              numeratorMdl = numeratorMdl & StringTable2.GetText(181242) & intB
              numeratorMdl0 = numeratorMdl0 & StringTable2.GetText(181242) & D.BetaName(D.NumXs + 1) & StringTable2.GetText(181313) & D.FuncSym0(D.FPT.Inn(k))
            Else
              denominatorMdl = denominatorMdl & StringTable2.GetText(181242) & intB
              denominatorMdl0 = denominatorMdl0 & StringTable2.GetText(181242) & D.BetaName(D.NumXs + 1) & StringTable2.GetText(181313) & D.FuncSym0(D.FPT.Inn(k))
            End If
          End If
        Next k
        ' If no slot reached the denominator, denominatorMdl still holds its starting text, and the numerator
        ' alone becomes the model.
        If denominatorMdl = StringTable2.GetText(28068) Then
          D.FPT.Mdl = numeratorMdl
          D.FPT.Model = numeratorMdl
          D.FPT.Mdl0 = numeratorMdl0
        Else
          ' A denominator term exists here. When numeratorMdl equals GetText(28068), only the
          ' denominator text is wrapped. Otherwise both parts are placed inside GetText(37187) and
          ' GetText(36886) around a separator, which is GetText(825442) for Mdl and
          ' GetText(823826) for Mdl0 and Model.
          If numeratorMdl = StringTable2.GetText(28068) Then
            D.FPT.Mdl = StringTable2.GetText(834957) & denominatorMdl & StringTable2.GetText(36886)
            D.FPT.Mdl0 = StringTable2.GetText(834964) & denominatorMdl0 & StringTable2.GetText(36886)
            D.FPT.Model = StringTable2.GetText(834964) & denominatorMdl & StringTable2.GetText(36886)
          Else
            D.FPT.Mdl = StringTable2.GetText(37187) & numeratorMdl & StringTable2.GetText(825442) & denominatorMdl & StringTable2.GetText(36886)
            D.FPT.Mdl0 = StringTable2.GetText(37187) & numeratorMdl0 & StringTable2.GetText(823826) & denominatorMdl0 & StringTable2.GetText(36886)
            D.FPT.Model = StringTable2.GetText(37187) & numeratorMdl & StringTable2.GetText(823826) & denominatorMdl & StringTable2.GetText(36886)
          End If
        End If
        denominatorMdl = ""
        numeratorMdl = ""
    End Select
  End Sub
#End Region

End Class
End Namespace
