' Builds scatter-plot forms for a report from _dataPoints entries 1 through Order, with one plot
' for group 1 and one for group 2. It then writes the accumulated sections and an optional
' footnote. A first pass counts the points in each group so the parameter and row arrays can be
' sized. A second pass writes two rows per point, putting its AvgBrain value at X=1 and its
' StDevMri value at X=2. Settings come from Tags(43), Tags(44) and StringTable2. The [Step] value
' passed to each ShowScatterPlot call decides whether WriteSections runs afterwards.
Option Strict Off
Option Explicit On

Namespace Charting
    Partial Friend NotInheritable Class ReportBuilder8

        ''' <summary>
        ''' Output the plot array if used for the graph data
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub BuildPlotForms()
            ' With no data points there is nothing to count or plot, so no sections or footnote
            ' are written either.
            If (Order < 1) Then Exit Sub

            ' Only indexes 1 and 2 are used, one counter per group; index 0 stays zero.
            Dim GroupArray() As Integer = {0, 0, 0}
            Dim SPInParms As ChartStructures.SpInParmsType
            Dim OutArray() As ChartStructures.PlotArrayType

            For Stride = 1 To Order
                If _dataPoints(Stride).Group = 1 Then
                    GroupArray(1) = GroupArray(1) + 1
                Else
                    GroupArray(2) = GroupArray(2) + 1
                End If
            Next Stride

            [Step] = 0 'Initialize between output of multiple groups
            Dim Group, GroupCount As Integer
            GroupCount = 0
            For Group = 1 To 2
                SPInParms.Formtype = BRAVATRO.Enums._FormType.ScatPlotFrm1
                SPInParms.VariableLabels = _variableLabels
                SPInParms.EditInteractive = CInt(Tags(44).MessageLabel(0))
                SPInParms.Overlay = 0
                SPInParms.NumGroups = GroupArray(Group)
                ' GroupName is filled from index 1 up to the point count, so index 0 is left
                ' empty.
                ReDim SPInParms.GroupName(GroupArray(Group))
                SPInParms.Labels.XVar = StringTable2.GetText(738891)
                SPInParms.Labels.YVar = StringTable2.GetText(713083)
                SPInParms.Labels.T = StringTable2.GetText(868400) + Group.ToString
                SPInParms.DataLabelVar = 0
                SPInParms.Labels.X = SPInParms.Labels.XVar
                SPInParms.Labels.Y = SPInParms.Labels.YVar
                SPInParms.Labels.T1 = ""
                SPInParms.Labels.T2 = ""
                SPInParms.Labels.G = StringTable2.GetText(814464)
                SPInParms.OutMsg = SPInParms.Labels.T
                SPInParms.Labels.XVarDataType = ValueModule.DataKind.Ascending2
                SPInParms.Labels.YVarDataType = ValueModule.DataKind.Ascending2

                With Tags(43)
                    SPInParms.PlotSubType = .PlotTypeSub
                    SPInParms.ShowRadiusPct = .ShowRadiusPct
                    SPInParms.ShowAlpha = .ShowAlpha
                    SPInParms.ShowNoInt = .ShowNoInt
                End With
                ' Each point takes two rows, so a group of 3 points needs 6 rows in OutArray
                ' (indexes 1 to 6).
                SPInParms.NumRows = GroupArray(Group) * 2
                ReDim OutArray(SPInParms.NumRows)
                ' Tolerance serves as the running 1-based row index for the current group, reset
                ' for each group along with GroupCount.
                Tolerance = 0.0
                GroupCount = 0

                For Stride = 1 To Order
                    If (_dataPoints(Stride).Group = Group) Then
                        ' Point k of the group fills rows 2k-1 and 2k. For example, the second
                        ' point fills row 3 (X=1, AvgBrain) and row 4 (X=2, StDevMri).
                        Tolerance = Tolerance + 1 : GroupCount = GroupCount + 1
                        SPInParms.GroupName(GroupCount) = _dataPoints(Stride).Variable.ToString()
                        OutArray(CInt(Tolerance)).Text = _dataPoints(Stride).Variable.ToString()
                        OutArray(CInt(Tolerance)).W = 1
                        OutArray(CInt(Tolerance)).F = 1
                        OutArray(CInt(Tolerance)).X = 1
                        OutArray(CInt(Tolerance)).Y = _dataPoints(Stride).AvgBrain
                        ' Both rows of a point carry the same GroupCount, so each point forms its
                        ' own series in the plot.
                        OutArray(CInt(Tolerance)).Group = GroupCount
                        Tolerance = Tolerance + 1
                        OutArray(CInt(Tolerance)).Text = _dataPoints(Stride).Variable.ToString
                        OutArray(CInt(Tolerance)).W = 1 : OutArray(CInt(Tolerance)).F = 1 : OutArray(CInt(Tolerance)).X = 2
                        OutArray(CInt(Tolerance)).Y = _dataPoints(Stride).StDevMri
                        OutArray(CInt(Tolerance)).Group = GroupCount
                    End If
                Next Stride
                ' A group with no matching points leaves Tolerance at 0, so no empty plot is
                ' shown. NumRows is reset to the number of rows actually filled.
                If (Tolerance > 0) Then
                    SPInParms.NumRows = CInt(Tolerance)
                    ChartHelpers.ShowScatterPlot(SPInParms, OutArray, [Step], Legends, Tags(43).MessageLabel(0), Panel)
                End If
            Next Group

            ' [Step] is reset to 0 before the loop, and in this method it is changed only through
            ' the ShowScatterPlot calls.
            If ([Step] > 0) Then
                Report.FirstSectionTitle = 1
                ReportPrinter.WriteSections([Step], StringTable2.GetText(770335), 22, 22, 9, Legends, Direction, Notes, _rulers, _sectionLists, Report)
            End If
            ' The footnote is added only when both cells hold statistics and _footnoteFlag is set.
            If (Cells(1).Stats.Count > 0) And (Cells(2).Stats.Count > 0) And (_footnoteFlag <> 0) Then
                ' The footnote is a single entry at index 1, built by joining consecutive
                ' string-table texts in order.
                ReDim _footnotes(1)
                _footnotes(1) = StringTable2.GetText(868469)
                _footnotes(1) = _footnotes(1) + StringTable2.GetText(868697)
                _footnotes(1) = _footnotes(1) + StringTable2.GetText(868987)
                _footnotes(1) = _footnotes(1) + StringTable2.GetText(869052)
                _footnotes(1) = _footnotes(1) + StringTable2.GetText(869204)
                _footnotes(1) = _footnotes(1) + StringTable2.GetText(869390)
                _footnotes(1) = _footnotes(1) + StringTable2.GetText(869602)
                _footnotes(1) = _footnotes(1) + StringTable2.GetText(869770)
                _footnotes(1) = _footnotes(1) + StringTable2.GetText(870004)
                _footnotes(1) = _footnotes(1) + StringTable2.GetText(870200)
                _footnotes(1) = _footnotes(1) + StringTable2.GetText(870350)
                ' The footnote section is written against the first ruler, then the report is
                ' committed.
                RulerReport2.WriteTitleSection(0, StringTable2.GetText(870433), 0, 7, _footnotes, 1, 1, _rulers(1), "", Report)
                ReportPrinter.Commit(Report)
            End If
        End Sub
    End Class
End Namespace
