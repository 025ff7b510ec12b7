Partial Module SolveReportWriter

    ''' <summary>
    ''' Writes the exact-sample-size note lines. Which lines appear depends on CalcApproxPower
    ''' first, then ApproxUsedForExact, then testIndex and SolveFor.
    ''' </summary>
    Private Sub WriteExactSampleSizeNotes(ByVal testIndex As Integer, ByRef pass As PassTypes.PassP2Type, ByVal layout As SharedTypes.PageLayoutType)
        '========================================================
        'Exact Sample Size - Do not do this if Approx was used!
        '========================================================
        'Try to get the nearest exact N if solving for N
        Dim nearestExactNToShow As Double
        'If Tossing one square (20x20) off the end, the Exact N to search for is NOT the printed N, half that. (Mult by 2 in calc proc)
        If pass.UseR = 2 And pass.SolveFor > 4 Then
            ' Halved as a Double, so a MaxNExactPower of 40 prints as 20, and an odd value such as
            ' 41 prints as 20.5.
            nearestExactNToShow = pass.MaxNExactPower / 2
        Else
            nearestExactNToShow = pass.MaxNExactPower
        End If
        'Show the formula if there are approx and exact groups. For two squares here, b/c the approx and exact groups are slightly different.
        'This will also explain the two square "toss" concept regarding the approximation.
        If pass.CalcApproxPower = 1 Then
            ' This branch wins whenever CalcApproxPower is 1, and ApproxUsedForExact is not looked
            ' at then.
            ReportWriter.WriteBlankLine(layout)
            'Chi-Square & Fisher's exact test
            Select Case testIndex
                Case 0
                    ReportWriter.WriteLine(StringTable.Lookup(1334671), 0, layout)
                ' Every index other than 0 takes this shared line.
                Case Else
                    ReportWriter.WriteLine(StringTable.Lookup(1334790), 0, layout)
            End Select
        Else
            If pass.ApproxUsedForExact = 1 Then
                ' Only indexes 0 to 3 write here. Any other index writes nothing, not even the
                ' blank line, because each case writes its own.
                Select Case testIndex
                    Case 0
                        ReportWriter.WriteBlankLine(layout)
                        ReportWriter.WriteLine(StringTable.Lookup(1464762), 0, layout)
                        ReportWriter.WriteLine(StringTable.Lookup(1464960) & nearestExactNToShow & StringTable.Lookup(1464979), 0, layout)
                        ReportWriter.WriteLine(StringTable.Lookup(1465163), 0, layout)
                    Case 1
                        ReportWriter.WriteBlankLine(layout)
                        ReportWriter.WriteLine(StringTable.Lookup(1465190) & nearestExactNToShow & StringTable.Lookup(34051), 0, layout)
                        ReportWriter.WriteLine(StringTable.Lookup(1335420), 0, layout)
                    Case 2
                        ReportWriter.WriteBlankLine(layout)
                        ReportWriter.WriteLine(StringTable.Lookup(1465380) & nearestExactNToShow & StringTable.Lookup(34051), 0, layout)
                        ReportWriter.WriteLine(StringTable.Lookup(1335635), 0, layout)
                    Case 3
                        ReportWriter.WriteBlankLine(layout)
                        ReportWriter.WriteLine(StringTable.Lookup(1449533), 0, layout)
                        ReportWriter.WriteLine(StringTable.Lookup(1465584) & nearestExactNToShow & StringTable.Lookup(1335913), 0, layout)
                End Select
            Else
                ' Index 3 has no case here, so it gets no note when ApproxUsedForExact is not 1.
                Select Case testIndex
                    Case 0
                        ReportWriter.WriteBlankLine(layout)
                        ReportWriter.WriteLine(StringTable.Lookup(1449735), 0, layout)
                        ' Any SolveFor other than 1 or 5 leaves only the line above.
                        If pass.SolveFor = 1 Then
                            ReportWriter.WriteLine(StringTable.Lookup(1465609), 0, layout)
                            ReportWriter.WriteLine(StringTable.Lookup(1336258), 0, layout)
                        ElseIf pass.SolveFor = 5 Then
                            ReportWriter.WriteLine(StringTable.Lookup(1465819), 0, layout)
                            ReportWriter.WriteLine(StringTable.Lookup(1466029), 0, layout)
                            ReportWriter.WriteLine(StringTable.Lookup(1466241), 0, layout)
                        End If
                    Case 1
                        ReportWriter.WriteBlankLine(layout)
                        ReportWriter.WriteLine(StringTable.Lookup(1449919), 0, layout)
                    Case 2
                        ReportWriter.WriteBlankLine(layout)
                        ReportWriter.WriteLine(StringTable.Lookup(1450075), 0, layout)
                End Select
            End If
        End If

    End Sub

End Module
