' Opens the window for an analysis procedure, reads typed lists or stepped ranges of numbers,
' strips characters other than ASCII letters, digits and underscore from a name, splits a numeric
' suffix off a file name and builds key strings from procedure and parent numbers. It also loads a
' text line of row lists into a VariableInfo entry; when the entry's value changes, it picks one
' of those lists and shows, greys or hides the panel rows the list names. ShowProcedure asks
' NeedsPanel whether a PanelFrm is needed and keeps the new form in ReportSettings.MainPanelForms,
' so later calls centre that same form again. LoadEntries must run before DispatchEntryAction,
' because RefreshEntryPanel reads the Columns and Cells that LoadEntries fills.
Imports BRAVATRO

Namespace Charting
Partial Module FrameNavigator

   ''' <summary>
   ''' Returns False for a non-positive id, for a procedure whose Status is still 0 when CurrModId()
   ''' is 6 or more (after a warning box), and for an id that NeedsPanel rejects; otherwise it
   ''' returns True. Ids 72, 137, 138, 144, 139 and 200 centre their own ChartFormFactory form. Any
   ''' other id builds a PanelFrm only on the first visit and centres the stored form on every later
   ''' visit.
   ''' </summary>
   Public Function ShowProcedure(ByRef ProcId As Integer) As Boolean

      Dim NewProcess As Boolean
      Dim FormPntr As PanelFrm
      Dim MBResp As MsgBoxResult

      ' Both exits, the early one for a bad id and the normal end, turn the wait cursor off again.
      Call HourglassOn()

      ShowProcedure = False
      If ProcId <= 0 Then
         Call HourglassOff()
         Exit Function
      End If
      ShowProcedure = True

      ' Because this uses And rather than AndAlso, Entries(ProcId) is read even when CurrModId()
      ' is below 6, so ProcId must always be a valid index into Entries.
      If CurrModId() >= 6 And ReportSettings.Entries(ProcId).Status = 0 Then
         ' The default cursor is put back before the message box, so the box does not appear under
         ' the wait cursor.
         Cursor.Current = Cursors.Default
         MBResp = MsgBox(StringTable2.GetText(509524), MsgBoxStyle.Exclamation, StringTable2.GetText(509744))
         ShowProcedure = False
      Else
         Select Case ProcId

            Case 72 ' Probability Calculations
               ReportSettings.Entries(ProcId).Status = 1
               Call AppHelpers.CenterForm(AppContext.ChartFormFactory.ProbCalcFrm)

            Case 137
               ReportSettings.Entries(ProcId).Status = 1
               Call AppHelpers.CenterForm(AppContext.ChartFormFactory.SigmaFrm)

            Case 138 ' Chi-Square Test for Independence
               ReportSettings.Entries(ProcId).Status = 1
               Call AppHelpers.CenterForm(AppContext.ChartFormFactory.ChiSquareFrm)

            Case 144 ' Odds Ratio
               ReportSettings.Entries(ProcId).Status = 1
               Call AppHelpers.CenterForm(AppContext.ChartFormFactory.OddsRatioFrm)

            Case 139 ' Survival Analysis
               ReportSettings.Entries(ProcId).Status = 1
               Call AppHelpers.CenterForm(AppContext.ChartFormFactory.SurviveFrm)

            Case 200 ' Macros
               ReportSettings.Entries(ProcId).Status = 1
               Call AppHelpers.CenterForm(AppContext.ChartFormFactory.MacroFrm)

            Case Else
               ' Status 0 marks a procedure whose panel has not been built yet. Once Status is 1,
               ' this block is skipped and only the stored form is centred.
               If ReportSettings.Entries(ProcId).Status = 0 Then
                  ' Haven't been here yet
                  NewProcess = NeedsPanel(ProcId)
                  If NewProcess Then
                     ReportSettings.Entries(ProcId).Status = 1
                     ReportSettings.MainPanelForms(ProcId) = New PanelFrm

                     ' DoEvents lets pending window messages run between the build steps.
                     ' HourglassOn is called again after each one, since handling messages can
                     ' bring back the default cursor.
                     Application.DoEvents()
                     Call HourglassOn()
                     FormPntr = ReportSettings.MainPanelForms(ProcId)
                     FormPntr.ProcIdNum = ProcId
                     Application.DoEvents()
                     Call HourglassOn()
                     FormPntr.Panel_Init()
                     Application.DoEvents()
                     Call HourglassOn()
                     ' This drops only the local reference. The form stays reachable through
                     ' MainPanelForms(ProcId).
                     FormPntr = Nothing
                  Else
                     ShowProcedure = False
                  End If
               End If
               ' This is skipped only when NeedsPanel said no. A panel built on an earlier call
               ' still has ShowProcedure True here and is centred again.
               If ShowProcedure Then Call AppHelpers.CenterForm(ReportSettings.MainPanelForms(ProcId))

         End Select
      End If

      Call HourglassOff()
   End Function

   ''' <summary>
   ''' Fills FirstArray from index 1 and returns the count, or returns 0 with ErrMsg set. WkStr is
   ''' read as a stepped range when either marker text (509825 or 509830) is present; otherwise it
   ''' is read as a list of words, each one a number. A non-negative ArraySize sorts the result, a
   ''' negative one keeps the typed order. FirstArray is reallocated, so the caller's array is
   ''' replaced.
   ''' </summary>
   Public Function ParseSequence(ByRef WkStr As String, ByRef ArrayMax As Double, ByRef ArrayMin As Double, ByRef FirstArray() As Double, _
                    ByRef ArraySize As Integer, ByRef NumSpcs As Integer, ByRef ErrMsg As String) As Integer

      Dim ElemCnt As Integer
      Dim Ptr1 As Integer
      Dim Ptr2 As Integer
      Dim L2 As Integer
      Dim StartPtr As Double
      Dim IncrPtr As Double
      Dim EndPtr As Double
      Dim Part1 As String
      Dim Part2 As String
      Dim Part3 As String
      Dim GtZero As Integer
      Dim OutStr() As String
      Dim CntrI As Integer
      Dim LoopCtr As Integer
      Dim Xvalue As Double
      Dim UpStr As String

      ' When |ArraySize| equals NumSpcs, WkStr is ignored and one value is returned: the midpoint
      ' of the limits. For example, 0 and 10 give 5. A midpoint above 1E+50 is replaced by
      ' ArrayMin + 10, so ArrayMin 2 with ArrayMax 1E+60 gives 12.
      If Math.Abs(ArraySize) = NumSpcs Then
         ElemCnt = 1
         ReDim FirstArray(ElemCnt)
         FirstArray(1) = (ArrayMin + ArrayMax) / 2
         If FirstArray(1) > 1.0E+50 Then FirstArray(1) = ArrayMin + 10.0#
         ParseSequence = ElemCnt
         Exit Function
      End If

      ' Upper-casing lets the marker search ignore case. ErrMsg and the result are reset, so every
      ' later GoTo LZ returns 0.
      UpStr = UCase(WkStr)
      ParseSequence = 0
      ErrMsg = ""
      Ptr1 = InStr(UpStr, StringTable2.GetText(509825))
      Ptr2 = InStr(UpStr, StringTable2.GetText(509830))

      ' Both markers are needed. The part before the marker found at Ptr2 is the start, the part
      ' between the markers is the end, and the part after the marker at Ptr1 is the step. Two
      ' characters are skipped at each marker. For a 10-character text with Ptr2 = 3 and Ptr1 = 7,
      ' the parts are characters 1-2, 5-6 and 9-10.
      If Ptr1 + Ptr2 > 0 Then
         If Ptr1 = 0 Or Ptr2 = 0 Then
            ErrMsg = UpStr + StringTable2.GetText(509835)
            GoTo LZ
         End If
         L2 = Len(UpStr)
         If Ptr2 > 1 Then
            Part1 = Left(UpStr, Ptr2 - 1)
         Else
            Part1 = ""
         End If
         ' If the Ptr1 marker does not come at least two characters after the Ptr2 marker, Part2
         ' stays empty and the check below rejects the text.
         If Ptr1 > Ptr2 + 2 Then
            Part2 = Mid(UpStr, Ptr2 + 2, Ptr1 - Ptr2 - 2)
         Else
            Part2 = ""
         End If
         If L2 > Ptr1 + 1 Then
            Part3 = Right(UpStr, L2 - Ptr1 - 1)
         Else
            Part3 = ""
         End If
         ' All three parts must be present. A step for which ParseIntegerPart returns 0 is
         ' rejected before any number is read.
         If Part1 = "" Or Part2 = "" Or Part3 = "" Or MathHelper.ParseIntegerPart(Part3) = 0# Then
            ErrMsg = StringTable2.GetText(509918) + UpStr
            GoTo LZ
         End If
         Call MathHelper.ReadNumberAndStatus(Part1, StartPtr, GtZero)
         Call MathHelper.ReadNumberAndStatus(Part2, EndPtr, GtZero)
         ' A start equal to the end is rejected before the step is even read.
         If EndPtr = StartPtr Then
            ErrMsg = StringTable2.GetText(509983) + UpStr
            GoTo LZ
         End If
         Call MathHelper.ReadNumberAndStatus(Part3, IncrPtr, GtZero)
         ' Start and end may be typed in either order, and the sign of the step is dropped, so the
         ' walk below always runs upward.
         If StartPtr > EndPtr Then
            Call MathHelper.Swap2Doubles(StartPtr, EndPtr)
         End If
         IncrPtr = Math.Abs(IncrPtr)
         ' This counts additions until Xvalue reaches or passes EndPtr, capped at 1000 passes. For
         ' start 1, end 2 and step 0.25, the walk stops at 2.0 with CntrI 5. For step 0.3, it
         ' stops at 2.2, also with CntrI 5.
         LoopCtr = 1000
         Xvalue = StartPtr - IncrPtr
         CntrI = 0
Lp4:
         Xvalue = Xvalue + IncrPtr
         CntrI = CntrI + 1
         If CntrI >= LoopCtr Or Xvalue >= EndPtr Then GoTo Lp5
         GoTo Lp4
Lp5:
         ' Reaching the 1000th pass is reported as an error, even when that pass landed exactly on
         ' the end.
         If CntrI = LoopCtr Then
            ErrMsg = StringTable2.GetText(510026) + UpStr
            GoTo LZ
         End If
         ' The end value is kept only when the walk hit it within 1E-15; an overshoot is dropped.
         ' Step 0.25 therefore gives 1, 1.25, 1.5, 1.75 and 2 (5 values), while step 0.3 gives 1,
         ' 1.3, 1.6 and 1.9 (4 values).
         If Math.Abs(Xvalue - EndPtr) > 0.000000000000001 Then ElemCnt = CntrI - 1 Else ElemCnt = CntrI
         ' The values are regenerated by the same repeated addition as the counting loop, so they
         ' carry the same rounding that decided the count.
         Xvalue = StartPtr - IncrPtr
         ReDim FirstArray(ElemCnt)
         For CntrI = 1 To ElemCnt
            Xvalue = Xvalue + IncrPtr
            FirstArray(CntrI) = Xvalue
         Next CntrI
      Else
         ReDim OutStr(0)
         ' SplitWords fills OutStr from index 1, which matches the 1-based loop below.
         ElemCnt = LineParser.SplitWords(UpStr, OutStr)
         If ElemCnt < 1 Then
            ErrMsg = StringTable2.GetText(510085)
            GoTo LZ
         End If
         ReDim FirstArray(ElemCnt)
         For CntrI = 1 To ElemCnt
            Call MathHelper.ReadNumberAndStatus(OutStr(CntrI), FirstArray(CntrI), GtZero)
            ' A GtZero of 1 from ReadNumberAndStatus rejects the word. The function returns 0 with
            ' ErrMsg naming the word and the whole text, and the range check is skipped.
            If GtZero = 1 Then
               ErrMsg = StringTable2.GetText(510162) + OutStr(CntrI) + StringTable2.GetText(510189) + UpStr
               Exit Function
            End If
         Next CntrI
      End If

      ' Every value must lie within ArrayMin..ArrayMax, both ends included. The first value
      ' outside that range fails the whole call, even after FirstArray was filled.
      For CntrI = 1 To ElemCnt
         If Math.Abs(ArraySize) <> NumSpcs Then
            If FirstArray(CntrI) < ArrayMin Or _
               FirstArray(CntrI) > ArrayMax Then
               ErrMsg = StringTable2.GetText(510198) + CStr(FirstArray(CntrI)) + StringTable2.GetText(510217)
               GoTo LZ
            End If
         End If
      Next CntrI

      ' Range values are already ascending. Sorting matters only for typed lists, and only when
      ' ArraySize is non-negative.
      If ElemCnt > 1 And ArraySize >= 0 Then
         Call RankUtilities.SortValues2(ElemCnt, FirstArray)
      End If
      ParseSequence = ElemCnt
' Every error path arrives here with the result still 0 and ErrMsg set.
LZ:
   End Function

   ''' <summary>
   ''' Reads a text property (named by entry 45174) of the PrnPanel control named by entry 510252,
   ''' cut to CountSSFields characters. Each character outside ASCII digits, letters and underscore
   ''' is reported and passed to ReplaceStr, and the result is written back to the same property.
   ''' </summary>
   Public Sub ShowInvalidCharacters(ByRef PrnPanel As PanelFrm)
      Dim IChar As Integer
      Dim invalidChar As String
      Dim Asci As Integer
      Dim NumChars As Integer
      Dim ProcName As String
      ' CntSS can never pass CountSSFields, because ProcName was cut to that length first. That
      ' keeps every index up to CntSS inside Asci1.
      Dim Asci1(ReportSettings.CountSSFields) As Object
      Dim CntSS As Integer

      CntSS = 0
      ProcName = Left(CStr(CallByName(PrnPanel.Controls(StringTable2.GetText(510252)), StringTable2.GetText(45174), CallType.Get)), ReportSettings.CountSSFields)
      NumChars = Len(ProcName)

      For IChar = 1 To NumChars
         Asci = Asc(Mid(ProcName, IChar, 1))
         Select Case Asci
            ' These are the ASCII codes for 0-9, A-Z, underscore and a-z. Characters in these
            ' ranges are accepted and not recorded.
            Case 48 To 57, 65 To 90, 95, 97 To 122
            Case Else
               CntSS = CntSS + 1
               Asci1(CntSS) = Asci
         End Select
      Next IChar
      ' Each occurrence gets its own message, so a character that appears three times is reported
      ' three times.
      For IChar = 1 To CntSS
         invalidChar = Chr(CInt(Asci1(IChar)))
         Cursor.Current = Cursors.Default
         MsgBox(StringTable2.GetText(510277) + invalidChar + StringTable2.GetText(510314))
         Call FormatHelpers.ReplaceStr(ProcName, invalidChar)
      Next IChar

      ' The text is written back even when no character was found, so a name longer than
      ' CountSSFields comes back shortened.
      Call CallByName(PrnPanel.Controls(StringTable2.GetText(510252)), StringTable2.GetText(45174), CallType.Let, ProcName)
   End Sub

   ''' <summary>
   ''' Returns False for the six ids that ShowProcedure opens with their own forms, for ids outside
   ''' 1..NumPanelForms, and for entries whose Icon is empty. The id list must stay in step with the
   ''' Select Case in ShowProcedure.
   ''' </summary>
   Public Function NeedsPanel(ByVal ProcCode As Integer) As Boolean

      ' Procedures with their own forms
      Select Case ProcCode
         Case 72, 137, 138, 144, 139, 200
            NeedsPanel = False
            Exit Function
      End Select

      If ProcCode > 0 And ProcCode <= ReportSettings.NumPanelForms Then
         If ReportSettings.Entries(ProcCode).Icon <> "" Then
            NeedsPanel = True
         Else
            NeedsPanel = False
         End If
      Else
         NeedsPanel = False
      End If

   End Function


   ''' <summary>
   ''' Copies the name into ProcFile and resets both numbers to 0. When the last five characters
   ''' begin with the marker text 510333, the name is shortened by five characters and the rest of
   ''' the suffix is read as a number. After ReplaceStr, a suffix of 105 gives FileSubNum 5 and
   ''' AddContextNum 0, and 213 gives FileSubNum 13 and AddContextNum -1. In both cases FilePrefix
   ''' on the title is set to the number.
   ''' </summary>
   Public Sub ParseVersionSuffix(ByRef ProcFileTitle As PlotData.VariableInfo, _
                                ByRef ProcFile As PlotData.LabelInfo)

      Dim TempStr As String
      Dim Col1 As String
      Dim FilePref2 As Integer


      TempStr = ProcFileTitle.ProcFileName
      ProcFile.ProcFileName = TempStr

      ProcFile.AddContextNum = 0
      ProcFile.FileSubNum = 0
      If Len(TempStr) > 0 Then
         ' The marker may occur anywhere, but only one at the start of the five-character suffix
         ' changes anything.
         If InStr(TempStr, StringTable2.GetText(510333)) <> 0 Then
            Col1 = Right(TempStr, 5)
            If Left(Col1, 2) = StringTable2.GetText(510333) Then
               Call FormatHelpers.ReplaceStr(Col1, StringTable2.GetText(180016))
               ProcFile.ProcFileName = Left(TempStr, Len(TempStr) - 5)
               ' A numeric suffix outside 100-120 and 200-220 still shortens the name, but both
               ' numbers stay 0 and FilePrefix is left unchanged.
               If IsNumeric(Col1) Then
                  FilePref2 = CInt(MathHelper.ParseIntegerPart(Col1))
                  Select Case FilePref2
                     Case 100 To 120
                        ProcFile.FileSubNum = FilePref2 - 100
                        ProcFileTitle.FilePrefix = FilePref2
                        ProcFile.AddContextNum = 0
                     Case 200 To 220
                        ProcFile.FileSubNum = FilePref2 - 200
                        ProcFileTitle.FilePrefix = FilePref2
                        ProcFile.AddContextNum = -1
                  End Select
               End If
            End If
         End If
      End If

   End Sub

   ''' <summary>
   ''' Every BuildKeyType function writes ProcId, a fixed number written as digits (79 here),
   ''' AnParent, BeenHereOnce and GpOrSample, each joined by text 76844, and then appends fixed
   ''' texts. For ProcId 12, AnParent 3, BeenHereOnce 1 and GpOrSample 0, the key starts "12", sep,
   ''' "79", sep, "3", sep, "1", sep, "0". Here the plot kind's number comes last.
   ''' </summary>
   Public Function BuildKeyTypeO(ByVal ProcId As Integer, ByVal AnParent As Integer, _
                           ByVal BeenHereOnce As Integer, ByVal GpOrSample As Integer, ByVal PlotType As KMPlotHelpers.PlotKind) As String

      Dim WkStr As String

      WkStr = ProcId.ToString
      WkStr = WkStr + StringTable2.GetText(76844) + CStr(79)
      WkStr = WkStr + StringTable2.GetText(76844) + AnParent.ToString
      WkStr = WkStr + StringTable2.GetText(76844) + BeenHereOnce.ToString
      WkStr = WkStr + StringTable2.GetText(76844) + GpOrSample.ToString
      WkStr = WkStr + StringTable2.GetText(510338)
      WkStr = WkStr + StringTable2.GetText(510338)
      WkStr = WkStr + StringTable2.GetText(510347)
      WkStr = WkStr + StringTable2.GetText(510358)
      WkStr = WkStr + StringTable2.GetText(76844) + CStr(PlotType)
      BuildKeyTypeO = WkStr

   End Function

   ''' <summary>
   ''' Writes the same fields with the fixed number 61 and adds no trailing value.
   ''' </summary>
   Public Function BuildKeyTypeEquals(ByRef ProcId As Integer, ByVal AnParent As Integer, _
                    ByVal BeenHereOnce As Integer, ByVal GpOrSample As Integer) As String

      Dim WkStr As String

      WkStr = ProcId.ToString
      WkStr = WkStr + StringTable2.GetText(76844) + CStr(61)
      WkStr = WkStr + StringTable2.GetText(76844) + AnParent.ToString
      WkStr = WkStr + StringTable2.GetText(76844) + BeenHereOnce.ToString
      WkStr = WkStr + StringTable2.GetText(76844) + GpOrSample.ToString

      WkStr = WkStr + StringTable2.GetText(510338)
      WkStr = WkStr + StringTable2.GetText(510338)
      WkStr = WkStr + StringTable2.GetText(510347)
      WkStr = WkStr + StringTable2.GetText(510358)

      BuildKeyTypeEquals = WkStr

   End Function

   ''' <summary>
   ''' Appends ExtraNum even when it keeps its default, so every key from this function ends with a
   ''' separator and a number.
   ''' </summary>
   Public Function BuildKeyTypeSlash(ByRef ProcId As Integer, ByVal AnParent As Integer, _
                    ByVal BeenHereOnce As Integer, ByVal GpOrSample As Integer, _
                    Optional ByVal ExtraNum As Integer = 0) As String

      Dim WkStr As String

      WkStr = ProcId.ToString
      WkStr = WkStr + StringTable2.GetText(76844) + CStr(47)
      WkStr = WkStr + StringTable2.GetText(76844) + AnParent.ToString
      WkStr = WkStr + StringTable2.GetText(76844) + BeenHereOnce.ToString
      WkStr = WkStr + StringTable2.GetText(76844) + GpOrSample.ToString

      WkStr = WkStr + StringTable2.GetText(510338)
      WkStr = WkStr + StringTable2.GetText(510338)
      WkStr = WkStr + StringTable2.GetText(510347)
      WkStr = WkStr + StringTable2.GetText(510358)
      WkStr = WkStr + StringTable2.GetText(76844) + ExtraNum.ToString

      BuildKeyTypeSlash = WkStr

   End Function

   ''' <summary>
   ''' Ends with text 510381 where most other builders use 510358. It differs from BuildKeyTypeP
   ''' only in its fixed number (83 against 80).
   ''' </summary>
   Public Function BuildKeyTypeS(ByRef ProcId As Integer, ByVal AnParent As Integer, _
                    ByVal BeenHereOnce As Integer, ByVal GpOrSample As Integer) As String

      Dim WkStr As String

      WkStr = ProcId.ToString
      WkStr = WkStr + StringTable2.GetText(76844) + CStr(83)
      WkStr = WkStr + StringTable2.GetText(76844) + AnParent.ToString
      WkStr = WkStr + StringTable2.GetText(76844) + BeenHereOnce.ToString
      WkStr = WkStr + StringTable2.GetText(76844) + GpOrSample.ToString

      WkStr = WkStr + StringTable2.GetText(510338)
      WkStr = WkStr + StringTable2.GetText(510338)
      WkStr = WkStr + StringTable2.GetText(510347)
      WkStr = WkStr + StringTable2.GetText(510381)
      BuildKeyTypeS = WkStr

   End Function

   Public Function BuildKeyTypeP(ByRef ProcId As Integer, ByVal AnParent As Integer, _
                    ByVal BeenHereOnce As Integer, ByVal GpOrSample As Integer) As String

      Dim WkStr As String

      WkStr = ProcId.ToString
      WkStr = WkStr + StringTable2.GetText(76844) + CStr(80)
      WkStr = WkStr + StringTable2.GetText(76844) + AnParent.ToString
      WkStr = WkStr + StringTable2.GetText(76844) + BeenHereOnce.ToString
      WkStr = WkStr + StringTable2.GetText(76844) + GpOrSample.ToString

      WkStr = WkStr + StringTable2.GetText(510338)
      WkStr = WkStr + StringTable2.GetText(510338)
      WkStr = WkStr + StringTable2.GetText(510347)
      WkStr = WkStr + StringTable2.GetText(510381)
      BuildKeyTypeP = WkStr

   End Function

   ''' <summary>
   ''' Same layout as BuildKeyTypeSlash, with 84 as the fixed number and gVar2To8 as the last field.
   ''' </summary>
   Public Function BuildKeyTypeT(ByRef ProcId As Integer, ByVal AnParent As Integer, _
                    ByVal BeenHereOnce As Integer, ByVal GpOrSample As Integer, ByVal gVar2To8 As Integer) As String

      Dim WkStr As String

      WkStr = ProcId.ToString
      WkStr = WkStr + StringTable2.GetText(76844) + CStr(84)
      WkStr = WkStr + StringTable2.GetText(76844) + AnParent.ToString
      WkStr = WkStr + StringTable2.GetText(76844) + BeenHereOnce.ToString
      WkStr = WkStr + StringTable2.GetText(76844) + GpOrSample.ToString

      WkStr = WkStr + StringTable2.GetText(510338)
      WkStr = WkStr + StringTable2.GetText(510338)
      WkStr = WkStr + StringTable2.GetText(510347)
      WkStr = WkStr + StringTable2.GetText(510358)
      WkStr = WkStr + StringTable2.GetText(76844) + gVar2To8.ToString
      BuildKeyTypeT = WkStr

   End Function

   Public Function BuildKeyTypeCaret(ByRef ProcId As Integer, ByVal AnParent As Integer, _
                    ByVal BeenHereOnce As Integer, ByVal GpOrSample As Integer, _
                    Optional ByVal HypoValNum As Integer = 0, Optional ByVal ItmAnSMean As Integer = 0, _
                    Optional ByVal NumValues As Integer = 0) As String

      Dim WkStr As String

      WkStr = ProcId.ToString
      WkStr = WkStr + StringTable2.GetText(76844) + CStr(94)
      WkStr = WkStr + StringTable2.GetText(76844) + AnParent.ToString
      WkStr = WkStr + StringTable2.GetText(76844) + BeenHereOnce.ToString
      WkStr = WkStr + StringTable2.GetText(76844) + GpOrSample.ToString
      WkStr = WkStr + StringTable2.GetText(510338)
      WkStr = WkStr + StringTable2.GetText(510338)
      ' A NumValues of 0 keeps the usual fixed text 510347. Any other value puts a separator and
      ' that number in its place, before HypoValNum and ItmAnSMean are always appended.
      If NumValues = 0 Then
         WkStr = WkStr + StringTable2.GetText(510347)
      Else
         WkStr = WkStr + StringTable2.GetText(76844) + NumValues.ToString
      End If
      WkStr = WkStr + StringTable2.GetText(510358)
      WkStr = WkStr + StringTable2.GetText(76844) + HypoValNum.ToString
      WkStr = WkStr + StringTable2.GetText(76844) + ItmAnSMean.ToString
      BuildKeyTypeCaret = WkStr

   End Function

   ''' <summary>
   ''' Appends both optional numbers, so omitting them still adds two "0" fields.
   ''' </summary>
   Public Function BuildKeyTypeLess(ByRef ProcId As Integer, ByVal AnParent As Integer, _
                           ByVal BeenHereOnce As Integer, ByVal GpOrSample As Integer, _
                           Optional ByVal FirstNum As Integer = 0, Optional ByVal SecondNum As Integer = 0) As String

      Dim WkStr As String

      WkStr = ProcId.ToString
      WkStr = WkStr + StringTable2.GetText(76844) + CStr(60)
      WkStr = WkStr + StringTable2.GetText(76844) + AnParent.ToString
      WkStr = WkStr + StringTable2.GetText(76844) + BeenHereOnce.ToString
      WkStr = WkStr + StringTable2.GetText(76844) + GpOrSample.ToString
      WkStr = WkStr + StringTable2.GetText(510338)
      WkStr = WkStr + StringTable2.GetText(510338)
      WkStr = WkStr + StringTable2.GetText(510347)
      WkStr = WkStr + StringTable2.GetText(510358)
      WkStr = WkStr + StringTable2.GetText(76844) + FirstNum.ToString
      WkStr = WkStr + StringTable2.GetText(76844) + SecondNum.ToString

      BuildKeyTypeLess = WkStr

   End Function

   ''' <summary>
   ''' This is the only builder that adds text 510406 after 510381, before SigAlpha.
   ''' </summary>
   Public Function BuildKeyTypeN(ByRef ProcId As Integer, ByVal AnParent As Integer, _
                    ByVal BeenHereOnce As Integer, ByVal GpOrSample As Integer, _
                    ByVal SigAlpha As Integer) As String

      Dim WkStr As String

      WkStr = ProcId.ToString
      WkStr = WkStr + StringTable2.GetText(76844) + CStr(78)
      WkStr = WkStr + StringTable2.GetText(76844) + AnParent.ToString
      WkStr = WkStr + StringTable2.GetText(76844) + BeenHereOnce.ToString
      WkStr = WkStr + StringTable2.GetText(76844) + GpOrSample.ToString
      WkStr = WkStr + StringTable2.GetText(510338)
      WkStr = WkStr + StringTable2.GetText(510338)
      WkStr = WkStr + StringTable2.GetText(510347)
      WkStr = WkStr + StringTable2.GetText(510381)
      WkStr = WkStr + StringTable2.GetText(510406)
      WkStr = WkStr + StringTable2.GetText(76844) + SigAlpha.ToString
      BuildKeyTypeN = WkStr

   End Function

   ''' <summary>
   ''' Uses the fixed number 2, texts 510413 and 510420 in place of the shared ones, and ends with a
   ''' bare separator after ShtNumber.
   ''' </summary>
   Public Function BuildKeyTypeChar2(ByRef ProcId As Integer, ByVal AnParent As Integer, _
                    ByVal BeenHereOnce As Integer, ByVal GpOrSample As Integer, _
                    ByVal ShtNumber As Integer) As String

      Dim WkStr As String

      WkStr = ProcId.ToString
      WkStr = WkStr + StringTable2.GetText(76844) + CStr(2)
      WkStr = WkStr + StringTable2.GetText(76844) + AnParent.ToString
      WkStr = WkStr + StringTable2.GetText(76844) + BeenHereOnce.ToString
      WkStr = WkStr + StringTable2.GetText(76844) + GpOrSample.ToString
      WkStr = WkStr + StringTable2.GetText(510413)
      WkStr = WkStr + StringTable2.GetText(510413)
      WkStr = WkStr + StringTable2.GetText(510420)
      WkStr = WkStr + StringTable2.GetText(76844) + ShtNumber.ToString
      WkStr = WkStr + StringTable2.GetText(76844)

      BuildKeyTypeChar2 = WkStr

   End Function

   ''' <summary>
   ''' Sets State to 0 when there are no items or EntryKind is not 0, 1 or 2. Otherwise the value in
   ''' Values(0) gives 2 or 1. For kind 2, "3" gives 2, while "0", "abc" or a blank give 1, since
   ''' Val reads 0 from them.
   ''' </summary>
   Public Sub UpdateEntryState(ByRef Entry As PlotData.VariableInfo)

      If Entry.ItemCount > 0 Then
         Select Case Entry.EntryKind
            Case 0
               If UCase(Trim(CStr(Entry.Values(0)))) = StringTable2.GetText(510431) Then
                  Entry.State = 2
               Else
                  Entry.State = 1
               End If
            Case 1
               If Len(Trim(CStr(Entry.Values(0)))) > 0 Then
                  Entry.State = 2
               Else
                  Entry.State = 1
               End If
            Case 2
               If Len(Trim(CStr(Entry.Values(0)))) > 0 Then
                  If Val(Entry.Values(0)) <> 0 Then
                     Entry.State = 2
                  Else
                     Entry.State = 1
                  End If
               Else
                  Entry.State = 1
               End If
            Case Else
               Entry.State = 0
         End Select
      Else
         Entry.State = 0
      End If

   End Sub

   ''' <summary>
   ''' Text 413408 can split TextLine into a list of link ids and a body. The body is split on text
   ''' 37146 into items, each a list of row numbers. Every item becomes a column holding one cell
   ''' per distinct number across all items: Flag 1 means absent from the item, 0 means listed and
   ''' -1 means listed negated. For items "3 -5" and "5 7", if RankUniqueValues yields 3, 5, 7, item
   ''' 1 has flags 0, -1, 1 and item 2 has flags 1, 0, 0.
   ''' </summary>
   Public Sub LoadEntries(ByRef TextLine As String, ByRef Index As Integer, ByRef VarList() As PlotData.VariableInfo)

      Dim Items() As String
      Dim Parts() As String
      Dim I As Integer
      Dim RefIndex As Short
      Dim J As Integer
      Dim Pos As Integer
      Dim PartCnt As Integer
      Dim ValCnt As Integer
      Dim SectionCnt As Integer
      Dim UniqueCnt As Integer
      Dim Body As String
      Dim Sections() As String
      Dim UniqueVals() As Double
      ' The words in all items together must not exceed 5000, the fixed upper bound of this
      ' buffer.
      Dim AllVals(5000) As Double
      Dim Value As Double
      Dim LinkCnt As Integer
      Dim LinkItems() As String
      Dim NumLinks As Integer
      Dim K As Integer

      SectionCnt = LineParser.GetColumnCount(TextLine, StringTable2.GetText(413408), Sections)
      If SectionCnt = 2 Then
         Body = Trim(Sections(2))
         LinkCnt = LineParser.SplitWords(Trim(Sections(1)), LinkItems)
         If LinkCnt >= 1 Then
            VarList(Index).HasLinks = True
            ReDim VarList(Index).LinkIds(LinkCnt)
            NumLinks = 0
            For K = 1 To LinkCnt
               ' Non-numeric words are skipped, and negative ids are stored as positive. LinkIds
               ' is then shrunk to the count kept, with slot 0 unused.
               If IsNumeric(LinkItems(K)) Then
                  NumLinks = NumLinks + 1
                  VarList(Index).LinkIds(NumLinks) = CInt(Math.Abs(Val(LinkItems(K))))
               End If
            Next K
            VarList(Index).LinkCount = NumLinks
            ReDim Preserve VarList(Index).LinkIds(VarList(Index).LinkCount)
         End If
      Else
         Body = Trim(TextLine)
      End If

      ' An empty body leaves Columns and References untouched. ItemCount 0 makes UpdateEntryState
      ' give State 0.
      If Len(Body) = 0 Then
         VarList(Index).ItemCount = 0
         Exit Sub
      End If

      VarList(Index).ItemCount = LineParser.GetColumnCount(Body, StringTable2.GetText(37146), Items)
      ' Columns is sized before the kind item is dropped, so it keeps one spare slot when a kind
      ' is present.
      ReDim VarList(Index).Columns(VarList(Index).ItemCount)

      If VarList(Index).ItemCount > 0 Then
         ' A leading text 171788 marks the first item as EntryKind rather than a row list. That
         ' item is removed, and the remaining items shift down by one through Parts.
         If Left(Body, 1) = StringTable2.GetText(171788) Then
            Call FormatHelpers.ReplaceStr(Items(1), StringTable2.GetText(171788))
            Call FormatHelpers.ReplaceStr(Items(1), StringTable2.GetText(171785))
            VarList(Index).EntryKind = CInt(Val(Items(1)))
            VarList(Index).ItemCount = VarList(Index).ItemCount - 1
            ReDim Parts(VarList(Index).ItemCount)
            For I = 1 To VarList(Index).ItemCount
               Parts(I) = Items(I + 1)
            Next I
            ReDim Items(VarList(Index).ItemCount)
            For I = 1 To VarList(Index).ItemCount
               Items(I) = Parts(I)
            Next I
         Else
            VarList(Index).EntryKind = 0
         End If
      End If

      ValCnt = 0
      For I = 1 To VarList(Index).ItemCount
         ' The absolute values are collected so that a row listed negated in one item and plainly
         ' in another counts once.
         PartCnt = LineParser.SplitWords(Items(I), Parts)
         For J = 1 To PartCnt
            ValCnt = ValCnt + 1
            Pos = CInt(Math.Abs(Val(Parts(J))))
            AllVals(ValCnt) = Pos
         Next J
      Next I
      ReDim Preserve AllVals(ValCnt)
      Call AppHelpers.RankUniqueValues(ValCnt, AllVals, UniqueCnt, UniqueVals)

      For I = 1 To VarList(Index).ItemCount
         With VarList(Index).Columns(I)
            PartCnt = LineParser.SplitWords(Items(I), Parts)
            ' Every column gets all distinct numbers. That way, selecting one item also hides the
            ' rows named only by other items.
            .CellCount = UniqueCnt
            ReDim .Cells(UniqueCnt)
            For J = 1 To UniqueCnt
               .Cells(J).Index = CShort(UniqueVals(J))
               .Cells(J).Flag = 1
            Next J
            For J = 1 To PartCnt
               Value = Val(Parts(J))
               If Value < 0 Then
                  Value = -Value
                  Pos = StatisticsFunctions.FindRightInterval(UniqueCnt, UniqueVals, Value)
                  .Cells(Pos).Flag = -1
               Else
                  Pos = StatisticsFunctions.FindRightInterval(UniqueCnt, UniqueVals, Value)
                  .Cells(Pos).Flag = 0
               End If
            Next J
         End With
      Next I

      ' Only the first column is walked, because every column holds the same row numbers. Each
      ' named row gets a back-reference to Index, and its References list grows one slot at a
      ' time. Loading the same Index twice adds its references again.
      For I = 1 To 1
         For J = 1 To VarList(Index).Columns(I).CellCount
            RefIndex = VarList(Index).Columns(I).Cells(J).Index
            ' Row numbers are stored as Short and used directly as indexes into VarList, so each
            ' one must be a valid VarList index.
            With VarList(RefIndex)
               If .RefCount >= .RefCapacity Then
                  .RefCapacity = .RefCapacity + 1
                  ReDim Preserve .References(.RefCapacity)
               End If
               .RefCount = .RefCount + 1
               Pos = .RefCount
               .References(Pos).Index = CShort(Index)
            End With
         Next J
      Next I

   End Sub

   ''' <summary>
   ''' Action decides how State is taken from Values(0). Actions 0, 3 and 16 treat it as a
   ''' zero-based item choice, so 0 selects item 1. Actions 2, 20 and 5 give 2 for a non-blank value
   ''' that IsDefaultValue does not accept, and actions 4 and 19 give 2 for any non-blank value; 1
   ''' otherwise. Action 1 defers to UpdateEntryState, and 18 keeps the current State.
   ''' </summary>
   Public Sub DispatchEntryAction(ByRef Action As Integer, ByRef Index As Short, ByRef VarList() As PlotData.VariableInfo, ByRef Panel As PanelFrm)

      Select Case Action
         Case 0
            ' For action 0, State is set even when there are no items. The refresh is guarded, so
            ' a choice past ItemCount leaves the rows unchanged.
            VarList(Index).State = CInt(VarList(Index).Values(0) + 1)
            If VarList(Index).ItemCount > 0 Then
               If VarList(Index).State <= VarList(Index).ItemCount Then
                  Call RefreshEntryPanel(Index, VarList, Panel)
               End If
            End If
         Case 1
            If VarList(Index).ItemCount > 0 Then
               Call UpdateEntryState(VarList(Index))
               If VarList(Index).State > 0 Then
                  Call RefreshEntryPanel(Index, VarList, Panel)
               End If
            End If
         Case 3
            If VarList(Index).ItemCount > 0 Then
               VarList(Index).State = CInt(VarList(Index).Values(0) + 1)
               Call RefreshEntryPanel(Index, VarList, Panel)
            End If
         Case 16
            If VarList(Index).ItemCount > 0 Then
               VarList(Index).State = CInt(VarList(Index).Values(0) + 1)
               Call RefreshEntryPanel(Index, VarList, Panel)
            End If
         Case 2
            If VarList(Index).ItemCount > 0 Then
               If Len(Trim(CStr(VarList(Index).Values(0)))) > 0 And Not ButtonFactory.IsDefaultValue(CStr(VarList(Index).Values(0))) Then
                  VarList(Index).State = 2
               Else
                  VarList(Index).State = 1
               End If
               If VarList(Index).State > 0 Then
                  Call RefreshEntryPanel(Index, VarList, Panel)
               End If
            End If
         Case 20
            If VarList(Index).ItemCount > 0 Then
               If Len(Trim(CStr(VarList(Index).Values(0)))) > 0 And Not ButtonFactory.IsDefaultValue(CStr(VarList(Index).Values(0))) Then
                  VarList(Index).State = 2
               Else
                  VarList(Index).State = 1
               End If
               If VarList(Index).State > 0 Then
                  Call RefreshEntryPanel(Index, VarList, Panel)
               End If
            End If
         Case 5
            If VarList(Index).ItemCount > 0 Then
               If Len(Trim(CStr(VarList(Index).Values(0)))) > 0 And Not ButtonFactory.IsDefaultValue(CStr(VarList(Index).Values(0))) Then
                  VarList(Index).State = 2
               Else
                  VarList(Index).State = 1
               End If
               If VarList(Index).State > 0 Then
                  Call RefreshEntryPanel(Index, VarList, Panel)
               End If
            End If
         Case 4
            If VarList(Index).ItemCount > 0 Then
               If Len(Trim(CStr(VarList(Index).Values(0)))) > 0 Then
                  VarList(Index).State = 2
               Else
                  VarList(Index).State = 1
               End If
               If VarList(Index).State > 0 Then
                  Call RefreshEntryPanel(Index, VarList, Panel)
               End If
            End If
         Case 19
            If VarList(Index).ItemCount > 0 Then
               If Len(Trim(CStr(VarList(Index).Values(0)))) > 0 Then
                  VarList(Index).State = 2
               Else
                  VarList(Index).State = 1
               End If
               If VarList(Index).State > 0 Then
                  Call RefreshEntryPanel(Index, VarList, Panel)
               End If
            End If
         Case 18
            If VarList(Index).ItemCount > 0 AndAlso VarList(Index).State > 0 Then
               Call RefreshEntryPanel(Index, VarList, Panel)
            End If
      End Select

      ' Runs for every Action value, matched or not, but only once Panel reports IsInitialized.
      If Panel.IsInitialized Then
         Panel.ArrangeTabLayout()
      End If

   End Sub

   ''' <summary>
   ''' Shows the rows that the entry's current item lists (State picks the item, see LoadEntries):
   ''' a row whose number the item holds is shown, greyed out when the number is negated, and a
   ''' row the item does not hold is hidden and left out of the tab layout (fieldRow -1).
   ''' </summary>
   Private Sub RefreshEntryPanel(ByRef Index As Short, ByRef VarList() As PlotData.VariableInfo, ByRef Panel As PanelFrm)
      Dim J As Integer
      Dim Row As Integer
      ' A State outside 1..ItemCount does nothing, so State 0 leaves every row as it was.
      If VarList(Index).State < 1 Or VarList(Index).State > VarList(Index).ItemCount Then Exit Sub
      With VarList(Index).Columns(VarList(Index).State)
         For J = 1 To .CellCount
            Row = .Cells(J).Index
            VarList(Row).fieldRow = If(.Cells(J).Flag = 1, -1, 0)
            ' Rows named by the column but with no control in any of the arrays still get their
            ' fieldRow set.
            For Each Ctrl As Control In RowControls(Row, Panel)
               Ctrl.Visible = .Cells(J).Flag <> 1
               Ctrl.Enabled = .Cells(J).Flag = 0
            Next
         Next J
      End With
   End Sub

   ''' <summary>The controls the panel made for one row (those of its control arrays that hold one).</summary>
   Private Function RowControls(ByVal Row As Integer, ByVal Panel As PanelFrm) As List(Of Control)
      Dim Found As New List(Of Control)
      For Each Arr As Array In New Array() {Panel.Textbox1, Panel.Combobox1, Panel.Checkbox1, Panel.RadioButton1, Panel.Label1, Panel.Listbox1, Panel.CheckedListbox1, Panel.Picturebox1, Panel.SpreadsheetPanel, Panel.DateTime1, Panel.Button1, Panel.Button2, Panel.Button3, Panel.Button4}
         ' Arrays that are missing, shorter than Row, or empty at Row are skipped. One row can
         ' therefore yield several controls, one from each array that holds it.
         If Arr IsNot Nothing AndAlso Row <= Arr.GetUpperBound(0) AndAlso Arr.GetValue(Row) IsNot Nothing Then Found.Add(CType(Arr.GetValue(Row), Control))
      Next
      Return Found
   End Function

   ''' <summary>Shows the wait cursor while a procedure window is made.</summary>
   Public Sub HourglassOn()
      Cursor.Current = Cursors.WaitCursor
   End Sub

   ''' <summary>
   ''' Restores the default cursor. ShowProcedure calls this on both of its return paths.
   ''' </summary>
   Public Sub HourglassOff()
      Cursor.Current = Cursors.Default
   End Sub

   ''' <summary>
   ''' Reads the row field of a record: its row and group numbers, the first two numbers the
   ''' field holds (a missing one gives 0).
   ''' </summary>
   Public Sub Strip_RowWords(ByVal text As String, ByRef row As Integer, ByRef group As Integer)
      ButtonFactory.OptionPairTV2(text, row, group)
   End Sub
End Module
End Namespace
