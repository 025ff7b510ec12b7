' Turns the two-way table of numbers in X, indexed by an LVL2T level and an LVL1T level, into
' bar-chart input and hands it to BarChartRenderer for display. Run stores the records, panel and
' mode in fields and then calls one of two builders, so those fields are set before either builder
' reads them. The side-by-side builder shows one plot per level of one factor, while the iterated
' builder packs every cell into a single grouped plot. BEN picks the outer factor in both, and a
' failure in either builder is reported only through errorMessage.
Namespace Charting
Friend NotInheritable Class PlotDataBuilder2

    Private runBy As Integer
    Private sectionCount As Integer
    Private obsIndex As Integer
    Private ret1 As Integer
    Private NLV2 As Integer
    Private zeroCount As Integer
    Private reportWriter As PlotData.HeType
    Private varInfo As ImportSettings.VarInfoType
    Private sectionList() As PlotData.SectionListType
    Private errorMessage As String
    Private BEN As Integer
    Private messages() As String
    Private NLV1 As Integer
    Private BYF As Integer
    Private factorList1() As StatisticalTypes.FactorType
    Private factorList2() As StatisticalTypes.FactorType
    Private caption As String
    Private BYT As String
    Private rulers() As PlotData.RulerType
    Private labelsExtra() As String
    Private validRowsCount As Integer
    Private valueA As ValueModule.ValueType
    Private valueB As ValueModule.ValueType
    Private stateObject As Object
    ''' <summary>
    ''' Cell values, read as X(LVL2T level, LVL1T level), both counted from 1; index 0 of each
    ''' dimension is never read here.
    ''' </summary>
    Private X(,) As Double
    Private LVL2T() As String
    Private LVL1T() As String
    Private F1ListBox As Integer
    Private FWho As Integer
    Private I4PLOT As BoxPlotModule.BoxPlotInStructure
    Private dataRecords() As PlotData.VariableInfo
    Private panel As BRAVATRO.PanelFrm
    Private Who As BRAVATRO.Enums._FormType
    Private _plotKind As BarChartRenderer.PlotKind
    Private WQ As String

#Region "Side-by-Side Plot"
    Private Sub RunSideBySidePlot()

        Try
            ' Records 6 and 7 of dataRecords are read through these indexes, so the array needs at
            ' least eight entries; the first F70_RunBy entry of record 7 is converted to Integer
            ' for EditInteractive and for every dialog call.
            FWho = 6
            F1ListBox = 7
            I4PLOT.SPL.EditInteractive = CInt(dataRecords(F1ListBox).F70_RunBy(0))

            ' With BEN = 0 there is one plot per LVL2T level, each with NLV1 bars; otherwise there
            ' is one per LVL1T level with NLV2 bars. For example, NLV1 = 3 and NLV2 = 2 with BEN =
            ' 0 gives two dialogs of three bars each.
            If BEN = 0 Then
                For I1 = 1 To NLV2
                    ' Declared inside the loop, so each plot gets a fresh array sized 0..NLV1; the
                    ' 1-based level index maps straight onto Y and Y(0) stays 0.
                    Dim Y(NLV1) As Double
                    For J1 = 1 To NLV1
                        Y(J1) = X(I1, J1)
                    Next J1
                    ' I4PLOT is refilled on each pass before its dialog, and the title joins WQ, a
                    ' table text and the current level name.
                    BarChartRenderer.InitSingleFactorData(NLV1, Y, LVL1T, StringTable2.GetText(403011), LVL2T(I1), WQ + StringTable2.GetText(268544) + LVL2T(I1), "", I4PLOT)
                    BarChartRenderer.ConfigurePlotAndShowDialog(Who, _plotKind, validRowsCount, I4PLOT, ret1, labelsExtra, dataRecords(FWho).F70_RunBy(0), CInt(dataRecords(F1ListBox).F70_RunBy(0)), panel, True)
                Next I1
            Else
                For J1 = 1 To NLV1
                    Dim Y(NLV2) As Double
                    For I1 = 1 To NLV2
                        Y(I1) = X(I1, J1)
                    Next I1
                    ' The axis label falls back to a table text when BYF is not positive.
                    BarChartRenderer.InitSingleFactorData(NLV2, Y, LVL2T, If(BYF > 0, BYT, StringTable2.GetText(505454)), LVL1T(J1), WQ + StringTable2.GetText(268544) + LVL1T(J1), "", I4PLOT)
                    BarChartRenderer.ConfigurePlotAndShowDialog(Who, _plotKind, validRowsCount, I4PLOT, ret1, labelsExtra, dataRecords(FWho).F70_RunBy(0), CInt(dataRecords(F1ListBox).F70_RunBy(0)), panel, True)
                Next J1
            End If

        Catch E As Exception
            ' Any exception ends the loop, so plots after the failing one are not shown.
            errorMessage = StringTable2.GetText(811557) + WQ
        End Try

    End Sub
    ''' <summary>
    ''' Builds a single grouped plot holding all NLV1 × NLV2 cells, one XYData row per cell, with
    ''' rows numbered from 1 through validRowsCount.
    ''' </summary>
    Private Sub IteratedSideBySidePlot()
        Try
            FWho = 6
            F1ListBox = 7

            Dim I As Integer
            Dim J As Integer
            If BEN = 0 Then
                I4PLOT.SPL.NumGroups = NLV2 * NLV1
                I4PLOT.SPL.NumGrp1s = NLV1
                I4PLOT.SPL.NumGrp2s = NLV2
                I4PLOT.SPL.NumRows = I4PLOT.SPL.NumGroups
                ' ReDim discards earlier names; slot 0 of each array is left unused.
                ReDim I4PLOT.SPL.GroupName(I4PLOT.SPL.NumGroups)
                ReDim I4PLOT.SPL.Grp1Name(I4PLOT.SPL.NumGrp1s)
                ReDim I4PLOT.SPL.Grp2Name(I4PLOT.SPL.NumGrp2s)
                validRowsCount = 0
                ReDim I4PLOT.XYData(NLV2 * NLV1)
                For J = 1 To NLV1
                    I4PLOT.SPL.Grp1Name(J) = LVL1T(J)
                    For I = 1 To NLV2
                        validRowsCount += 1
                        I4PLOT.SPL.GroupName(validRowsCount) = LVL2T(I)
                        ' Rewritten with the same text on every J pass, so the repeats are
                        ' harmless.
                        I4PLOT.SPL.Grp2Name(I) = LVL2T(I)
                        With I4PLOT.XYData(validRowsCount)
                            .Grp1 = J
                            .Grp2 = I
                            .Group = validRowsCount
                            .Y = X(I, J)
                            .X = J
                        End With
                    Next I
                Next J
                I4PLOT.SPL.Labels.X = StringTable2.GetText(403011)
                I4PLOT.SPL.Labels.Y = StringTable2.GetText(318728)
                I4PLOT.SPL.Labels.T = WQ
                If BYF > 0 Then I4PLOT.SPL.Labels.G = BYT Else I4PLOT.SPL.Labels.G = StringTable2.GetText(505454)
                ' By now validRowsCount equals NLV2 * NLV1 and gives the dialog its row count.
                BarChartRenderer.ConfigurePlotAndShowDialog(Who, _plotKind, validRowsCount, I4PLOT, ret1, labelsExtra, dataRecords(FWho).F70_RunBy(0), CInt(dataRecords(F1ListBox).F70_RunBy(0)), panel, True)
            Else
                I4PLOT.SPL.NumGroups = NLV2 * NLV1
                I4PLOT.SPL.NumGrp1s = NLV2
                I4PLOT.SPL.NumGrp2s = NLV1
                I4PLOT.SPL.NumRows = I4PLOT.SPL.NumGroups
                ReDim I4PLOT.SPL.GroupName(I4PLOT.SPL.NumGroups)
                ReDim I4PLOT.SPL.Grp1Name(I4PLOT.SPL.NumGrp1s)
                ReDim I4PLOT.SPL.Grp2Name(I4PLOT.SPL.NumGrp2s)
                validRowsCount = 0
                ReDim I4PLOT.XYData(NLV2 * NLV1)
                ' Same loop order as above, but the grouping roles swap: Grp1 and the X position
                ' follow the LVL2T level, so row 3 of the earlier example gets Grp1 = 1, Grp2 = 2
                ' and X = 1, with the same Y = X(1, 2).
                For J = 1 To NLV1
                    I4PLOT.SPL.Grp2Name(J) = LVL1T(J)
                    For I = 1 To NLV2
                        validRowsCount += 1
                        I4PLOT.SPL.GroupName(validRowsCount) = LVL2T(I)
                        I4PLOT.SPL.Grp1Name(I) = LVL2T(I)
                        With I4PLOT.XYData(validRowsCount)
                            .Grp1 = I
                            .Grp2 = J
                            .Group = validRowsCount
                            .Y = X(I, J)
                            .X = I
                        End With
                    Next I
                Next J
                ' The X and G labels swap to match the swapped grouping.
                If BYF > 0 Then I4PLOT.SPL.Labels.X = BYT Else I4PLOT.SPL.Labels.X = StringTable2.GetText(505454)
                I4PLOT.SPL.Labels.Y = StringTable2.GetText(318728)
                I4PLOT.SPL.Labels.T = WQ
                I4PLOT.SPL.Labels.G = StringTable2.GetText(403011)
                BarChartRenderer.ConfigurePlotAndShowDialog(Who, _plotKind, validRowsCount, I4PLOT, ret1, labelsExtra, dataRecords(FWho).F70_RunBy(0), CInt(dataRecords(F1ListBox).F70_RunBy(0)), panel, True)
            End If
        Catch E As Exception
            ' The method returns normally after a failure, so the caller sees it only through
            ' errorMessage.
            errorMessage = StringTable2.GetText(811557) + WQ
        End Try
    End Sub
#End Region


    ''' <summary>
    ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
    ''' the panel, from which the steps read their inputs, and runs the steps the fragments hold.
    ''' PlotNo picks the step in the order the fragment holds them (49: side-by-side plots, 50: the
    ''' iterated plot); ModeNo (0 or 2) is BEN, which factor the plots run over.
    ''' </summary>
    Public Sub Run(ByVal PlotNo As Integer, ByVal ModeNo As Integer, ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
        ' Only the array reference is stored, so the builders read the caller's own elements.
        dataRecords = Records
        panel = Frm
        BEN = ModeNo
        ' Only 49 selects the per-level plots; any other PlotNo, not just 50, goes to the iterated
        ' plot.
        If PlotNo = 49 Then
            RunSideBySidePlot()
        Else
            IteratedSideBySidePlot()
        End If
    End Sub
End Class
End Namespace
