' Turns curve-fit data into plot input and passes it to one shared display routine. Each
' preparation routine gathers points into a 1-based PlotArrayType array, skipping any point whose
' X or Y equals -1.7E+308, and shrinks the array to the points kept. It then fills an
' SpInParmsType with settings taken from the CFitType. ShowPlotDialog posts a status note, appends
' a new metafile name to the fit's list, optionally lets the user edit the plot in CFPlotFrm, and
' draws it. The grouped routines read CFGroupType observations, while the array routines read
' parallel x and y arrays as one group.
Imports BRAVATRO
Imports Charting.CurveFit
Imports Charting.ChartStructures
Imports System.Math
Namespace Charting
Partial Module BootstrapModule

#Region "Curve Fit Plots"

    ''' <summary>
    ''' Each point's frequency comes from the observation's Cnt, so rows with a count of zero or
    ''' less are dropped along with rows holding the marker value.
    ''' </summary>
    Public Sub PrepareGroupedPlot(ByRef CF As CFitType, ByRef CG() As CFGroupType, ByRef FmName As String, ByRef GrpText As Object)
        'ARGUMENTS
        'I    CF                          CFitType                  The curve fit
        'I    CG                          CFGroupType()             The data in each group


        Dim XNext As Double
        Dim YNext As Double
        Dim FNext As Double
        Dim RowNext As Integer

        ' CF is ByRef, so the group variable name is written into the caller's fit before CF is
        ' cloned into SP.
        CF.FPT.GName = CF.GVarName
        Dim SP As SpInParmsType
        SP.CurveFitFlag = 1


        SP.NumRows = 0

        ' The total observation count over groups 1 to NGrps is only an upper bound on the number
        ' of points kept.
        For Grp As Integer = 1 To CF.NGrps
            SP.NumRows += CG(Grp).NumObs
        Next

        ' The array is 0 to NumRows and slot 0 stays unused. For example, groups of 3 and 2
        ' observations give P_Array(5); if one point is skipped, NPUsed ends at 4.
        Dim P_Array(SP.NumRows) As PlotArrayType

        Dim NPUsed As Integer = 0

        For Grp As Integer = 1 To CF.NGrps
            For Row As Integer = 1 To CG(Grp).NumObs
                With CG(Grp).D(Row)
                    XNext = .XTran
                    YNext = .YTran
                    FNext = .Cnt
                    RowNext = .Row
                    ' When the fit has no function transform, the raw values replace the
                    ' transformed ones before the marker test.
                    If CF.FPT.FuncType = FuncTransType.No Then
                        YNext = CG(Grp).D(Row).yraw
                        XNext = CG(Grp).D(Row).xraw
                    End If
                    If XNext <> -1.7E+308 And YNext <> -1.7E+308 And FNext > 0 Then
                        NPUsed += 1
                        With P_Array(NPUsed)
                            .X = XNext
                            .Y = YNext
                            .Group = Grp
                            .F = FNext
                            .W = 1.0
                            .Row = RowNext
                        End With
                    End If
                End With
            Next
        Next

        ' Trimming to NPUsed keeps SP.NumRows and the array's upper bound equal, since
        ' ShowPlotDialog decides whether to draw by looking at NumRows.
        SP.NumRows = NPUsed
        ReDim Preserve P_Array(NPUsed)

        SP.CF = CF.Clone

        SP.CG = CG.Clone

        ' Each group's D on SP's copy is cut to one element, starting from group 0, so the
        ' observations reach the plot only through P_Array.
        For i As Integer = 0 To CF.NGrps
            ReDim SP.CG(i).D(0)
        Next
        SP.Formtype = Enums._FormType.CFPlotFrm
        SP.PlotSubType = CF.FPT.PlotSubType
        SP.EditInteractive = CF.FPT.EditInteractive
        SP.VariableLabels = CF.VariableNames
        SP.Alpha = CF.Alpha
        SP.NoInt = 0
        SP.Overlay = 0
        SP.ShowRadiusPct = 0

        SP.NumGroups = CF.NGrps
        SP.GraphicsInitType = 2
        SP.IndPlots = CF.GroupType

        ' Labels fill indexes 1 to NumGroups, and index 0 is left empty.
        ReDim SP.GroupName(SP.NumGroups)

        For i As Integer = 1 To CF.NGrps
            SP.GroupName(i) = CF.GrpLabel(i)
        Next

        SP.Labels = CF.FPT.Labels
        ' CF.FPT.NumPlots and CF.WmfName are passed by reference, so the plot count and metafile
        ' name added by ShowPlotDialog land on the caller's fit.
        ShowPlotDialog(SP, P_Array, CF.FPT.NumPlots, CF.WmfName, FmName, GrpText)

    End Sub

    ''' <summary>
    ''' Differs from PrepareGroupedPlot in three ways: the frequency is fixed at 1, each point's
    ''' text is set to its source row number, and a clone of the labels is passed on.
    ''' </summary>
    Public Sub PrepareGroupedPlotWithLabels(ByRef CF As CFitType, ByRef CG() As CFGroupType, ByRef FmName As String, ByRef GrpText As Object)
        'ARGUMENTS
        'I    CF As CFitType                Fit structure containing informaion on the fit
        'I    CG() As CFGroupType               Data array in each group

        'LOCAL VARIABLES

        Dim XNext As Double
        Dim YNext As Double
        Dim FNext As Double
        Dim RowNext As Integer

        CF.FPT.GName = CF.GVarName
        Dim SP As SpInParmsType
        SP.CurveFitFlag = 1

        SP.NumRows = 0

        For Grp As Integer = 1 To CF.NGrps
            SP.NumRows += CG(Grp).NumObs
        Next

        Dim P_Array(SP.NumRows) As PlotArrayType

        Dim NPUsed As Integer = 0

        For Grp As Integer = 1 To CF.NGrps

            For Row As Integer = 1 To CG(Grp).NumObs
                With CG(Grp).D(Row)
                    XNext = .XTran
                    YNext = .YTran
                    ' With FNext always 1, the FNext > 0 test never excludes a row, so only the
                    ' marker value filters points.
                    FNext = 1.0
                    RowNext = .Row
                    If CF.FPT.FuncType = FuncTransType.No Then
                        YNext = CG(Grp).D(Row).yraw
                        XNext = CG(Grp).D(Row).xraw
                    End If
                    If XNext <> -1.7E+308 And YNext <> -1.7E+308 And FNext > 0 Then
                        NPUsed += 1
                        With P_Array(NPUsed)
                            .X = XNext
                            .Y = YNext
                            .Group = Grp
                            .F = FNext
                            .W = 1.0
                            .Row = RowNext
                            ' The row number becomes the point's text label.
                            .Text = (RowNext.ToString)

                        End With
                    End If
                End With
            Next
        Next

        SP.NumRows = NPUsed
        ReDim Preserve P_Array(NPUsed)

        SP.CF = CF.Clone

        SP.CG = CG.Clone

        For i As Integer = 0 To CF.NGrps
            ReDim SP.CG(i).D(0)
        Next
        SP.Formtype = Enums._FormType.CFPlotFrm
        SP.PlotSubType = CF.FPT.PlotSubType
        SP.EditInteractive = CF.FPT.EditInteractive
        SP.VariableLabels = CF.VariableNames
        SP.Alpha = CF.alpha
        SP.NoInt = 0
        SP.Overlay = 0
        SP.ShowRadiusPct = 0

        SP.NumGroups = CF.NGrps
        SP.GraphicsInitType = 2
        SP.IndPlots = CF.GroupType

        ReDim SP.GroupName(SP.NumGroups)

        For i As Integer = 1 To CF.NGrps
            SP.GroupName(i) = CF.GrpLabel(i)
        Next

        SP.Labels = CF.FPT.Labels.Clone
        ShowPlotDialog(SP, P_Array, CF.FPT.NumPlots, CF.WmfName, FmName, GrpText)

    End Sub

    ''' <summary>
    ''' xraw and yraw are read at indexes 1 to CF.FPT.NumRows, so each must hold at least NumRows+1
    ''' elements. Every point lands in group 1.
    ''' </summary>
    Public Sub PreparePlotFromArrays(ByRef CF As CFitType,
              ByVal xraw() As Double, ByVal yraw() As Double,
              ByRef FmName As String, ByRef GrpText As Object)
        'ARGUMENTS
        'I    CF As CFitType                Fit structure containing informaion on the fit
        'I    xraw() As Double              The x data
        'I    yraw() As Double              The y data

        CF.FPT.GName = CF.FPT.Labels.G
        Dim SP As SpInParmsType
        SP.CurveFitFlag = 1
        SP.NumRows = CF.FPT.NumRows
        Dim P_Array(CF.FPT.NumRows) As PlotArrayType

        Dim NPUsed As Integer = 0

        For Row As Integer = 1 To CF.FPT.NumRows
            ' A row is kept only if neither x nor y equals the marker value. The row index becomes
            ' both its Row and its text label.
            If xraw(Row) <> -1.7E+308 And yraw(Row) <> -1.7E+308 Then
                NPUsed += 1
                With P_Array(NPUsed)
                    .X = xraw(Row)
                    .Y = yraw(Row)
                    .Group = 1
                    .F = 1.0
                    .W = 1.0
                    .Row = Row
                    .Text = (Row.ToString)

                End With
            End If
        Next

        SP.NumRows = NPUsed
        ReDim Preserve P_Array(NPUsed)

        SP.CF = CF.Clone
        SP.Formtype = Enums._FormType.CFPlotFrm
        SP.PlotSubType = CF.FPT.PlotSubType
        SP.EditInteractive = CF.FPT.EditInteractive
        SP.VariableLabels = CF.VariableNames
        SP.Alpha = CF.FPT.alpha
        SP.NoInt = 0
        SP.Overlay = 0
        SP.ShowRadiusPct = 0

        SP.NumGroups = 1
        SP.GraphicsInitType = 2
        SP.IndPlots = CF.GroupType

        ReDim SP.GroupName(SP.NumGroups)
        ' With a single group, the fixed name "All Observations" is the only group label.
        SP.GroupName(1) = ("All Observations")

        SP.Labels = CF.FPT.Labels
        ShowPlotDialog(SP, P_Array, CF.FPT.NumPlots, CF.WmfName, FmName, GrpText)

    End Sub

    ''' <summary>
    ''' Follows the same steps as PreparePlotFromArrays: one group, row-number labels, and the alpha
    ''' taken from CF.FPT.
    ''' </summary>
    Public Sub PreparePlotFromArraysAlt(ByRef CF As CFitType, ByVal xraw() As Double, ByVal yraw() As Double, ByRef FmName As String, ByRef GrpText As Object)
        'ARGUMENTS
        'I    CF As CFitType                Fit structure containing informaion on the fit
        'I    xraw() As Double              The x data
        'I    yraw() As Double              The y data

        CF.FPT.GName = CF.FPT.Labels.G

        Dim SP As SpInParmsType
        SP.CurveFitFlag = 1
        SP.NumRows = CF.FPT.NumRows
        Dim P_Array(CF.FPT.NumRows) As PlotArrayType

        Dim NPUsed As Integer = 0

        For Row As Integer = 1 To CF.FPT.NumRows
            If xraw(Row) <> -1.7E+308 And yraw(Row) <> -1.7E+308 Then
                NPUsed += 1
                With P_Array(NPUsed)
                    .X = xraw(Row)
                    .Y = yraw(Row)
                    .Group = 1
                    .F = 1.0
                    .W = 1.0
                    .Row = Row
                    .Text = (Row.ToString)

                End With
            End If
        Next

        SP.NumRows = NPUsed
        ReDim Preserve P_Array(NPUsed)

        SP.CF = CF.Clone
        SP.Formtype = Enums._FormType.CFPlotFrm
        SP.PlotSubType = CF.FPT.PlotSubType
        SP.EditInteractive = CF.FPT.EditInteractive
        SP.VariableLabels = CF.VariableNames
        SP.Alpha = CF.FPT.alpha
        SP.NoInt = 0
        SP.Overlay = 0
        SP.ShowRadiusPct = 0

        SP.NumGroups = 1
        SP.GraphicsInitType = 2
        SP.IndPlots = CF.GroupType

        ReDim SP.GroupName(SP.NumGroups)
        SP.GroupName(1) = ("All Observations")

        SP.Labels = CF.FPT.Labels
        ShowPlotDialog(SP, P_Array, CF.FPT.NumPlots, CF.WmfName, FmName, GrpText)

    End Sub


    ''' <summary>
    ''' The dialog and drawing run only when SP.NumRows is above zero. In that case NumPlots rises
    ''' by one and SWmfName grows to hold the new metafile name.
    ''' </summary>
    Public Sub ShowPlotDialog(ByRef SP As SpInParmsType,
                      ByRef XY() As PlotArrayType,
                      ByRef NumPlots As Integer,
                      ByRef SWmfName() As String, ByRef FmName As String,
                      ByRef GrpText As Object)
        'ARGUMENTS
        'I    NumPlots As Integer             Number of plots 

        Dim frmTemp3 As RichTextBox

        ' GrpText is late-bound and must expose a public RichTextBox_Notes (the panel's notes box). The control is written
        ' back after the status text is set.
        frmTemp3 = GrpText.RichTextBox_Notes


        ' The note is written before any early exit, so it appears even when no points were kept.
        RichTextHelper.AppendNote(frmTemp3, ("Calculations, Please Wait"))
        GrpText.RichTextBox_Notes = frmTemp3

        ' With no points, NumPlots and SWmfName are left unchanged and nothing is drawn.
        If SP.NumRows > 0 Then

            ' For example, NumPlots 2 becomes 3, and SWmfName is resized to 0..3 with the new name
            ' stored at index 3.
            NumPlots += 1
            ReDim Preserve SWmfName(NumPlots)
            SWmfName(NumPlots) = FileHelpers.MakeMetaFileName(StringTable2.GetText(834775), StringTable2.GetText(531842))
            SP.MetaFileName = SWmfName(NumPlots)

            ' The editor opens only when interactive editing is on and no report colors have been
            ' specified.
            If Not SP.EditInteractive = 0 And Not ReportSettings.frml_ColorsSpecified Then
                With CFPlotFrm.SPScatterPlotData
                    ' The form receives clones of SP and XY along with the current form name.
                    .SPL = SP.Clone
                    .SPL.GraphicsInitType = 2
                    .InString = FmName
                    .XYData = XY.Clone

                    CFPlotFrm.ShowDialog()
                    ' FmName is taken back from the form's InString only when OK_Button is False.
                    If CFPlotFrm.OK_Button = False Then
                        FmName = .InString
                    End If
                    CFPlotFrm.Dispose()

                End With
            End If

            ' Drawing happens whether or not the editor was shown, and it uses this routine's SP
            ' and XY rather than the form's copies.
            AxisRangeCalculator.DrawScatterMatrix(SP, XY, FmName)

        End If

    End Sub

#End Region
End Module
End Namespace
