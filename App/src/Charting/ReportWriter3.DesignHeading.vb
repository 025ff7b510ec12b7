' Writes a one-time heading block for design table 0, 1 or 2 into the report held by TX. Each
' design has its own flag in Params. The first call for a design finds the flag at zero, picks
' that design's label texts, sets the flag to 1, and writes the heading. Later calls for the same
' design write nothing until the flag is reset outside this routine. After writing tab stops and a
' label, it writes three header rows and then moves the position back to 0, 0.
Namespace Charting
Partial Module ReportWriter3
    Public Sub WriteDesignHeading(ByVal DesignN As Integer, ByVal TableNumber As Integer, ByRef Params As Statistics.AnalysisInput, ByRef BootData As Network.BootType, ByRef TX As PlotData.HeType)

        ' Despite its name, a nonzero value here means the heading should be written. It becomes 1
        ' only when the selected design's flag was still zero.
        Dim SkipBoot As Integer = 0
        Dim BName001, BName002, Hdr1 As String
        Dim BName As String = ""

        BName001 = ""
        BName002 = ""
        Hdr1 = ""

        ' Only designs 0, 1 and 2 have a case. Any other value leaves SkipBoot at 0, so the
        ' routine writes nothing.
        Select Case DesignN
            Case 0
                If Params.RENLEVOStartBoot = 0 Then
                    BName = StringTable2.GetText(667939)
                    BName001 = StringTable2.GetText(1085661)
                    BName002 = StringTable2.GetText(1088362)
                    Hdr1 = StringTable2.GetText(530911)
                    ' Params is passed ByRef, so this change persists. A second call with the same
                    ' DesignN will skip the heading.
                    Params.RENLEVOStartBoot = 1
                    SkipBoot = 1
                End If
            Case 1
                If Params.RENLEVOStartBoot001 = 0 Then
                    BName = StringTable2.GetText(669963)
                    BName001 = StringTable2.GetText(1086960)
                    BName002 = StringTable2.GetText(1086971)
                    Hdr1 = StringTable2.GetText(737164)
                    Params.RENLEVOStartBoot001 = 1
                    SkipBoot = 1
                End If
            Case 2
                If Params.RENLEVOStartBoot002 = 0 Then
                    BName = StringTable2.GetText(670822)
                    BName001 = StringTable2.GetText(1088159)
                    BName002 = StringTable2.GetText(1088170)
                    Hdr1 = StringTable2.GetText(372225)
                    Params.RENLEVOStartBoot002 = 1
                    SkipBoot = 1
                End If
        End Select

        If SkipBoot <> 0 Then

            ' These are ten tab widths, with index 0 set to zero. The nonzero widths add up to 8.3
            ' (0.5 + 2.2 + 5 × 0.9 + 0.5 + 0.6).
            Dim FullHeaderWidthsStartBoot(9) As Double
            FullHeaderWidthsStartBoot(0) = 0.0
            FullHeaderWidthsStartBoot(1) = 0.5
            FullHeaderWidthsStartBoot(2) = 2.2
            FullHeaderWidthsStartBoot(3) = 0.9
            FullHeaderWidthsStartBoot(4) = 0.9
            FullHeaderWidthsStartBoot(5) = 0.9
            FullHeaderWidthsStartBoot(6) = 0.9
            FullHeaderWidthsStartBoot(7) = 0.9
            FullHeaderWidthsStartBoot(8) = 0.5
            FullHeaderWidthsStartBoot(9) = 0.6

            ReportSettings.LayoutSettings.ReportStyle = Params.BorderThicknessDesignTable
            ReportPrinter.PrintReport(TX)
            ' The preset widths are loaded into Params.DesignRuler, and the next call applies that
            ' same ruler to TX.
            ReportPrinter.ApplyPresetTabs(0, FullHeaderWidthsStartBoot, Params.DesignRuler)
            ReportPrinter.ApplyTabsToSelection(Params.DesignRuler, TX)
            ReportPrinter.SetPosition(TX, 1, 1)
            ReportPrinter.WriteLabel(BName, "", 0, TX)
            ReportPrinter.Commit(TX)
            ' Each header row passes seven text values, each paired with a 0. In this first row,
            ' MarginCorrectionTableCell is appended to two of the texts.
            ReportPrinter.WriteCell(StringTable2.GetText(752663), 0, StringTable2.GetText(118599), 0, StringTable2.GetText(118599), 0, StringTable2.GetText(271949), 0, (StringTable2.GetText(476727) & Params.MarginCorrectionTableCell), 0, (StringTable2.GetText(476798) & Params.MarginCorrectionTableCell), 0, StringTable2.GetText(752663), 0, TX)
            ReportPrinter.WriteCell(StringTable2.GetText(1086886), 0, StringTable2.GetText(118599), 0, StringTable2.GetText(118599), 0, Hdr1, 0, StringTable2.GetText(1086907), 0, StringTable2.GetText(1086907), 0, StringTable2.GetText(1086922), 0, TX)
            ' BName002 fills two adjacent columns in this row.
            ReportPrinter.WriteCell(StringTable2.GetText(1086939), 0, StringTable2.GetText(1085651), 0, StringTable2.GetText(1085656), 0, BName001, 0, BName002, 0, BName002, 0, StringTable2.GetText(104917), 0, TX)
            ReportPrinter.SetPosition(TX, 0, 0)
        End If

    End Sub

End Module
End Namespace
