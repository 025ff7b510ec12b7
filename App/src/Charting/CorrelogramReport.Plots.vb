' Builds a report's coefficient table and its plots. InitializeLayout writes the two header rows
' and sets the AR and MA totals, and BuildLinePoints calls it first and then writes one row per
' coefficient with its estimate, standard error, z ratio and two-sided p-value. FillGroupTable
' stores the current iteration's values in one column of Covariance. The two plot methods fill
' line data from class-level arrays, skip the -1.7E+308 missing-value marker, and draw into Panel.
' WritePictureSection then writes the picture pages when RowCount is above zero.
Imports System.Math
Imports System.Drawing.Printing
Imports Nevron.Chart
Imports Nevron.Chart.WinForm
Imports FarPoint.Win.Spread


Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.Chart


Namespace Charting
Partial Friend NotInheritable Class CorrelogramReport

#Region "  Block K  "
    ''' <summary>
    ''' Ordinal holds the MA total and EndIndex the AR total, and both bound the loops in
    ''' BuildLinePoints. For example, ArOrder 2, SeasonalArOrder 1 and MaOrder 1 give EndIndex 3,
    ''' Ordinal 1 and ReportStyle 3 + 1 + 3 = 7.
    ''' </summary>
    Private Sub InitializeLayout()
        'Temp totals
        Ordinal = MaOrder + SeasonalMaOrder
        EndIndex = ArOrder + SeasonalArOrder

        Dim RowFirst As Integer
        Dim RowFinal As Integer
        'Number of columns of data in table
        ReportSettings.LayoutSettings.ReportStyle = 3 + _
            Ordinal + _
            EndIndex


        'Sets the contents for the Heading
        'First Header
        With Document
            ' The title ruler is set on Document before PrintReport so the heading uses it.
            .TitleRuler = Rulers(6)
        End With

        ReportPrinter.PrintReport(Document)

        ReportPrinter.ApplyTabsToSelection(Rulers(1), Document)   'Formatting

        ReportPrinter.SetPosition(Document, 1, 1)

        'Titles - must at least have titles in the header - added title section always on
        Document.FirstSectionTitle = 1

        'Print Titles
        ReportPrinter.WriteTitle(" TABLE OF CONTENTS", 0, Document)

        RowFirst = 124 : RowFinal = 8
        ReportPrinter.AddSection(RowFirst, RowFinal, RunLength, Sections)

        'Second Header
        ReportPrinter.SetPosition(Document, 0, 0)

        ReportPrinter.ApplyTabsToSelection(Rulers(8), Document)

        ReportPrinter.SetPosition(Document, 1, 1)

        ' Each heading cell is a text and width pair, and width 0 is passed for all five columns;
        ' these two calls form a two-line column heading.
        ReportPrinter.WriteCell(" N ", 0, " N ", 0, "", 0, "SI(M)¦English(E)", 0, "Rev.", 0, Document)
        ReportPrinter.WriteCell(" No. ", 0, "Test Name or", 0, "Special", 0, "Table", 0, "Page", 0, Document)

        'Return to defaults
        ReportPrinter.SetPosition(Document, 0, 0)

    End Sub


#End Region

#Region "  Block 1  "
    ''' <summary>
    ''' Rows come out in a fixed order: AR, then seasonal AR, then MA, then seasonal MA.
    ''' DiagonalRoots is read by position, with AR entries at 1 to EndIndex and MA entries after
    ''' them, so it needs at least EndIndex + Ordinal entries.
    ''' </summary>
    Private Sub BuildLinePoints()
        InitializeLayout()

        For Bucket = 1 To EndIndex

            If Bucket <= ArOrder Then
                StartIndex = Bucket
                SegmentCount = 1

                Estimate = ArCoefficients(Bucket)
                StandardError = DiagonalRoots(Bucket)

                Comment = "Table X2.1-" & CStr(StartIndex) & " "

            Else
                ' Rows after ArOrder restart at 1 for SeasonalArCoefficients, so SeasonalArCoefficients needs at least SeasonalArOrder
                ' entries.
                StartIndex = Bucket - ArOrder
                SegmentCount = SeasonalPeriod
                Estimate = SeasonalArCoefficients(StartIndex)
                StandardError = DiagonalRoots(Bucket)

                Comment = "Table X2.2-" & CStr(StartIndex) & " "
            End If

            If StartIndex > 0 Then
                ' A zero or negative standard error gives a z ratio and p-value of 0 rather than a
                ' division.
                If StandardError > 0 Then
                    ' Worked example: Estimate 0.36 and StandardError 1 give ArZRatio 0.36, normal CDF 0.641, so
                    ' ArPValue is 2 * (1 - 0.641) = 0.719.
                    ArZRatio = Estimate / StandardError
                    ArPValue = 2 * (1 - MathHelper2.StandardNormalCdf(Abs(ArZRatio)))
                Else
                    ArZRatio = 0
                    ArPValue = 0
                End If
            End If
            ' Estimate and standard error go to the cell unformatted, while the z ratio is written
            ' in exponent form with three digits and the p-value with three decimals.
            ReportPrinter.WriteCell(Comment, 0, Estimate, CellWidth, StandardError, CellWidth, FormatHelpers.FormatNumber(ArZRatio, "e3"), CellWidth, FormatHelpers.FormatNumber(ArPValue, "F3"), CellWidth, Document)

        Next

        ' This loop follows the AR loop, but labels its rows X3 and reads MA coefficient arrays.
        For Bucket = 1 To Ordinal

            If Bucket <= MaOrder Then
                Mode = Bucket
                Stage = 1

                MaEstimate = MaCoefficients(Bucket)
                ' Adding EndIndex moves past the AR entries in DiagonalRoots. With EndIndex 3, the
                ' first MA row reads DiagonalRoots(4).
                MaStandardError = DiagonalRoots(Bucket + EndIndex)

                Caption = "Table X3.1-" & CStr(Mode) & " "

            Else
                Mode = Bucket - MaOrder
                Stage = SeasonalPeriod
                MaEstimate = SeasonalMaCoefficients(Mode)
                MaStandardError = DiagonalRoots(Bucket + EndIndex)

                Caption = "Table X3.2-" & CStr(Mode) & " "
            End If

            If MaStandardError > 0 Then

                MaZRatio = MaEstimate / MaStandardError
                MaPValue = 2 * (1 - MathHelper2.StandardNormalCdf(Abs(MaZRatio)))

            Else
                MaZRatio = 0
                MaPValue = 0
            End If
            ReportPrinter.WriteCell(Caption, 0, MaEstimate, CellWidth, MaStandardError, CellWidth, FormatHelpers.FormatNumber(MaZRatio, "e3"), CellWidth, FormatHelpers.FormatNumber(MaPValue, "F3"), CellWidth, Document)

        Next

        ' The table is committed only after both loops have written every row.
        ReportPrinter.Commit(Document)

    End Sub
#End Region

#Region "  Block 3  "

    ''' <summary>
    ''' Column IterationIndex + 1 receives this iteration's values. Row 0 gets Gamma, row 1 gets
    ''' ResultValue, and rows 2 to 5 get coefficients in AR, seasonal AR, MA, seasonal MA order.
    ''' </summary>
    Private Sub FillGroupTable()
        'Assign values to AvgData's first column
        Covariance(0, IterationIndex + 1) = Gamma
        Covariance(1, IterationIndex + 1) = ResultValue

        ' Index is shared by all four loops, so each loop continues the row count where the
        ' previous one stopped.
        Index = 0
        ' Index stops at 4, so at most four values fill rows 2 to 5 across all four loops. Once
        ' full, each later loop exits on its first pass. With ArOrder 3 and SeasonalArOrder 2, three
        ' medians and one mean are stored.
        For Bucket = 1 To ArOrder
            Index = Index + 1
            If Index > 4 Then Exit For
            Covariance(Index + 1, IterationIndex + 1) = ArCoefficients(Bucket)
        Next

        For Bucket = 1 To SeasonalArOrder
            Index = Index + 1
            If Index > 4 Then Exit For
            Covariance(Index + 1, IterationIndex + 1) = SeasonalArCoefficients(Bucket)
        Next

        For Bucket = 1 To MaOrder
            Index = Index + 1
            If Index > 4 Then Exit For
            Covariance(Index + 1, IterationIndex + 1) = MaCoefficients(Bucket)
        Next

        For Bucket = 1 To SeasonalMaOrder
            Index = Index + 1
            If Index > 4 Then Exit For
            Covariance(Index + 1, IterationIndex + 1) = SeasonalMaCoefficients(Bucket)
        Next

    End Sub


    Private Sub BuildLinePlot()

        Dim LabelSub As ChartStructures.LabelSubstitutesType

        Dim PlotData() As ChartStructures.LinePlotLineDataType
        Dim i As Integer

        Try
            ReDim PlotData(2)
            For i = 1 To 2
                PlotData(i).NumGroups = 1
                ReDim PlotData(i).Groups(1)
            Next

            [Variant] = 24
            Precision = 25

            For LastIndex = 1 To SeriesLength
                If UseLog = 0 Then
                    ObservedValue = Samples(LastIndex)
                ElseIf Samples(LastIndex) = -1.7E+308 Then
                    ObservedValue = -1.7E+308
                Else
                    ObservedValue = 10 ^ (Samples(LastIndex))
                End If
                ' Begin 0 uses Indices for x, and any other value uses RankValues.
                If Begin = 0 Then
                    PlotX = Indices(LastIndex)
                Else
                    PlotX = RankValues(LastIndex)
                End If
                If ObservedValue <> -1.7E+308 Then
                    KMPlotHelpers.AddDataPoint(PlotX, ObservedValue, PlotData(1).Groups(1))
                    KMPlotHelpers.AddDataPoint(PlotX, ObservedValue, PlotData(2).Groups(1))

                End If
            Next

            ' This loop reads Forecasts, LowerLimits and UpperLimits up to Position2, so each needs that
            ' many entries.
            For InnerIndex = SeriesLength + 1 To Position2
                If Forecasts(InnerIndex) <> -1.7E+308 Then
                    If Begin = 0 Then
                        PlotX = Indices(InnerIndex)
                    Else
                        PlotX = RankValues(InnerIndex)
                    End If

                    KMPlotHelpers.AddDataPoint(PlotX, Forecasts(InnerIndex), LowerLimits(InnerIndex), UpperLimits(InnerIndex), -1, PlotData(1).Groups(1))

                End If
            Next

            'Draw it!
            LabelSub.Y = Header
            LabelSub.X = "SSDI, 10%"
            LabelSub.T = "Plot of " & LabelSub.Y

            ' The x extent is the larger of the observed and forecast lengths, so forecasts past
            ' the observed data stay on the axis.
            KMPlotHelpers.Render(KMPlotHelpers.PlotKind.DualGroupPlain, MathHelper.Larger(SeriesLength, Position2), _
                PlotData, LabelSub, _
                [Variant], Precision, RowCount, Keys, Entries, Panel)

        Catch ex As Exception
            ' Any exception only sets ErrorMessage, so the plot is left undrawn and the report
            ' goes on.
            ErrorMessage = "Table X2.1 plot generation failed. "
        End Try
    End Sub


    ''' <summary>
    ''' Plots Correlations against lags 1 to MaxLag as a single line, so Correlations needs at least
    ''' MaxLag entries.
    ''' </summary>
    Private Sub BuildSummaryPlot()
        Dim LabelSub As ChartStructures.LabelSubstitutesType

        Dim PlotData() As ChartStructures.LinePlotLineDataType

        Try
            ReDim PlotData(1)
            PlotData(1).NumGroups = 1
            ReDim PlotData(1).Groups(1)

            [Variant] = 28
            Precision = 29

            'Graph 2
            For LastIndex = 1 To MaxLag
                KMPlotHelpers.AddDataPoint(LastIndex, Correlations(LastIndex), PlotData(1).Groups(1))
            Next

            LabelSub.M = "Surface Texture"
            LabelSub.T2 = LabelSub.M
            LabelSub.Y = "Relative Total Surface Energy, kN/m"
            LabelSub.T = LabelSub.Y & " vs. " & LabelSub.M
            LabelSub.X = "Surface Texture"
            KMPlotHelpers.Render(KMPlotHelpers.PlotKind.SingleGroupCentered, MaxLag, _
                PlotData, LabelSub, _
                [Variant], Precision, ColumnCount, Titles, Entries, Panel)


        Catch ex As Exception
            ' As in BuildLinePlot, a failure only records the message.
            ErrorMessage = "Plot of TP105 Table 22 generation failed. "
        End Try
    End Sub


    ''' <summary>
    ''' Pending output is committed before the picture pages are written. PictureSizeFlag is 0 when
    ''' Quota is 0 and 1 for any other Quota.
    ''' </summary>
    Private Sub WritePictureSection()
        If RowCount > 0 Then   'If any pages exist
            ReportPrinter.Commit(Document)

            If Quota = 0 Then
                Document.PictureSizeFlag = 0
            Else
                Document.PictureSizeFlag = 1
            End If

            'Titles - must at least have titles in the header - added title section always on
            Document.FirstSectionTitle = 1

            ' _labels(30) is passed as the section label together with the whole _labels array,
            ' Rulers, Sections and the RowCount pages.
            ReportPrinter.WriteSections(RowCount, _labels(30), _
                                30, _
                                30, _
                                7, Keys, RunLength, _
                                _labels, Rulers, _
                                Sections, Document)

        End If
    End Sub
#End Region

End Class
End Namespace
