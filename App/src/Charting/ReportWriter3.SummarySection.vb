' Writes one summary section of a chart report. A title text is chosen by statistic type, and an
' explanation line is chosen by result group and statistic type, with the matching statistic from
' input formatted into it. Only the first call for a group writes anything. That call sets tab
' stops, prints the report, writes the label and explanation, and then writes three header rows.
' The per-group flags kept in input carry this state between calls, so related calls must pass the
' same AnalysisInput.
Namespace Charting

Partial Module ReportWriter3

  ''' <summary>
  ''' Writes one summary section for result group resultGroup (0 to 2) and statistic type statisticType.
  ''' The header table for a group is laid out only once, on that group's first call.
  ''' </summary>
  Public Sub BuildStatusReport(ByVal resultGroup As Integer, ByVal statisticType As Integer, _
       ByRef input As Statistics.AnalysisInput, ByRef boot As Network.BootType, _
       ByRef he As PlotData.HeType)


    Dim ExYZ As String
    Dim Ek As String
    Dim Sut As String
    Dim Top As String
    Dim alt As String
    Dim Tpx, Tpy As String
    Dim kx, kz, ky, B, T As String
    ' Bit becomes 1 only in the branch that sets a group's header flag on this call. Every write
    ' below depends on it.
    Dim Bit As Integer = 0
    ' Bit1 chooses the table layout further down. It is 1 only for statistic types 19, 20 and 21
    ' and 0 for all others.
    Dim Bit1 As Integer

    ' The header parts start empty so the concatenations below still work when a type sets none of
    ' them. For type 4, Tpy stays empty, so Ek is just Tpx, ky and the group's own text.
    Ek = "" : Sut = "" : Top = "" : alt = "" : Tpy = "" : Tpx = "" : Bit1 = 0

    ' Types 2 and 16 to 18 share one title text, and only 16 to 18 add Tpy. Types with no case
    ' here, such as 3, leave Tpx empty.
    Select Case statisticType
      Case 2
        Tpx = StringTable2.GetText(1095733)
      Case 0
        Tpx = StringTable2.GetText(1095754)
      Case 1
        Tpx = StringTable2.GetText(1095787)
      Case 4, 6, 8
        Tpx = StringTable2.GetText(1095820)
      Case 5, 7, 9
        Tpx = StringTable2.GetText(1095865)
      Case 10, 12, 14
        Tpx = StringTable2.GetText(1095910)
      Case 11, 13, 15
        Tpx = StringTable2.GetText(1095947)
      Case 16, 17, 18
        Tpx = StringTable2.GetText(1095733)
        Tpy = StringTable2.GetText(1095984)
      Case 19, 20, 21
        Tpx = StringTable2.GetText(1096051) : Bit1 = 1
    End Select

    ' ky is the same for every group and always sits between Tpx and the group-specific text in
    ' Ek.
    ky = StringTable2.GetText(1096076)

    ' Each group accepts its own set of types. Group 0 takes 0, 1, 2, 4, 5, 10, 11, 16 and 19.
    ' Group 1 takes 0, 1, 2, 6, 7, 12, 13, 17 and 20. Group 2 takes 0, 1, 2, 8, 9, 14, 15, 18 and
    ' 21.
    Select Case resultGroup
      Case 0
        Select Case statisticType
          Case 0 : ExYZ = StringTable2.GetText(1094312)
          Case 1 : ExYZ = StringTable2.GetText(1094367)
          Case 2 : ExYZ = StringTable2.GetText(1094422)
          Case 16
            ' The value is formatted once and used twice. If it formats as "1.25", ExYZ is the
            ' first text, then "1.25", the second text and "1.25" again.
            kx = FormatHelpers.FormatNumber(input.Stat16, input.Group0Format)
            ExYZ = StringTable2.GetText(1085526) & kx & StringTable2.GetText(1085555) & kx
          Case 4
            B = FormatHelpers.FormatNumber(input.Stat4, input.Group0Format)
            ExYZ = StringTable2.GetText(1086216) & B & StringTable2.GetText(1086245) & B
          Case 5
            T = FormatHelpers.FormatNumber(input.Stat5, input.Group0Format)
            ExYZ = StringTable2.GetText(1086619) & T & StringTable2.GetText(1086648) & T
          ' Type 10 uses the same surrounding texts as type 4, and type 11 matches type 5. Only
          ' the statistic field differs.
          Case 10
            B = FormatHelpers.FormatNumber(input.Stat10, input.Group0Format)
            ExYZ = StringTable2.GetText(1086216) & B & StringTable2.GetText(1086245) & B
          Case 11
            T = FormatHelpers.FormatNumber(input.Stat11, input.Group0Format)
            ExYZ = StringTable2.GetText(1086619) & T & StringTable2.GetText(1086648) & T
          Case 19
            ' Types 19 to 21 insert two different values and all end with the same closing text.
            kx = FormatHelpers.FormatNumber(input.Stat19a, input.Group0Format)
            kz = FormatHelpers.FormatNumber(input.Stat19b, input.Group0Format)
            ExYZ = StringTable2.GetText(1086619) & kx & StringTable2.GetText(1086708) & kz & StringTable2.GetText(1096103)
        End Select

        ' The first call for group 0 builds the header texts and sets HeaderShown0. input is ByRef,
        ' so the flag stays set for the caller, and later calls for this group print nothing.
        If input.HeaderShown0 = 0 Then
          ' Ek becomes the label written above the explanation cell. Its middle text is different
          ' for each group.
          Ek = Tpx & ky & StringTable2.GetText(1096146) & Tpy
          ' Sut and alt go into the second or fourth column of the header rows, depending on the
          ' layout.
          Sut = StringTable2.GetText(1085661) : Top = StringTable2.GetText(1088362) : alt = StringTable2.GetText(530911)
          input.HeaderShown0 = 1 : Bit = 1
        End If
      ' Group 1 follows the same pattern as group 0 and formats its values with Group1Format.
      Case 1
        Select Case statisticType
          Case 0 : ExYZ = StringTable2.GetText(1094477)
          Case 1 : ExYZ = StringTable2.GetText(1094540)
          Case 2 : ExYZ = StringTable2.GetText(1094603)
          Case 17
            kx = FormatHelpers.FormatNumber(input.Stat17, input.Group1Format)
            ExYZ = StringTable2.GetText(1087280) & kx & StringTable2.GetText(1087305) & kx
          Case 6
            B = FormatHelpers.FormatNumber(input.Stat6, input.Group1Format)
            ExYZ = StringTable2.GetText(1087752) & B & StringTable2.GetText(1087777) & B
          Case 7
            T = FormatHelpers.FormatNumber(input.Stat7, input.Group1Format)
            ExYZ = StringTable2.GetText(1088099) & T & StringTable2.GetText(1088124) & T
          Case 12
            B = FormatHelpers.FormatNumber(input.Stat12, input.Group1Format)
            ExYZ = StringTable2.GetText(1087752) & B & StringTable2.GetText(1087777) & B
          Case 13
            T = FormatHelpers.FormatNumber(input.Stat13, input.Group1Format)
            ExYZ = StringTable2.GetText(1088099) & T & StringTable2.GetText(1088124) & T
          Case 20
            kx = FormatHelpers.FormatNumber(input.Stat20a, input.Group1Format)
            kz = FormatHelpers.FormatNumber(input.Stat20b, input.Group1Format)
            ExYZ = StringTable2.GetText(1088099) & kx & StringTable2.GetText(1088262) & kz & StringTable2.GetText(1096103)
        End Select

        ' Each group has its own flag, so each of the three groups lays out its header once,
        ' whatever order the groups are called in.
        If input.HeaderShown1 = 0 Then
          Ek = Tpx & ky & StringTable2.GetText(1096187) & Tpy
          Sut = StringTable2.GetText(1086960) : Top = StringTable2.GetText(1086971) : alt = StringTable2.GetText(737164)
          input.HeaderShown1 = 1 : Bit = 1
        End If
      ' Group 2 formats its values with Group1Format, not a separate format of its own.
      Case 2
        Select Case statisticType
          Case 0 : ExYZ = StringTable2.GetText(1094666)
          Case 1 : ExYZ = StringTable2.GetText(1094729)
          Case 2 : ExYZ = StringTable2.GetText(1094792)
          Case 18
            kx = FormatHelpers.FormatNumber(input.Stat18, input.Group1Format)
            ExYZ = StringTable2.GetText(1095451) & kx & StringTable2.GetText(1095476) & kx
          Case 8
            B = FormatHelpers.FormatNumber(input.Stat8, input.Group1Format)
            ExYZ = StringTable2.GetText(1095331) & B & StringTable2.GetText(1095356) & B
          Case 9
            T = FormatHelpers.FormatNumber(input.Stat9, input.Group1Format)
            ExYZ = StringTable2.GetText(1095391) & T & StringTable2.GetText(1095416) & T
          Case 14
            B = FormatHelpers.FormatNumber(input.Stat14, input.Group1Format)
            ExYZ = StringTable2.GetText(1095331) & B & StringTable2.GetText(1095356) & B
          Case 15
            T = FormatHelpers.FormatNumber(input.Stat15, input.Group1Format)
            ExYZ = StringTable2.GetText(1095391) & T & StringTable2.GetText(1095416) & T
          Case 21
            kx = FormatHelpers.FormatNumber(input.Stat21a, input.Group1Format)
            kz = FormatHelpers.FormatNumber(input.Stat21b, input.Group1Format)
            ExYZ = StringTable2.GetText(1095391) & kx & StringTable2.GetText(1096214) & kz & StringTable2.GetText(1096103)
        End Select

        If input.HeaderShown2 = 0 Then
          Ek = Tpx & ky & StringTable2.GetText(1096239) & Tpy
          Sut = StringTable2.GetText(1088159) : Top = StringTable2.GetText(1088170) : alt = StringTable2.GetText(372225)
          input.HeaderShown2 = 1 : Bit = 1
        End If
    End Select


    ' Calls that find their group's header already shown skip everything below.
    If Bit <> 0 Then
      ' Layout 1 uses ten tab widths with preset 4 and writes eight cells per row. Layout 0 uses
      ' preset 3 and writes seven cells per row.
      Select Case Bit1
        Case 1
          Dim tx2() As Double
          ' These ten widths are passed with preset 4 into input.Ruler, and that ruler is then
          ' applied to he.
          tx2 = New Double() {0.0, 0.5, 2.05, 0.85, 0.85, 0.85, 0.85, 0.85, 0.2, 0.8}
          ReportPrinter.ApplyPresetTabs(4, tx2, input.Ruler)
          ReportPrinter.ApplyTabsToSelection(input.Ruler, he)

          ReportPrinter.SetPosition(he, 1, 1)
          ' The shared layout style is set from input just before PrintReport, so the print uses
          ' this input's style.
          ReportSettings.LayoutSettings.ReportStyle = input.ReportStyle
          ReportPrinter.PrintReport(he)
          ReportPrinter.SetPosition(he, 1, 1)
          ' The label goes at position 1,1, and the explanation cell goes after a reset to 0,0.
          ' Commit then ends this block before the header table starts.
          ReportPrinter.WriteLabel(Ek, "", 0, he)
          ReportPrinter.SetPosition(he, 0, 0)
          ReportPrinter.WriteCell(ExYZ, 0, he)
          ReportPrinter.Commit(he)

          ' The ruler is applied to he again after Commit and before the header rows are written.
          ReportPrinter.ApplyTabsToSelection(input.Ruler, he)
          ReportPrinter.SetPosition(he, 1, 1)
          ' Three header rows follow, with eight cells each in this layout. alt sits in the second
          ' column of the second row and Sut in the second column of the third. The last cell of
          ' the third row wraps input.Caption in two fixed texts.
          ReportPrinter.WriteCell(StringTable2.GetText(529827), 0, StringTable2.GetText(271949), 0, StringTable2.GetText(847491), 0, StringTable2.GetText(83975), 0, _
                    StringTable2.GetText(847510), 0, StringTable2.GetText(84038), 0, StringTable2.GetText(1086854), 0, StringTable2.GetText(713949), 0, he)
          ReportPrinter.WriteCell(StringTable2.GetText(256984), 0, alt, 0, StringTable2.GetText(1085613), 0, StringTable2.GetText(803040), 0, _
                    StringTable2.GetText(1085613), 0, StringTable2.GetText(803040), 0, StringTable2.GetText(803040), 0, StringTable2.GetText(1057602), 0, he)
          ReportPrinter.WriteCell(StringTable2.GetText(185100), 0, Sut, 0, StringTable2.GetText(402948), 0, StringTable2.GetText(527484), 0, _
                    StringTable2.GetText(402948), 0, StringTable2.GetText(527484), 0, StringTable2.GetText(527484), 0, _
                    StringTable2.GetText(843270) & input.Caption & StringTable2.GetText(269294), 0, he)
          ' The position is reset to 0,0 after the rows, as it is after the label.
          ReportPrinter.SetPosition(he, 0, 0)
        Case 0

          '..........................2

          Dim tx1() As Double
          ' These widths differ from the other layout. For example, the third column is 2.4 here
          ' and 2.05 there.
          tx1 = New Double() {0.0, 0.5, 2.4, 1.0, 1.0, 0.9, 0.9, 0.3, 0.7, 0.7}
          ReportPrinter.ApplyPresetTabs(3, tx1, input.Ruler)
          ReportPrinter.ApplyTabsToSelection(input.Ruler, he)

          ReportPrinter.SetPosition(he, 1, 1)
          ReportSettings.LayoutSettings.ReportStyle = input.ReportStyle
          ReportPrinter.PrintReport(he)
          ReportPrinter.SetPosition(he, 1, 1)
          ReportPrinter.WriteLabel(Ek, "", 0, he)
          ReportPrinter.SetPosition(he, 0, 0)
          ReportPrinter.WriteCell(ExYZ, 0, he)
          ReportPrinter.Commit(he)

          ReportPrinter.ApplyTabsToSelection(input.Ruler, he)
          ReportPrinter.SetPosition(he, 1, 1)
          ' In this layout alt sits in the fourth column of the second row, and Sut in the fourth
          ' column of the third row. The last cell of the third row wraps input.Caption in two
          ' fixed texts.
          ReportPrinter.WriteCell(StringTable2.GetText(1085594), 0, StringTable2.GetText(118599), 0, StringTable2.GetText(118599), 0, StringTable2.GetText(271949), 0, _
                    StringTable2.GetText(1085613), 0, StringTable2.GetText(505257), 0, StringTable2.GetText(713949), 0, he)

          ReportPrinter.WriteCell(StringTable2.GetText(402948), 0, StringTable2.GetText(118599), 0, StringTable2.GetText(118599), 0, alt, 0, _
                    StringTable2.GetText(402948), 0, StringTable2.GetText(803040), 0, StringTable2.GetText(1057602), 0, he)
          ReportPrinter.WriteCell(StringTable2.GetText(1085632), 0, StringTable2.GetText(1085651), 0, StringTable2.GetText(1085656), 0, Sut, 0, _
                    StringTable2.GetText(962841), 0, StringTable2.GetText(527484), 0, _
                    StringTable2.GetText(843270) & input.Caption & StringTable2.GetText(269294), 0, he)
          ' The position ends at 0,0 in both layouts, so anything written next starts from the
          ' same place.
          ReportPrinter.SetPosition(he, 0, 0)
      End Select
    End If
  End Sub

End Module

End Namespace
