' Computes and displays results for a comparison of two groups, each split into events and
' non-events. The input values come from entries in Records and the output goes to entries in
' Label1. The value of Records(108) selects one of two input layouts. In the first layout, each
' group's total and event count are entered, and the non-events are derived from them. In the
' second layout, each group's events and non-events are entered, and the totals are derived. Both
' layouts produce the same statistics: the two proportions, their difference, their ratio and the
' odds ratio. The statistics are only shown when both groups are valid.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports Charting

Namespace BRAVATRO
    Partial Public NotInheritable Class PanelFrm
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' Does nothing unless ProcIdNum is one of the listed procedure ids. All state is read from
        ''' Records and written to Label1, so this method can be called again at any time to redraw
        ''' the labels from the current inputs.
        ''' </summary>
        Private Sub RefreshResults()
            Select Case ProcIdNum
                Case 332, 335, 336, 337, 338

                    ' Counts are held as Double so that the divisions below stay fractional. The
                    ' Text variables hold the formatted strings that are later put together into
                    ' label captions.
                    Dim totalEvents, totalNonEvents, total1, total2, grandTotal As Double
                    Dim totalEventsText, totalNonEventsText, grandTotalText As Object
                    Dim events1, nonEvents1, events2, nonEvents2 As Double
                    Dim total1Text, total2Text, events1Text, nonEvents1Text, events2Text, nonEvents2Text As String
                    Dim prop1, prop2, propDiff, propRatio, oddsRatio As Double
                    Dim prop1Text, prop2Text, propDiffText, propRatioText, oddsRatioText As String
                    ' Hold counts how many groups failed validation, so it ranges from 0 to 2. Any
                    ' nonzero value replaces the comparison statistics with fixed messages.
                    Dim Hold As Integer
                    ' This precision is passed to every FillZeros call that copies a Records value
                    ' onto a label.
                    Dim Decimals As Integer = 12

                    ' The mode value is read as Object. With Option Strict Off, the comparisons
                    ' below are late-bound. A value other than 0 or 1 leaves every label
                    ' unchanged.
                    Dim i As Object = Records(108).Values(0)
                    If i = 0 Then

                        ' Copies these Records values straight onto labels before any calculation,
                        ' so they are refreshed even when the groups turn out to be invalid.
                        Label1(109).Text = AppHelpers.FillZeros(Records(83).Values(0), Decimals)
                        Label1(111).Text = AppHelpers.FillZeros(Records(48).Values(0), Decimals)
                        Label1(118).Text = AppHelpers.FillZeros(Records(59).Values(0), Decimals)
                        Label1(124).Text = AppHelpers.FillZeros(Records(82).Values(0), Decimals)

                        Label1(113).Text = AppHelpers.FillZeros(Records(85).Values(0), Decimals)
                        Label1(132).Text = AppHelpers.FillZeros(Records(86).Values(0), Decimals)

                        Hold = 0

                        ' Abs means a negative entry is treated by its magnitude, so a total of
                        ' -50 is handled the same as 50.
                        total1 = Abs(MathHelper.ReadDouble(Records(119).Values(0)))
                        events1 = Abs(MathHelper.ReadDouble(Records(120).Values(0)))
                        total2 = Abs(MathHelper.ReadDouble(Records(125).Values(0)))
                        events2 = Abs(MathHelper.ReadDouble(Records(126).Values(0)))

                        ' In this layout the grand total is the sum of the two entered totals, and
                        ' it does not depend on the event counts.
                        grandTotal = total1 + total2
                        grandTotalText = FormatHelpers.FormatNumber(grandTotal, StringTable2.GetText(166492))

                        ' A group with a zero total gets a proportion and non-event count of 0.
                        ' This avoids a division by zero, and Hold flags the group further down.
                        If total1 > 0 Then
                            prop1 = events1 / total1
                            ' If events exceed the total, the non-event count is clamped to 0
                            ' instead of going negative. The proportion above has already been
                            ' computed as greater than 1, but the validation below hides it.
                            If events1 > total1 Then
                                nonEvents1 = 0.0#
                            Else
                                nonEvents1 = total1 - events1
                            End If
                        Else
                            prop1 = 0.0#
                            nonEvents1 = 0.0#
                        End If
                        If total2 > 0 Then
                            prop2 = events2 / total2
                            If events2 > total2 Then
                                nonEvents2 = 0.0#
                            Else
                                nonEvents2 = total2 - events2
                            End If
                        Else
                            prop2 = 0.0#
                            nonEvents2 = 0.0#
                        End If

                        ' Worked example: total1=50 and events1=10 give prop1=0.2 and
                        ' nonEvents1=40. total2=40 and events2=20 give prop2=0.5 and
                        ' nonEvents2=20. So propDiff=-0.3, propRatio=0.4, and
                        ' oddsRatio=(10*20)/(20*40)=0.25.
                        propDiff = prop1 - prop2
                        ' The value -1.7E+308 is used as a marker meaning the result is undefined.
                        ' The formatting steps below test for this exact value. A prop2 of 0 would
                        ' otherwise cause a division by zero.
                        If prop2 > 0 Then
                            propRatio = prop1 / prop2
                        Else
                            propRatio = -1.7E+308
                        End If

                        ' The odds ratio divides by events2*nonEvents1, so it is undefined when
                        ' either of these is 0. "And" evaluates both operands, which is harmless
                        ' here because they are plain comparisons.
                        If events2 <> 0 And nonEvents1 <> 0 Then
                            oddsRatio = (events1 * nonEvents2) / (events2 * nonEvents1)
                        Else
                            oddsRatio = -1.7E+308
                        End If

                        ' The event and non-event totals use the clamped non-event counts. For a
                        ' group whose events exceed its total, that group therefore adds 0
                        ' non-events.
                        totalEvents = events1 + events2
                        totalNonEvents = nonEvents1 + nonEvents2

                        ' Counts and proportions are formatted with two different format strings
                        ' from StringTable2.
                        totalEventsText = FormatHelpers.FormatNumber(totalEvents, StringTable2.GetText(166492))
                        totalNonEventsText = FormatHelpers.FormatNumber(totalNonEvents, StringTable2.GetText(166492))
                        total1Text = FormatHelpers.FormatNumber(total1, StringTable2.GetText(166492))
                        events1Text = FormatHelpers.FormatNumber(events1, StringTable2.GetText(166492))
                        total2Text = FormatHelpers.FormatNumber(total2, StringTable2.GetText(166492))
                        events2Text = FormatHelpers.FormatNumber(events2, StringTable2.GetText(166492))
                        nonEvents1Text = FormatHelpers.FormatNumber(nonEvents1, StringTable2.GetText(166492))
                        nonEvents2Text = FormatHelpers.FormatNumber(nonEvents2, StringTable2.GetText(166492))

                        prop1Text = FormatHelpers.FormatNumber(prop1, StringTable2.GetText(402427))
                        prop2Text = FormatHelpers.FormatNumber(prop2, StringTable2.GetText(402427))
                        propDiffText = FormatHelpers.FormatNumber(propDiff, StringTable2.GetText(402427))

                        ' When the ratio holds the undefined marker, a fixed message replaces the
                        ' formatted number, so the marker value never reaches the display.
                        If propRatio <> -1.7E+308 Then
                            propRatioText = FormatHelpers.FormatNumber(propRatio, StringTable2.GetText(402427))
                        Else
                            propRatioText = StringTable2.GetText(402438)
                        End If
                        If oddsRatio <> -1.7E+308 Then
                            oddsRatioText = FormatHelpers.FormatNumber(oddsRatio, StringTable2.GetText(402427))
                        Else
                            oddsRatioText = StringTable2.GetText(402438)
                        End If

                        Label1(121).Text = events2Text
                        Label1(127).Text = nonEvents2Text

                        Label1(73).Text = grandTotalText
                        Label1(74).Text = totalEventsText
                        Label1(81).Text = totalNonEventsText

                        ' Validates group 1. If the total is zero, or the events exceed the total,
                        ' the group is invalid: it gets a message in place of its summary and Hold
                        ' is increased. A valid group gets a caption built from its proportion,
                        ' event count and total.
                        If total1 > 0 Then
                            If events1 > total1 Then
                                Label1(121).Text = StringTable2.GetText(402438)
                                Label1(138).Text = StringTable2.GetText(402457)
                                Hold = Hold + 1
                            Else
                                Label1(121).Text = nonEvents1Text
                                Label1(138).Text = prop1Text & StringTable2.GetText(49368) & events1Text & StringTable2.GetText(175667) & total1Text & StringTable2.GetText(36886)
                            End If
                        Else
                            Label1(138).Text = events1Text & StringTable2.GetText(175667) & total1Text & StringTable2.GetText(402527)
                            Label1(121).Text = StringTable2.GetText(5584)
                            Hold = Hold + 1
                        End If

                        ' Group 2 goes through the same validation as group 1, writing to its own
                        ' labels and adding to the same Hold counter.
                        If total2 > 0 Then
                            If events2 > total2 Then
                                Label1(139).Text = StringTable2.GetText(402488)
                                Label1(127).Text = StringTable2.GetText(402438)
                                Hold = Hold + 1
                            Else
                                Label1(139).Text = prop2Text & StringTable2.GetText(49368) & events2Text & StringTable2.GetText(175667) & total2Text & StringTable2.GetText(36886)
                                Label1(127).Text = nonEvents2Text
                            End If
                        Else
                            Label1(139).Text = events2Text & StringTable2.GetText(175667) & total2Text & StringTable2.GetText(402527)
                            Label1(127).Text = StringTable2.GetText(5584)
                            Hold = Hold + 1
                        End If

                        ' If either group failed, all three comparison labels show fixed messages.
                        ' This keeps a proportion difference, ratio or odds ratio from being shown
                        ' when it came from a zero total or from more events than the total.
                        If Hold > 0 Then
                            Label1(144).Text = StringTable2.GetText(402552)
                            Label1(225).Text = StringTable2.GetText(402615)
                            Label1(226).Text = StringTable2.GetText(402664)
                        Else
                            Label1(144).Text = StringTable2.GetText(402723) & propDiffText
                            Label1(225).Text = StringTable2.GetText(402770) & propRatioText
                            Label1(226).Text = StringTable2.GetText(402803) & oddsRatioText
                        End If

                    ElseIf i = 1 Then

                        ' The second layout reads and writes a separate set of Records and Label1
                        ' entries from the first.
                        Label1(14).Text = AppHelpers.FillZeros(Records(64).Values(0), Decimals)
                        Label1(16).Text = AppHelpers.FillZeros(Records(65).Values(0), Decimals)
                        Label1(10).Text = AppHelpers.FillZeros(Records(68).Values(0), Decimals)
                        Label1(11).Text = AppHelpers.FillZeros(Records(69).Values(0), Decimals)

                        Label1(8).Text = AppHelpers.FillZeros(Records(66).Values(0), Decimals)
                        Label1(9).Text = AppHelpers.FillZeros(Records(67).Values(0), Decimals)
                        Hold = 0

                        ' Here events and non-events are entered directly, so no clamping is
                        ' needed. Abs still turns negative entries into their magnitudes.
                        events1 = Abs(MathHelper.ReadDouble(Records(1).Values(0)))
                        nonEvents1 = Abs(MathHelper.ReadDouble(Records(2).Values(0)))
                        events2 = Abs(MathHelper.ReadDouble(Records(3).Values(0)))
                        nonEvents2 = Abs(MathHelper.ReadDouble(Records(4).Values(0)))

                        ' Worked example: events1=3, nonEvents1=7, events2=2 and nonEvents2=8 give
                        ' total1=10 and total2=10. Then prop1=0.3 and prop2=0.2, so propDiff=0.1,
                        ' propRatio=1.5, and oddsRatio=(3*8)/(2*7), which is about 1.714.
                        total1 = events1 + nonEvents1
                        total2 = events2 + nonEvents2
                        grandTotal = total1 + total2
                        totalEvents = events1 + events2
                        totalNonEvents = nonEvents1 + nonEvents2

                        ' A total can only be zero here when both of the group's entered counts
                        ' are 0. In that case the proportion is set to 0 and the group is flagged
                        ' invalid further down.
                        If total1 > 0 Then
                            prop1 = events1 / total1
                        Else
                            prop1 = 0.0#
                        End If
                        If total2 > 0 Then
                            prop2 = events2 / total2
                        Else
                            prop2 = 0.0#
                        End If

                        propDiff = prop1 - prop2
                        If prop2 > 0 Then
                            propRatio = prop1 / prop2
                        Else
                            propRatio = -1.7E+308
                        End If

                        ' Uses the same undefined-marker rule as the first layout, so an odds
                        ' ratio is only formatted when events2 and nonEvents1 are both nonzero.
                        If events2 <> 0 And nonEvents1 <> 0 Then
                            oddsRatio = (events1 * nonEvents2) / (events2 * nonEvents1)
                        Else
                            oddsRatio = -1.7E+308
                        End If

                        totalEventsText = FormatHelpers.FormatNumber(totalEvents, StringTable2.GetText(166492))
                        totalNonEventsText = FormatHelpers.FormatNumber(totalNonEvents, StringTable2.GetText(166492))
                        grandTotalText = FormatHelpers.FormatNumber(grandTotal, StringTable2.GetText(166492))
                        total1Text = FormatHelpers.FormatNumber(total1, StringTable2.GetText(166492))
                        events1Text = FormatHelpers.FormatNumber(events1, StringTable2.GetText(166492))
                        total2Text = FormatHelpers.FormatNumber(total2, StringTable2.GetText(166492))
                        events2Text = FormatHelpers.FormatNumber(events2, StringTable2.GetText(166492))
                        nonEvents1Text = FormatHelpers.FormatNumber(nonEvents1, StringTable2.GetText(166492))

                        prop1Text = FormatHelpers.FormatNumber(prop1, StringTable2.GetText(402427))
                        prop2Text = FormatHelpers.FormatNumber(prop2, StringTable2.GetText(402427))
                        propDiffText = FormatHelpers.FormatNumber(propDiff, StringTable2.GetText(402427))

                        If propRatio <> -1.7E+308 Then
                            propRatioText = FormatHelpers.FormatNumber(propRatio, StringTable2.GetText(402427))
                        Else
                            propRatioText = StringTable2.GetText(402438)
                        End If
                        If oddsRatio <> -1.7E+308 Then
                            oddsRatioText = FormatHelpers.FormatNumber(oddsRatio, StringTable2.GetText(402427))
                        Else
                            oddsRatioText = StringTable2.GetText(402438)
                        End If

                        ' In this layout the derived totals are displayed. In the first layout it
                        ' is the derived non-event counts that are displayed instead.
                        Label1(12).Text = total1Text
                        Label1(13).Text = total2Text

                        Label1(27).Text = totalEventsText
                        Label1(37).Text = totalNonEventsText
                        Label1(38).Text = grandTotalText

                        ' Each group caption starts with its own prefix string. A zero total ends
                        ' the caption with a different suffix and increases Hold. The case of
                        ' events exceeding the total cannot occur in this layout.
                        If total1 > 0 Then
                            Label1(140).Text = StringTable2.GetText(402846) & prop1Text & StringTable2.GetText(49368) & events1Text & StringTable2.GetText(175667) & total1Text & StringTable2.GetText(36886)
                        Else
                            Label1(140).Text = StringTable2.GetText(402846) & events1Text & StringTable2.GetText(175667) & total1Text & StringTable2.GetText(402527)
                            Hold = Hold + 1
                        End If

                        If total2 > 0 Then
                            Label1(141).Text = StringTable2.GetText(402857) & prop2Text & StringTable2.GetText(49368) & events2Text & StringTable2.GetText(175667) & total2Text & StringTable2.GetText(36886)
                        Else
                            Label1(141).Text = StringTable2.GetText(402857) & events2Text & StringTable2.GetText(175667) & total2Text & StringTable2.GetText(402527)
                            Hold = Hold + 1
                        End If

                        ' Uses the same rule as the first layout: any invalid group replaces all
                        ' three comparison statistics with fixed messages, here on this layout's
                        ' own labels.
                        If Hold > 0 Then
                            Label1(128).Text = StringTable2.GetText(402552)
                            Label1(223).Text = StringTable2.GetText(402615)
                            Label1(224).Text = StringTable2.GetText(402664)
                        Else
                            Label1(128).Text = StringTable2.GetText(402723) & propDiffText
                            Label1(223).Text = StringTable2.GetText(402770) & propRatioText
                            Label1(224).Text = StringTable2.GetText(402803) & oddsRatioText
                        End If

                    End If
            End Select

        End Sub
    End Class
End Namespace
