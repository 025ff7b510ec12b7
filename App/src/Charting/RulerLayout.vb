' Fills two ruler records with stop positions spaced at a fixed step. Each setting is read from
' the first data value of an entry in the variable array, at an index the caller passes. Both subs
' clear the rulers and read start, step, offset and limit values, falling back to defaults for
' non-positive input. They then count how many steps fit under the limit and write a style and a
' scaled position for each stop. They differ only in how the limit is chosen when none is given,
' and both store the limit they used in ReportSettings.LastMajorRange.
Namespace Charting
Module RulerLayout
    ''' <summary>
    ''' Indexes klz, yes, i1auto and ixuauto are read unconditionally, so each must point at an
    ''' entry of Test with data. i1set and ixuset are read only when positive; otherwise the
    ''' matching mode stays 0.
    ''' </summary>
    Public Sub LayoutRulers(ByRef klz As Integer, ByRef yes As Integer, ByRef i1auto As Integer, ByRef ixuauto As Integer, ByRef i1set As Integer, ByRef ixuset As Integer, ByRef rulerauto As PlotData.RulerType, ByRef rulerset As PlotData.RulerType, ByRef Test As PlotData.VariableInfo())

        Dim x0_pri, x1_pri As Integer
        Dim minor_y0, minor_y1, major_x0, textinttest As Single
        Dim intdd, i, intcnt As Integer

        'resets the ruler
        ReportPrinter.ClearRuler(rulerauto)
        ReportPrinter.ClearRuler(rulerset)

        ' Declared as Object, so arithmetic and comparisons on its slots are late-bound. Slots 2
        ' to 13 carry the stop positions.
        Dim intervals(13) As Object

        If i1set > 0 Then x0_pri = CInt(Test(i1set).Data(0))

        If ixuset > 0 Then x1_pri = CInt(Test(ixuset).Data(0))

        'minor range
        minor_y1 = CSng(MathHelper.ReadDouble(Test(i1auto).Data(0)))
        ' A zero or negative step falls back to 1.0, so the series below always rises.
        If minor_y1 <= 0 Then minor_y1 = 1.0F

        If (x0_pri = 0) Or (x1_pri = 0) Then

            textinttest = minor_y1

        Else

            textinttest = minor_y1

        End If

        'minor scale start
        minor_y0 = CSng(MathHelper.ReadDouble(Test(ixuauto).Data(0)))

        ' This offset is added only to rulerset positions in its style-4 case.
        If minor_y0 <= 0 Then minor_y0 = 0.15F

        'major range
        major_x0 = CSng(MathHelper.ReadDouble(Test(yes).Data(0)))

        ' With no usable limit, one is picked from page orientation and view. An orientation or
        ' view not listed leaves the limit non-positive, so the count loop adds no stops.
        If major_x0 <= 0 Then

            Select Case ReportSettings.PageOrientation

                Case ReportPrinter.Orientation2.Portrait

                    Select Case ReportSettings.PageView

                        Case ReportPrinter.ViewKind.PageLayout

                            major_x0 = 6.3F

                        Case ReportPrinter.ViewKind.Normal, ReportPrinter.ViewKind.Draft

                            major_x0 = 6.5F

                    End Select

                Case ReportPrinter.Orientation2.Landscape

                    Select Case ReportSettings.PageView

                        Case ReportPrinter.ViewKind.PageLayout

                            major_x0 = 9.7F

                        Case ReportPrinter.ViewKind.Draft

                            major_x0 = 12

                        Case ReportPrinter.ViewKind.Normal

                            major_x0 = 9

                    End Select

            End Select

        End If

        ' Stored after any fallback, so the recorded limit is the one actually used.
        ReportSettings.LastMajorRange = major_x0

        intervals(2) = MathHelper.ReadDouble(Test(klz).Data(0))

        ' Start of the first stop; non-positive input falls back to 1.5.
        If intervals(2) <= 0 Then

            intervals(2) = 1.5

        End If

        intervals(1) = 0.5

        intcnt = 2

        intdd = 2

        ' Builds slots 3 to 13 as an arithmetic series and counts in intdd each slot that stays at
        ' or under the limit. textinttest always equals the step, so the test compares the new
        ' slot itself. Example: start 1.5, step 1, limit 6.5 counts slots up to 6.5 at slot 7, so
        ' intdd is 7.
        For i = 3 To 13

            intervals(i) = intervals(i - 1) + minor_y1

            intcnt = intcnt + 1

            If intervals(i - 1) + textinttest <= major_x0 Then intdd = intdd + 1

        Next

        ' Slot 2 is always a stop, so there are intdd - 1 stops, at most 12, and both rulers get
        ' the same count.
        rulerauto.NumItems = intdd - 1
        rulerset.NumItems = intdd - 1

        'styles for minor and major range up down left right
        For i = 2 To intdd

            ' Shifts each stop back half a unit, so the example's 1.5 to 6.5 becomes 1.0 to 6.0. A
            ' slot at or under 0.5 is left as is.
            If intervals(i) > 0.5 Then intervals(i) = intervals(i) - 0.5

            ' Stop i lands at index i - 2, filling indexes 0 to NumItems - 1. Mode 0 gives style 1
            ' and any other mode gives style 2, with the same position either way.
            Select Case x0_pri

                Case 0

                    rulerauto.Style(i - 2) = 1

                    ' Positions scale by 1450 per unit, so 1.0 becomes 1450. Values of 23 or more
                    ' are clamped to 32625, which is 22.5 times 1450.
                    If intervals(i) < 23 Then

                        rulerauto.TB(i - 2) = CInt(intervals(i) * 1450)

                    Else

                        rulerauto.TB(i - 2) = 32625

                    End If

                Case Else

                    rulerauto.Style(i - 2) = 2

                    If intervals(i) < 23 Then

                        rulerauto.TB(i - 2) = CInt(intervals(i) * 1450)

                    Else

                        rulerauto.TB(i - 2) = 32625

                    End If

            End Select

            ' Modes 0 and 1 mirror rulerauto. Any other mode uses style 4 and moves the stop right
            ' by the offset.
            Select Case x1_pri

                Case 0

                    rulerset.Style(i - 2) = 1

                    If intervals(i) < 23 Then

                        rulerset.TB(i - 2) = CInt(intervals(i) * 1450)

                    Else

                        rulerset.TB(i - 2) = 32625

                    End If

                Case 1

                    rulerset.Style(i - 2) = 2

                    If intervals(i) < 23 Then

                        rulerset.TB(i - 2) = CInt(intervals(i) * 1450)

                    Else

                        rulerset.TB(i - 2) = 32625

                    End If

                Case Else

                    rulerset.Style(i - 2) = 4

                    If intervals(i) < 23 Then

                        ' Example: 1.0 plus offset 0.15 gives 1667.5 before CInt, which rounds
                        ' half to even, giving 1668. The clamp test looks at the position before
                        ' the offset is added.
                        rulerset.TB(i - 2) = CInt((intervals(i) + minor_y0) * 1450)

                    Else

                        rulerset.TB(i - 2) = 32625

                    End If

            End Select

        Next

    End Sub

    ''' <summary>
    ''' Same computation as LayoutRulers except for how the fallback limit is chosen.
    ''' </summary>
    Public Sub LayoutRulersWithDefaults(ByRef klz As Integer, ByRef yes As Integer, ByRef i1auto As Integer, ByRef ixuauto As Integer, ByRef i1set As Integer, ByRef ixuset As Integer, ByRef rulerauto As PlotData.RulerType, ByRef rulerset As PlotData.RulerType, ByRef Test As PlotData.VariableInfo())

        Dim x0_pri, x1_pri As Integer
        Dim minor_y0, minor_y1, major_x0, textinttest As Single
        Dim intdd, i, intcnt As Integer

        'resets the ruler
        ReportPrinter.ClearRuler(rulerauto)
        ReportPrinter.ClearRuler(rulerset)

        Dim intervals(13) As Object

        If i1set > 0 Then x0_pri = CInt(Test(i1set).Data(0))

        If ixuset > 0 Then x1_pri = CInt(Test(ixuset).Data(0))

        'minor range
        minor_y1 = CSng(MathHelper.ReadDouble(Test(i1auto).Data(0)))

        If minor_y1 <= 0 Then minor_y1 = 1.0F

        If (x0_pri = 0) Or (x1_pri = 0) Then

            textinttest = minor_y1

        Else

            textinttest = minor_y1

        End If

        'minor scale start
        minor_y0 = CSng(MathHelper.ReadDouble(Test(ixuauto).Data(0)))

        If minor_y0 <= 0 Then minor_y0 = 0.15F

        'major range
        major_x0 = CSng(MathHelper.ReadDouble(Test(yes).Data(0)))

        If major_x0 <= 0 Then

            ' The fallback comes from MatrixPrinter.DefaultMajorRange, which is passed True only
            ' when both modes equal 1. Page orientation and view are not consulted here.
            major_x0 = MatrixPrinter.DefaultMajorRange((x0_pri = 1) And (x1_pri = 1))

        End If

        ReportSettings.LastMajorRange = major_x0

        intervals(2) = MathHelper.ReadDouble(Test(klz).Data(0))

        If intervals(2) <= 0 Then

            intervals(2) = 1.5

        End If

        intervals(1) = 0.5

        intcnt = 2

        intdd = 2

        For i = 3 To 13

            intervals(i) = intervals(i - 1) + minor_y1

            intcnt = intcnt + 1

            ' As above, intdd ends as 2 plus the number of slots at or under the limit.
            If intervals(i - 1) + textinttest <= major_x0 Then intdd = intdd + 1

        Next

        rulerauto.NumItems = intdd - 1
        rulerset.NumItems = intdd - 1

        'styles for minor and major range up down left right
        For i = 2 To intdd

            If intervals(i) > 0.5 Then intervals(i) = intervals(i) - 0.5

            Select Case x0_pri

                Case 0

                    rulerauto.Style(i - 2) = 1

                    If intervals(i) < 23 Then

                        rulerauto.TB(i - 2) = CInt(intervals(i) * 1450)

                    Else

                        rulerauto.TB(i - 2) = 32625

                    End If

                Case Else

                    rulerauto.Style(i - 2) = 2

                    If intervals(i) < 23 Then

                        rulerauto.TB(i - 2) = CInt(intervals(i) * 1450)

                    Else

                        rulerauto.TB(i - 2) = 32625

                    End If

            End Select

            ' Same mode rules as in LayoutRulers: 0 gives style 1, 1 gives style 2, and others
            ' give style 4 with the offset.
            Select Case x1_pri

                Case 0

                    rulerset.Style(i - 2) = 1

                    If intervals(i) < 23 Then

                        rulerset.TB(i - 2) = CInt(intervals(i) * 1450)

                    Else

                        rulerset.TB(i - 2) = 32625

                    End If

                Case 1

                    rulerset.Style(i - 2) = 2

                    If intervals(i) < 23 Then

                        rulerset.TB(i - 2) = CInt(intervals(i) * 1450)

                    Else

                        rulerset.TB(i - 2) = 32625

                    End If

                Case Else

                    rulerset.Style(i - 2) = 4

                    If intervals(i) < 23 Then

                        ' The offset is added before scaling, so 0.15 adds about 217 to each
                        ' position.
                        rulerset.TB(i - 2) = CInt((intervals(i) + minor_y0) * 1450)

                    Else

                        rulerset.TB(i - 2) = 32625

                    End If

            End Select

        Next

    End Sub

End Module
End Namespace
