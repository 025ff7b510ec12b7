' Turns a two-factor table of values held in fields (Z, indexed by a GNP2 level and then a Gnp1
' level, both from 1) into bar charts and hands each one to BarChart3DBuilder.OpenChartEditor. Run
' stores the records, panel and Mode, then picks one of two steps. TransposeANOVAVars splits the
' table into one single-factor chart per level of one factor. PrepareXYANOVAVars flattens it into
' one grouped data set of GNP2 × Gnp1 rows. In both steps Mode decides which factor runs along the
' axis, the shared Dx structure is filled, and failures surface only through errorMessage.
Namespace Charting
    Friend NotInheritable Class BoxPlotBuilder
        Dim SerNN As Integer
        Dim sectionCount As Integer
        Dim obsIndex As Integer
        Dim IX As Integer
        Dim GNP2 As Integer
        Dim zeroCount As Integer
        Dim reportWriter As PlotData.HeType
        Dim varInfo As ImportSettings.VarInfoType
        Dim sectionList() As PlotData.SectionListType
        Dim errorMessage As String
        Dim Mode As Integer
        Dim messages() As String
        Dim Gnp1 As Integer
        Dim LN0 As Integer
        Dim factors1() As StatisticalTypes.FactorType
        Dim factors2() As StatisticalTypes.FactorType
        Dim auxLabel As String
        Dim LBL0 As String
        Dim rulers() As PlotData.RulerType
        Dim labelsExtra() As String
        Dim validRowsCount As Integer
        Dim value1 As ValueModule.ValueType
        Dim value2 As ValueModule.ValueType
        Dim state As Object
        ''' <summary>
        ''' Z(n, p) holds the value for level n of the factor labelled by Lty1lab and level p of the
        ''' factor labelled by GRP1LAB; row and column 0 are never read.
        ''' </summary>
        Dim Z(,) As Double
        Dim Lty1lab() As String
        Dim GRP1LAB() As String
        Dim LOf As Integer
        Dim LIf As Integer
        Dim Dx As BoxPlotModule.BoxPlotInStructure
        Dim dataRecords() As PlotData.VariableInfo
        Dim panel As BRAVATRO.PanelFrm
        Dim KLB As BRAVATRO.Enums._FormType
        Dim CallType As BarChartRenderer.PlotKind
        Dim TITX As String

        ''' <summary>
        ''' Every chart reuses Dx, so InitSingleFactorData must run before each OpenChartEditor
        ''' call. With GNP2 = 2 and Gnp1 = 3, Mode 0 opens two charts of three bars each, and any
        ''' other Mode opens three charts of two bars each.
        ''' </summary>
        Private Sub TransposeANOVAVars()
            Dim N As Integer
            Dim Y() As Double
            Dim XL, LI, P As Integer
            Try
                ' Records 6 and 7 supply the SerNN(0) values passed to the editor, and record 7
                ' also sets EditInteractive, which happens in this step only and not in
                ' PrepareXYANOVAVars.
                LIf = 6
                LOf = 7
                Dx.SPL.EditInteractive = dataRecords(LOf).SerNN(0)
                If Mode = 0 Then
                    For N = 1 To GNP2
                        ' ReDim gives a fresh Y for each chart; slot 0 stays unused so that Y(P)
                        ' lines up with the label GRP1LAB(P).
                        ReDim Y(Gnp1)
                        For P = 1 To Gnp1
                            Y(P) = Z(N, P)
                        Next P
                        BarChartRenderer.InitSingleFactorData(Gnp1, Y, GRP1LAB, StringTable2.GetText(403011), Lty1lab(N), TITX + StringTable2.GetText(268544) + Lty1lab(N), "", Dx)
                        BarChart3DBuilder.OpenChartEditor(KLB, CallType, validRowsCount, Dx, IX, labelsExtra, dataRecords(LIf).SerNN(0), dataRecords(LOf).SerNN(0), panel, True)
                    Next N
                    ' Leaving here keeps the Mode 0 charts from being followed by the transposed
                    ' set below.
                    Exit Sub
                End If
                ' Any Mode other than 0 walks the columns instead: each chart holds one Gnp1
                ' level's GNP2 values, labelled by Lty1lab, and the group label falls back to a
                ' string-table text when LN0 is not positive.
                For XL = 1 To Gnp1
                    ReDim Y(GNP2)
                    For LI = 1 To GNP2
                        Y(LI) = Z(LI, XL)
                    Next LI
                    BarChartRenderer.InitSingleFactorData(GNP2, Y, Lty1lab, If(LN0 > 0, LBL0, StringTable2.GetText(505454)), GRP1LAB(XL), TITX + StringTable2.GetText(268544) + GRP1LAB(XL), "", Dx)
                    BarChart3DBuilder.OpenChartEditor(KLB, CallType, validRowsCount, Dx, IX, labelsExtra, dataRecords(LIf).SerNN(0), dataRecords(LOf).SerNN(0), panel, True)
                Next XL
            Catch ex As Exception
                ' An exception anywhere stops the remaining charts; it is only recorded in
                ' errorMessage, with TITX appended, and is not rethrown.
                errorMessage = StringTable2.GetText(811557) + TITX
            End Try

        End Sub

        ''' <summary>
        ''' Both branches produce GNP2 × Gnp1 rows for a single chart and differ only in which
        ''' factor is Grp1 and supplies the X position.
        ''' </summary>
        Private Sub PrepareXYANOVAVars()
            Dim N As Integer
            Dim XL, X2, P As Integer
            Try
                LIf = 6
                LOf = 7
                If Mode = 0 Then
                    Dx.SPL.NumGroups = GNP2 * Gnp1
                    Dx.SPL.NumGrp1s = Gnp1
                    Dx.SPL.NumGrp2s = GNP2
                    Dx.SPL.NumRows = Dx.SPL.NumGroups
                    ReDim Dx.SPL.GroupName(Dx.SPL.NumGroups), Dx.SPL.Grp1Name(Dx.SPL.NumGrp1s), Dx.SPL.Grp2Name(Dx.SPL.NumGrp2s)
                    ' Rows are numbered by validRowsCount in column order: with Gnp1 = 3 and GNP2
                    ' = 2, row 4 is X2 = 2, N = 2, holding Z(2, 2) at X = 2.
                    validRowsCount = 0 : ReDim Dx.XYData(GNP2 * Gnp1)
                    For X2 = 1 To Gnp1
                        Dx.SPL.Grp1Name(X2) = GRP1LAB(X2)
                        For N = 1 To GNP2
                            ' GroupName carries only the Lty1lab label, so the same name repeats
                            ' once per Gnp1 level, and Grp2Name(N) is rewritten with the same text
                            ' on each outer pass.
                            validRowsCount = validRowsCount + 1 : Dx.SPL.GroupName(validRowsCount) = Lty1lab(N) : Dx.SPL.Grp2Name(N) = Lty1lab(N)
                            With Dx.XYData(validRowsCount)
                                .Grp1 = X2 : .Grp2 = N : .Group = validRowsCount : .Y = Z(N, X2) : .X = X2
                            End With
                        Next N
                    Next X2
                    Dx.SPL.Labels.X = StringTable2.GetText(403011) : Dx.SPL.Labels.Y = StringTable2.GetText(318728) : Dx.SPL.Labels.T = TITX
                    If LN0 > 0 Then Dx.SPL.Labels.G = LBL0 Else Dx.SPL.Labels.G = StringTable2.GetText(505454)
                    ' Labels.Z mirrors Labels.G in both branches.
                    Dx.SPL.Labels.Z = Dx.SPL.Labels.G
                    BarChart3DBuilder.OpenChartEditor(KLB, CallType, validRowsCount, Dx, IX, labelsExtra, dataRecords(LIf).SerNN(0), dataRecords(LOf).SerNN(0), panel, True)
                Else
                    Dx.SPL.NumGroups = GNP2 * Gnp1
                    ' The roles swap here: the Lty1lab factor becomes Grp1 and sets X, the GRP1LAB
                    ' factor becomes Grp2, and the axis and group label texts swap with them.
                    Dx.SPL.NumGrp1s = GNP2
                    Dx.SPL.NumGrp2s = Gnp1
                    Dx.SPL.NumRows = Dx.SPL.NumGroups
                    ReDim Dx.SPL.GroupName(Dx.SPL.NumGroups), Dx.SPL.Grp1Name(Dx.SPL.NumGrp1s), Dx.SPL.Grp2Name(Dx.SPL.NumGrp2s)
                    validRowsCount = 0 : ReDim Dx.XYData(GNP2 * Gnp1)
                    For XL = 1 To Gnp1
                        Dx.SPL.Grp2Name(XL) = GRP1LAB(XL)
                        For P = 1 To GNP2
                            validRowsCount = validRowsCount + 1 : Dx.SPL.GroupName(validRowsCount) = Lty1lab(P) : Dx.SPL.Grp1Name(P) = Lty1lab(P)
                            With Dx.XYData(validRowsCount)
                                .Grp1 = P : .Grp2 = XL : .Group = validRowsCount : .Y = Z(P, XL) : .X = P
                            End With
                        Next P
                    Next XL
                    If LN0 > 0 Then Dx.SPL.Labels.X = LBL0 Else Dx.SPL.Labels.X = StringTable2.GetText(505454)
                    Dx.SPL.Labels.Y = StringTable2.GetText(318728) : Dx.SPL.Labels.T = TITX : Dx.SPL.Labels.G = StringTable2.GetText(403011)
                    Dx.SPL.Labels.Z = Dx.SPL.Labels.G
                    BarChart3DBuilder.OpenChartEditor(KLB, CallType, validRowsCount, Dx, IX, labelsExtra, dataRecords(LIf).SerNN(0), dataRecords(LOf).SerNN(0), panel, True)
                End If
            Catch ex As Exception
                errorMessage = StringTable2.GetText(811557) + TITX
            End Try
        End Sub


        ''' <summary>
        ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
        ''' the panel, from which the steps read their inputs, and runs the steps the fragments hold.
        ''' PlotNo picks the step in the order the fragment holds them (75: one chart per factor level,
        ''' 76: one grouped chart); ModeNo (0 or 2) is Mode, which factor the charts run over.
        ''' </summary>
        Public Sub Run(ByVal PlotNo As Integer, ByVal ModeNo As Integer, ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
            ' Run assigns only the records, panel and Mode; Z, the level counts, the labels, Dx
            ' and the other fields passed to the editor are used as they stand.
            dataRecords = Records
            panel = Frm
            Mode = ModeNo
            ' PlotNo 75 runs the per-level charts, and any other value, not only 76, runs the
            ' grouped chart.
            If PlotNo = 75 Then
                TransposeANOVAVars()
            Else
                PrepareXYANOVAVars()
            End If
        End Sub
    End Class
End Namespace
