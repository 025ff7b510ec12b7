' Adds notes about exact power to a report section by writing lines through ReportWriter, with
' text fetched from StringTable by numeric key. The flags in passParams choose one of three
' exclusive branches: one note when approximate power is calculated, a note quoting the
' MaxNExactPower limit when the approximation stood in for exact power, or default notes for each
' section. Each branch starts a new paragraph on the given layout before writing its lines, and
' returns afterwards. A section number with no matching case writes nothing, not even the
' paragraph.
Partial Module PowerReport2

    Friend Sub WriteExactPowerNotes(ByVal section As Integer, ByRef passParams As PassTypes.PassP2Type, ByVal layout As SharedTypes.PageLayoutType)
        ' The limit quoted in the notes is halved when UseR is 2 and SolveFor exceeds 4. For
        ' example, a MaxNExactPower of 151 gives 75.5, which the & concatenation prints with its
        ' fraction.
        Dim maxNExact As Double
        If passParams.UseR = 2 And passParams.SolveFor > 4 Then
            maxNExact = passParams.MaxNExactPower / 2
        Else
            maxNExact = passParams.MaxNExactPower
        End If
        ' This check comes before the ApproxUsedForExact one, so when both flags are 1 only this
        ' single line is written, whatever the section.
        If passParams.CalcApproxPower = 1 Then
            ReportWriter.NewParagraph(layout)
            Select Case section
                Case 0
                    ReportWriter.AddLine(StringTable.Lookup(1334671), 0, layout)
                Case Else
                    ReportWriter.AddLine(StringTable.Lookup(1334790), 0, layout)
            End Select
            Exit Sub
        End If
        If passParams.ApproxUsedForExact = 1 Then
            Select Case section
                Case 0
                    ReportWriter.NewParagraph(layout)
                    ReportWriter.AddLine(StringTable.Lookup(1464762), 0, layout)
                    ReportWriter.AddLine(StringTable.Lookup(1464960) & maxNExact & StringTable.Lookup(1464979), 0, layout)
                    ReportWriter.AddLine(StringTable.Lookup(1465163), 0, layout)
                Case 1
                    ReportWriter.NewParagraph(layout)
                    ReportWriter.AddLine(StringTable.Lookup(1465190) & maxNExact & StringTable.Lookup(34051), 0, layout)
                    ReportWriter.AddLine(StringTable.Lookup(1335420), 0, layout)
                Case 2
                    ReportWriter.NewParagraph(layout)
                    ReportWriter.AddLine(StringTable.Lookup(1465380) & maxNExact & StringTable.Lookup(34051), 0, layout)
                    ReportWriter.AddLine(StringTable.Lookup(1335635), 0, layout)
                Case 3
                    ReportWriter.NewParagraph(layout)
                    ReportWriter.AddLine(StringTable.Lookup(1449533), 0, layout)
                    ReportWriter.AddLine(StringTable.Lookup(1465584) & maxNExact & StringTable.Lookup(1335913), 0, layout)
            End Select
            Exit Sub
        End If
        Select Case section
            Case 0
                ReportWriter.NewParagraph(layout)
                ReportWriter.AddLine(StringTable.Lookup(1449735), 0, layout)
                ' For any other SolveFor value, section 0 gets only its heading line.
                If passParams.SolveFor = 1 Then
                    ReportWriter.AddLine(StringTable.Lookup(1465609), 0, layout)
                    ReportWriter.AddLine(StringTable.Lookup(1336258), 0, layout)
                ElseIf passParams.SolveFor = 5 Then
                    ReportWriter.AddLine(StringTable.Lookup(1465819), 0, layout)
                    ReportWriter.AddLine(StringTable.Lookup(1466029), 0, layout)
                    ReportWriter.AddLine(StringTable.Lookup(1466241), 0, layout)
                End If
                Exit Sub
            Case 1
                ReportWriter.NewParagraph(layout)
                ReportWriter.AddLine(StringTable.Lookup(1449919), 0, layout)
            Case 2
                ReportWriter.NewParagraph(layout)
                ReportWriter.AddLine(StringTable.Lookup(1450075), 0, layout)
        End Select
    End Sub

End Module
