Imports System.Math
Imports ExtremeSAS
Imports Extreme.Statistics
Partial Module PowerReportWriter
''' <summary>
''' Writes one note about exact power for the given note index. Three branches are tested in order:
''' approximate power requested, approximation used in place of exact power, and the plain case. The
''' first two end with Exit Sub, so only one branch writes for a call.
''' </summary>
Private Sub WriteExactPowerNote(ByVal noteIndex As Integer, _
                              ByRef passData As PassTypes.PassP2Type, _
                              ByVal layout As SharedTypes.PageLayoutType)

  ' p is the sample-size limit inserted into the approximation messages.
  Dim p As Double

  ' The limit is halved only when both conditions hold. For example, MaxNExactPower 1000 with UseR
  ' 2 and SolveFor 6 gives p = 500.
  If passData.UseR = 2 And passData.SolveFor > 4 Then

  p = passData.MaxNExactPower / 2
  Else
  p = passData.MaxNExactPower
  End If

  ' Every note index starts a new section here: index 0 gets one message and every other index
  ' gets a second one.
  If passData.CalcApproxPower = 1 Then
      DisplayModes.NewSection(layout)
      Select Case noteIndex
          Case 0
              DisplayModes.WriteText(ResourceStrings.Lookup(1334671), 0, layout)
          Case Else
              DisplayModes.WriteText(ResourceStrings.Lookup(1334790), 0, layout)
      End Select
      Exit Sub
  End If

  If passData.ApproxUsedForExact = 1 Then
      ' Only indexes 0 to 3 write anything in this branch. Any other index starts no section and
      ' writes nothing.
      Select Case noteIndex
          Case 0
              DisplayModes.NewSection(layout)
              DisplayModes.WriteText(ResourceStrings.Lookup(1464762), 0, layout)
              ' p is turned into text by concatenation, so a halved odd limit such as 1001 shows
              ' as 500.5.
              DisplayModes.WriteText(ResourceStrings.Lookup(1464960) & p & ResourceStrings.Lookup(1464979), 0, layout)
              DisplayModes.WriteText(ResourceStrings.Lookup(1465163), 0, layout)
          Case 1
              DisplayModes.NewSection(layout)
              DisplayModes.WriteText(ResourceStrings.Lookup(1465190) & p & ResourceStrings.Lookup(34051), 0, layout)
              DisplayModes.WriteText(ResourceStrings.Lookup(1335420), 0, layout)
          Case 2
              DisplayModes.NewSection(layout)
              DisplayModes.WriteText(ResourceStrings.Lookup(1465380) & p & ResourceStrings.Lookup(34051), 0, layout)
              DisplayModes.WriteText(ResourceStrings.Lookup(1335635), 0, layout)
          Case 3
              DisplayModes.NewSection(layout)
              DisplayModes.WriteText(ResourceStrings.Lookup(1449533), 0, layout)
              DisplayModes.WriteText(ResourceStrings.Lookup(1465584) & p & ResourceStrings.Lookup(1335913), 0, layout)
          Case Else
      End Select

      Exit Sub
  End If


  'If not approximating
  Select Case noteIndex
      Case 0
          DisplayModes.NewSection(layout)
          DisplayModes.WriteText(ResourceStrings.Lookup(1449735), 0, layout)
          ' Extra lines follow only when SolveFor is 1 or 5. Other SolveFor values print just the
          ' first line.
          If passData.SolveFor = 1 Then
              DisplayModes.WriteText(ResourceStrings.Lookup(1465609), 0, layout)
              DisplayModes.WriteText(ResourceStrings.Lookup(1336258), 0, layout)
          ElseIf passData.SolveFor = 5 Then
              DisplayModes.WriteText(ResourceStrings.Lookup(1465819), 0, layout)
              DisplayModes.WriteText(ResourceStrings.Lookup(1466029), 0, layout)
              DisplayModes.WriteText(ResourceStrings.Lookup(1466241), 0, layout)
          End If
      ' Indexes above 2 match no case, so nothing is written for them.
      Case 1
          DisplayModes.NewSection(layout)
          DisplayModes.WriteText(ResourceStrings.Lookup(1449919), 0, layout)
      Case 2
          DisplayModes.NewSection(layout)
          DisplayModes.WriteText(ResourceStrings.Lookup(1450075), 0, layout)
  End Select
End Sub
End  Module
