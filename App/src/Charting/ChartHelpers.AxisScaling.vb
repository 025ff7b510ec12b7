' Opens small editing dialogs, builds fill shapes into a GraphicsPath, puts label values into text
' lines, and works out axis limits and tick positions for charts. The two dialog helpers give a
' form copies of the caller's values and copy results back only when the dialog is not cancelled.
' The fill builders add a figure to the path and also write point arrays and an absolute anchor
' point back into the fill structure. ComputeAxisScale widens a data range to take in reference
' lines, reference points and listed tick values, and on log axes rounds held limits out to whole
' exponents before calling PlotCalculations.ExpandAxisRange. ComputeNiceTicks separately turns an
' input range into rounded, evenly spaced tick values.
Imports System.Drawing.Drawing2D

Namespace Charting
Partial Module ChartHelpers

    'WCopy Parameters to plot structure field.
    '  All variables are passed
    '-------------------------------------------------------------------------------
    Public Sub ShowSpinValueDialog(ByVal cUnitNumber As Integer, _
                                   ByVal cVarName As String, _
                                   ByVal cHelpText As String, _
                                   ByRef cMinValue As Integer, _
                                   ByRef cMaxValue As Integer, _
                                   ByRef cValue As Integer, _
                                   ByVal cVarNum As Integer, _
                                   ByRef cTop As Integer, _
                                   ByRef cLeft As Integer, _
                                   ByRef cBottom As Integer, _
                                   ByRef cRight As Integer, _
                                   ByRef cCex As Double, _
                                   ByVal [cType] As Integer, _
                                   ByRef cVarChangedFlag As Boolean)
        Dim X As BRAVATRO.SpinValueFrm
        Dim cOTop As Integer
        Dim cOLeft As Integer
        Dim cOBottom As Integer
        Dim cORight As Integer
        Dim cOCex As Double

        ' A new form is built on each call from the unit number and disposed at the end, so no
        ' dialog state carries from one call to the next.
        X = New BRAVATRO.SpinValueFrm(cUnitNumber)

        ' Keep the incoming layout values so they can be handed back unchanged if the user
        ' cancels.
        cOTop = cTop
        cOLeft = cLeft
        cOBottom = cBottom
        cORight = cRight
        cOCex = cCex
        X.cGraphicsInit = [cType]
        X.cTop = cTop
        X.cLeft = cLeft
        X.cRight = cRight
        X.cBottom = cBottom
        X.cCex = cCex
        X.CVarName = cVarName
        X.CHelpText.Text = cHelpText
        ' Minimum and Maximum are set before Value because NumericUpDown throws
        ' ArgumentOutOfRangeException for a Value outside its range, so cValue must already lie
        ' between cMinValue and cMaxValue; Tag carries cVarNum for the form to read.
        X.NumericUpDown1.Minimum = cMinValue
        X.NumericUpDown1.Maximum = cMaxValue
        X.NumericUpDown1.Increment = 1
        X.NumericUpDown1.Value = cValue
        X.NumericUpDown1.Tag = cVarNum

        X.ShowDialog()
        ' On cancel cVarChangedFlag is set True, cValue keeps what was passed in, and the layout
        ' values are set back from the saved copies. On OK the flag is False and the value and
        ' layout values are taken from the form.
        If X.Cancelled Then
            cVarChangedFlag = True
            cTop = cOTop
            cLeft = cOLeft
            cBottom = cOBottom
            cRight = cORight
            cCex = cOCex
        Else
            cVarChangedFlag = False
            cValue = X.CValue
            cTop = X.cTop
            cLeft = X.cLeft
            cBottom = X.cBottom
            cRight = X.cRight
            cCex = X.cCex
        End If
        X.Dispose()
        X = Nothing
    End Sub
    'WEdit new Symbol variables or a symbol.
    '-------------------------------------------------------------------------------
    Public Sub EditSymbol(ByRef cSymbolIn As ChartStructures.SymbolStructure, _
                          ByVal cTitle As String, _
                          ByVal cGraphicsInit As Integer)

        Dim cOrigSymbol As ChartStructures.SymbolStructure
        Dim InSymbol As BRAVATRO.SymbolFrm

        'To save original Symbol settings incase of a cancel.
        cOrigSymbol = cSymbolIn.Clone

        ' The form instance comes from AppContext.ChartFormFactory rather than being created here.
        ' Its size is set before DpiScaler.ScaleForm, so scaling starts from 600 by 450.
        InSymbol = AppContext.ChartFormFactory.SymbolFrm
        With InSymbol
            .Height = 600
            .Width = 450
            DpiScaler.ScaleForm(AppContext.ChartFormFactory.SymbolFrm, True)
            .Text = cTitle
            ' The form edits its own clone, so cSymbolIn is not touched until the dialog returns.
            .cSymbol = cSymbolIn.Clone
            .cGraphicsInit = cGraphicsInit

            .ShowDialog()
            ' Both branches assign a fresh clone, so the caller never ends up sharing an instance
            ' with the saved copy or with the form.
            If .Cancelled Then
                cSymbolIn = cOrigSymbol.Clone
            Else
                cSymbolIn = .cSymbol.Clone
            End If

            .Dispose()
            InSymbol = Nothing


        End With


    End Sub
    'WUse polygons to approximate ellipses.
    '-------------------------------------------------------------------------------
    Public Sub BuildEllipseFill(ByRef InFill As ChartStructures.FillStructure, _
                                ByRef Factor As Single, _
                                ByRef Path As GraphicsPath)

        Dim Radius As Single
        Dim Side As Single
        Dim ShiftX As Single
        Dim ShiftY As Single
        Dim CircleX As Single
        Dim Lower = 2.0!

        ShiftX = (Factor - 1) * InFill.Bounds.Width / 2 - InFill.Bounds.X
        ShiftY = (Factor - 1) * InFill.Bounds.Height / 2 - InFill.Bounds.Y

        ' For an ellipse, Nodes is 1 and X, Y hold two entries. Index 0 is the top-left and index
        ' 1 the bottom-right corner of the scaled box, not polygon vertices.
        InFill.Nodes = 1
        ReDim InFill.X(1)
        ReDim InFill.Y(1)

        ' The box is scaled by Factor about the centre of Bounds. For example, Bounds X 10 and
        ' Width 20 with Factor 1.5 gives X0 5 and X1 35, still centred on 20.
        Dim Width1 As Single = InFill.Bounds.Width * Factor
        Dim Height1 As Single = InFill.Bounds.Height * Factor
        Dim X0 As Single = InFill.Bounds.X - InFill.Bounds.Width * (Factor - 1) / 2
        Dim Y0 As Single = InFill.Bounds.Y - InFill.Bounds.Height * (Factor - 1) / 2
        Dim X1 As Single = X0 + InFill.Bounds.Width * Factor
        Dim Y1 As Single = Y0 + InFill.Bounds.Height * Factor

        'Compute the absolute center
        InFill.AbsCenter.X = X0 + (X1 - X0) * InFill.Center.X / 100
        ' Center is in percent of the scaled box, so Center 50,50 puts AbsCenter at the middle of
        ' the box and 0,0 at its top-left corner.
        InFill.AbsCenter.Y = Y0 + (Y1 - Y0) * InFill.Center.Y / 100

        InFill.X(0) = X0
        InFill.Y(0) = Y0
        InFill.X(1) = X1
        InFill.Y(1) = Y1

        ' The shape added is a circle whose diameter Side is the larger box dimension, shifted by
        ' half the difference so it stays centred. With Width1 30 and Height1 20, CircleX is 5 and
        ' the circle runs from Y0-5 to Y0+25, centred like the box.
        Side = MathHelper.Larger(Width1, Height1)
        Radius = MathHelper.Min(Width1, Height1)
        CircleX = (Side - Radius) / 2
        If Width1 > Height1 Then
            Path.AddEllipse(X0, Y0 - CircleX, Side, Side)
        Else
            Path.AddEllipse(X0 - CircleX, Y0, Side, Side)
        End If

    End Sub
    'WUse polygon to draw a figure.  The figure can either be a polygon or another standard shape.
    '-------------------------------------------------------------------------------
    Public Sub BuildPolygonFill(ByRef InFill As ChartStructures.FillStructure, _
                                ByVal Factor As Single, _
                                ByRef Path As GraphicsPath)


        Dim I As Integer
        Dim y As Integer
        Dim step1 As Single
        Dim Angle As Single
        Dim Theta As Single
        Dim ShiftX As Single
        Dim ShiftY As Single
        Dim RadiusX As Single
        Dim RadiusY As Single
        Dim Offset As Single = 0
        Dim maxx As Single = 0
        Dim maxY As Single = 0
        Dim MinX As Single = 0
        Dim MinY As Single = 0

        ' Angles are in degrees. Angle starts one step back because the loop adds step1 before
        ' each vertex, so vertex 0 falls exactly on InFill.Angle.
        step1 = 360 / InFill.Nodes
        Angle = InFill.Angle - step1
        ShiftX = (Factor - 1) * InFill.Bounds.Width / 2 - InFill.Bounds.X
        ShiftY = (Factor - 1) * InFill.Bounds.Height / 2 - InFill.Bounds.Y
        RadiusX = Factor * InFill.Bounds.Width / 2
        RadiusY = Factor * InFill.Bounds.Height / 2

        ' The arrays hold Nodes+1 points; the extra last slot is filled with a copy of vertex 0
        ' after the loop.
        ReDim InFill.X(InFill.Nodes)
        ReDim InFill.Y(InFill.Nodes)

        'The polygon must be rotated properly
        If InFill.BrushType = 2 Then
            ' For BrushType 2 the start angle is turned for some node counts only. With 3 nodes
            ' vertex 0 sits at 90 degrees, which is the top, because Y uses 1 - sin. With 5 nodes,
            ' 18 plus one 72 degree step also puts a vertex at the top. With 4 nodes, vertices at
            ' 45, 135 and so on give horizontal and vertical sides. Other counts keep
            ' InFill.Angle.
            Select Case InFill.Nodes

                Case 3
                    Angle = Angle + 90
                Case 4
                    Angle = Angle + 45
                Case 5
                    Angle = Angle + 18
                Case 7
                    Angle = Angle + 40

            End Select
        End If

        For I = 0 To (InFill.Nodes - 1)

            Angle += step1

            'Calculate points
            Theta = Angle * 0.017453293
            ' Vertices lie on an ellipse with radii of the scaled half-width and half-height.
            ' Subtracting ShiftX puts its centre at Bounds.X + Bounds.Width/2, the centre of the
            ' unscaled bounds. With Bounds X 0, Width 20 and Factor 1, angle 0 gives X = 20, the
            ' right edge.
            InFill.X(I) = RadiusX * (1 + Math.Cos(Theta)) - ShiftX
            InFill.Y(I) = RadiusY * (1 - Math.Sin(Theta)) - ShiftY

            'Keep max's and min's
            If I = 0 Then
                maxx = InFill.X(I)
                MinX = InFill.X(I)
                maxY = InFill.Y(I)
                MinY = InFill.Y(I)
            Else
                If maxx < InFill.X(I) Then
                    maxx = InFill.X(I)
                End If
                If MinX > InFill.X(I) Then
                    MinX = InFill.X(I)
                End If
                If maxY < InFill.Y(I) Then
                    maxY = InFill.Y(I)
                End If
                If MinY > InFill.Y(I) Then
                    MinY = InFill.Y(I)
                End If
            End If

        Next

        InFill.X(InFill.Nodes) = InFill.X(0)
        InFill.Y(InFill.Nodes) = InFill.Y(0)

        ' With CenterFlag 1 the anchor is measured against the scaled bounding box, as in
        ' BuildEllipseFill, instead of against the vertex extents. Either way Center is a
        ' percentage of the chosen box.
        If InFill.CenterFlag = 1 Then
            MinX = InFill.Bounds.X - InFill.Bounds.Width * (Factor - 1) / 2
            MinY = InFill.Bounds.Y - InFill.Bounds.Height * (Factor - 1) / 2
            maxx = MinX + InFill.Bounds.Width * Factor
            maxY = MinY + InFill.Bounds.Height * Factor
        End If

        'Compute the absolute center
        InFill.AbsCenter.X = MinX + (maxx - MinX) * InFill.Center.X / 100
        InFill.AbsCenter.Y = MinY + (maxY - MinY) * InFill.Center.Y / 100

        ' The loop adds edges between neighbouring vertices 0 to Nodes-1. The closing edge back to
        ' vertex 0 comes from CloseFigure, not from the copy in X(Nodes).
        Path.StartFigure()
        For I = 0 To InFill.Nodes
            InFill.X(I) += Offset
            InFill.Y(I) += Offset
        Next

        For I = 1 To (InFill.Nodes - 1)
            y = I - 1
            Path.AddLine(InFill.X(y), InFill.Y(y), InFill.X(I), InFill.Y(I))
        Next

        Path.CloseFigure()

    End Sub
    'WSet Teletext (Spreading Test Formatting)
    '-------------------------------------------------------------------------------
    Public Sub BuildLabelText(ByRef InTextLine As ChartStructures.TextLineStructure, ByVal In_Renamed As ChartStructures.SpInParmsType)

        'Spreading text in text graphics object will affect the placement of
        'the object.  So you must have a temporary spread text to reset the text
        'after drawing an object with the spread text.
        InTextLine.TextTemp = InTextLine.Text

        ' Only GraphicsInitType 0, 1 and 2 have values substituted; any other type leaves Text as
        ' it was.
        Select Case In_Renamed.GraphicsInitType

            Case 0, 1, 2

                ' Each call hands Text, the string fetched from StringTable2 by its id, and the
                ' value to FormatHelpers.cABSpreadText, in a fixed order.
                FormatHelpers.cABSpreadText(InTextLine.Text, StringTable2.GetText(538730), In_Renamed.Labels.T)       'Title
                FormatHelpers.cABSpreadText(InTextLine.Text, StringTable2.GetText(538737), In_Renamed.Labels.T1)      'Subtitle
                FormatHelpers.cABSpreadText(InTextLine.Text, StringTable2.GetText(538746), In_Renamed.Labels.T2)      'Footnote
                FormatHelpers.cABSpreadText(InTextLine.Text, StringTable2.GetText(538755), In_Renamed.Labels.T3)      'Footnote
                FormatHelpers.cABSpreadText(InTextLine.Text, StringTable2.GetText(538764), In_Renamed.Labels.T4)      'Footnote

                Dim xlab As String

                ' A non-empty XVar takes the place of the X label for both axis label ids; the X
                ' value entry further down still uses Labels.X.
                If In_Renamed.Labels.XVar <> "" Then    'X axis label
                    xlab = In_Renamed.Labels.XVar
                Else
                    xlab = In_Renamed.Labels.X
                End If

                FormatHelpers.cABSpreadText(InTextLine.Text, StringTable2.GetText(538773), xlab)                   'X axis label
                FormatHelpers.cABSpreadText(InTextLine.Text, StringTable2.GetText(538798), xlab)                   'X axis label
                ' Three ids share the single X error bar label, and the Y block repeats the same
                ' pattern.
                FormatHelpers.cABSpreadText(InTextLine.Text, StringTable2.GetText(538821), In_Renamed.Labels.XErr)    'X Errorbar label
                FormatHelpers.cABSpreadText(InTextLine.Text, StringTable2.GetText(538840), In_Renamed.Labels.XErr)    'X Errorbar label
                FormatHelpers.cABSpreadText(InTextLine.Text, StringTable2.GetText(538857), In_Renamed.Labels.XErr)    'X Errorbar label

                If In_Renamed.Labels.YVar <> "" Then    'Y axis label
                    xlab = In_Renamed.Labels.YVar
                Else
                    xlab = In_Renamed.Labels.Y
                End If

                FormatHelpers.cABSpreadText(InTextLine.Text, StringTable2.GetText(538870), xlab)               'Y axis label
                FormatHelpers.cABSpreadText(InTextLine.Text, StringTable2.GetText(538895), xlab)               'Y axis label
                FormatHelpers.cABSpreadText(InTextLine.Text, StringTable2.GetText(538918), In_Renamed.Labels.YErr)    'Y Errorbar label
                FormatHelpers.cABSpreadText(InTextLine.Text, StringTable2.GetText(538937), In_Renamed.Labels.YErr)    'Y Errorbar label
                FormatHelpers.cABSpreadText(InTextLine.Text, StringTable2.GetText(538954), In_Renamed.Labels.YErr)    'Y Errorbar label

                FormatHelpers.cABSpreadText(InTextLine.Text, StringTable2.GetText(538967), In_Renamed.Labels.X)       'X value
                FormatHelpers.cABSpreadText(InTextLine.Text, StringTable2.GetText(538974), In_Renamed.Labels.Y)       'Y Value
                FormatHelpers.cABSpreadText(InTextLine.Text, StringTable2.GetText(538981), In_Renamed.Labels.Z)       'Z Value
                FormatHelpers.cABSpreadText(InTextLine.Text, StringTable2.GetText(538988), In_Renamed.Labels.A)       'Alpha
                FormatHelpers.cABSpreadText(InTextLine.Text, StringTable2.GetText(538995), In_Renamed.Labels.B)       'Beta Level
                FormatHelpers.cABSpreadText(InTextLine.Text, StringTable2.GetText(539002), In_Renamed.Labels.D)       'Delta

                'Date and Time could be empty, use current date and time if it is.
                Dim [cDate] As String = CStr(Today)
                ' When DateValue is empty, CStr(Today) gives the current date in the current
                ' culture's short date format. TimeValue falls back to CStr(TimeOfDay) in the same
                ' way.
                Dim cDvalue As String = If(In_Renamed.Labels.DateValue = "", [cDate], In_Renamed.Labels.DateValue)

                FormatHelpers.cABSpreadText(InTextLine.Text, StringTable2.GetText(539009), cDvalue)           'Date
                FormatHelpers.cABSpreadText(InTextLine.Text, StringTable2.GetText(539022), In_Renamed.Labels.Distribution) 'Distribution
                FormatHelpers.cABSpreadText(InTextLine.Text, StringTable2.GetText(539051), In_Renamed.Labels.G)       'grp by label
                FormatHelpers.cABSpreadText(InTextLine.Text, StringTable2.GetText(539058), In_Renamed.Labels.GV)      'grp by value
                FormatHelpers.cABSpreadText(InTextLine.Text, StringTable2.GetText(539067), In_Renamed.Labels.MidX)    'Midpoint x value
                FormatHelpers.cABSpreadText(InTextLine.Text, StringTable2.GetText(539080), In_Renamed.Labels.MidY)    'Midpoint y value
                FormatHelpers.cABSpreadText(InTextLine.Text, StringTable2.GetText(539093), In_Renamed.Labels.M)       'mean
                FormatHelpers.cABSpreadText(InTextLine.Text, StringTable2.GetText(539100), In_Renamed.Labels.Model)   'distribution Model
                FormatHelpers.cABSpreadText(InTextLine.Text, StringTable2.GetText(539115), In_Renamed.Labels.R)       'R squared
                FormatHelpers.cABSpreadText(InTextLine.Text, StringTable2.GetText(539122), In_Renamed.Labels.W)       'Density Weight
                Dim cTime As String = CStr(TimeOfDay)
                Dim cTvalue As String = If(In_Renamed.Labels.TimeValue = "", cTime, In_Renamed.Labels.TimeValue)
                FormatHelpers.cABSpreadText(InTextLine.Text, StringTable2.GetText(539129), cTvalue)    'Time
        End Select

    End Sub

    'W Determine label for the graph.
    '-------------------------------------------------------------------------------
    Public Sub ComputeAxisScale(ByRef InAxis As ChartStructures.AxisParmsType)

        Dim LogX1 As Double
        Dim LogX2 As Double
        Dim MaxX As Double
        Dim MinX As Double
        Dim I As Integer
        Dim Shift As Integer
        Dim L As Double


        Shift = 0
        ' The range starts from the nice data limits. -1.7E+308 is the value that marks a line,
        ' reference point or plot limit as not set; this is what the Off comments refer to.
        MaxX = InAxis.Ref.DataMaxNice
        MinX = InAxis.Ref.DataMinNice

        ' The tick counts are reset first, so they stay 0 unless a list option below fills them.
        InAxis.Ref.NMajor = 0
        InAxis.Ref.NMinor = 0

        'Take into account a max line
        If InAxis.Ref.MaxLine <> -1.7E+308 And InAxis.Ref.MaxLine <> ReportSettings.cConstDEFAULTSPLINTERSECT1 Then
            ' The max line is compared with DataMaxNice, which equals MaxX at this point. Each
            ' later step then widens the running MaxX or MinX, so the range only ever grows.
            MaxX = MathHelper.Larger(InAxis.Ref.DataMaxNice, InAxis.Ref.MaxLine)
        End If

        'Take into account a max Ref Point
        If InAxis.Ref.MaxRefPt <> -1.7E+308 Then
            MaxX = MathHelper.Larger(MaxX, InAxis.Ref.MaxRefPt)
        End If

        'Take into account a min line
        If InAxis.Ref.MinLine <> -1.7E+308 And InAxis.Ref.MinLine <> ReportSettings.cConstDEFAULTSPLINTERSECT1 Then
            MinX = MathHelper.Min(InAxis.Ref.DataMinNice, InAxis.Ref.MinLine)
        End If

        'Take into account a min Ref Point
        If InAxis.Ref.MinRefPt <> -1.7E+308 Then
            MinX = MathHelper.Min(MinX, InAxis.Ref.MinRefPt)
        End If

        'Major Spacing list option
        If InAxis.Ref.MajorType = 3 Then
            ' The parsed list is read as 1-based, with entry 1 used as the lowest and entry NMajor
            ' as the highest value. This only holds if ParseSortedNumbers returns the values
            ' sorted.
            ListParser.ParseSortedNumbers(InAxis.Ref.MajorList, InAxis.Ref.NMajor, InAxis.Ref.XMajor)
            If InAxis.Ref.NMajor > 0 Then
                MaxX = MathHelper.Larger(MaxX, InAxis.Ref.XMajor(InAxis.Ref.NMajor))
                MinX = MathHelper.Min(MinX, InAxis.Ref.XMajor(1))
            End If
        End If

        'Minor Spacing list option
        If InAxis.Ref.MinorType = 3 Then
            ListParser.ParseSortedNumbers(InAxis.Ref.MinorList, InAxis.Ref.NMinor, InAxis.Ref.XMinor)
            If InAxis.Ref.NMinor > 0 Then
                MaxX = MathHelper.Larger(MaxX, InAxis.Ref.XMinor(InAxis.Ref.NMinor))
                MinX = MathHelper.Min(MinX, InAxis.Ref.XMinor(1))
            End If
        End If

        ' Only Scale 1 (linear) and Scale 2 (log) set Minimum and Maximum here; any other scale
        ' keeps the values already in Ref.
        Select Case InAxis.Scale
            Case 1                                   'Linear
                ' Shift records which limits the user holds. It adds 1 when MinPlot is set and
                ' MinHold is non-blank, and 2 when MaxPlot is set and MaxHold is non-blank, so 3
                ' means both ends are held.
                If InAxis.Ref.MinPlot = -1.7E+308 Then              'Off
                    InAxis.Ref.Minimum = MinX
                Else                                 'On
                    InAxis.Ref.Minimum = InAxis.Ref.MinPlot
                    If Trim(InAxis.Ref.MinHold) <> "" Then Shift = 1
                End If

                If InAxis.Ref.MaxPlot = -1.7E+308 Then              'Off
                    InAxis.Ref.Maximum = MaxX
                Else                                 'On
                    InAxis.Ref.Maximum = InAxis.Ref.MaxPlot
                    If Trim(InAxis.Ref.MaxHold) <> "" Then Shift = Shift + 2
                End If

            Case 2                                   'Log

                If InAxis.Ref.MinPlot = -1.7E+308 Then              'Off
                    InAxis.Ref.Minimum = MinX
                Else                                 'On
                    InAxis.Ref.Minimum = InAxis.Ref.MinPlot
                    If Trim(InAxis.Ref.MinHold) <> "" Then Shift = 1
                End If

                If InAxis.Ref.MaxPlot = -1.7E+308 Then              'Off
                    InAxis.Ref.Maximum = MaxX
                Else                                 'On
                    InAxis.Ref.Maximum = InAxis.Ref.MaxPlot
                    If Trim(InAxis.Ref.MaxHold) <> "" Then Shift = Shift + 2
                End If
                'Log Option.  Drop this section when multiple log bases offered.
                L = InAxis.LogBaseId + 2

                ' L is the log base, LogBaseId + 2, so an id of 8 gives base 10. This block runs
                ' only when at least one limit is held. Shift 1 raises L to the Maximum, Shift 2
                ' raises L to the Minimum, and Shift 3 converts neither.
                If Shift > 0 Then                              'Reset Default Scale
                    Select Case Shift
                        Case 1
                            InAxis.Ref.Maximum = L ^ InAxis.Ref.Maximum
                        Case 2
                            InAxis.Ref.Minimum = L ^ InAxis.Ref.Minimum

                    End Select

                    ' A maximum of zero or less has no logarithm, so the limits fall back to the
                    ' exponents 0 and -3.
                    If InAxis.Ref.Maximum <= 0 Then
                        InAxis.Ref.Maximum = 0
                        InAxis.Ref.Minimum = -3
                    Else

                        ' A minimum of zero or less is replaced by one three powers of L below the
                        ' maximum. In base 10 a maximum of 500 gives a minimum of 0.5.
                        If InAxis.Ref.Minimum <= 0 Then InAxis.Ref.Minimum = InAxis.Ref.Maximum / (L ^ 3)

                        ' Taking Lgb as the base-L logarithm, both limits are turned into
                        ' exponents: the minimum is rounded down and the maximum up.
                        LogX1 = MathHelper.Lgb(InAxis.Ref.Maximum, L)
                        LogX2 = MathHelper.Lgb(InAxis.Ref.Minimum, L)

                        ' Int rounds toward negative infinity, so both branches floor. For
                        ' example, -0.3 becomes -1 and 1.7 becomes 1.
                        If LogX2 < 0 Then
                            I = Int(LogX2)
                        ElseIf LogX2 = 0 Then
                            I = 0
                        Else
                            I = Int(LogX2)
                        End If

                        InAxis.Ref.Minimum = I

                        ' Each branch gives the ceiling. Fix of a negative value rounds toward
                        ' zero (-1.5 becomes -1), and Abs(Int(-x)) does the same for positive x
                        ' (2.3 gives Int(-2.3) = -3, so 3).
                        If LogX1 < 0 Then
                            I = Fix(LogX1)
                        ElseIf LogX1 = 0 Then
                            I = 0
                        Else
                            I = System.Math.Abs(Int(-LogX1))
                        End If
                        InAxis.Ref.Maximum = I

                    End If
                End If
        End Select

        'Some graphics arrangement across the entire plot
        PlotCalculations.ExpandAxisRange(InAxis.Ref.Minimum, InAxis.Ref.Maximum, Shift)


    End Sub
    '
    'Computes reference values needed for placement of axes.
    '-------------------------------------------------------------------------------
    Public Sub ComputeNiceTicks(ByRef InRefNumbers As ChartStructures.MetaRefNumbersType)


        Dim I As Integer
        Dim Range5 As Double
        Dim Range As Double

        ' S is cleared on both paths, including the early exit.
        InRefNumbers.S = ""

        Range = InRefNumbers.InMax - InRefNumbers.InMin
        ' When InMax is not above InMin, the axis becomes a one-unit window centred on InMin with
        ' three ticks: InMin - 0.5, InMin and InMin + 0.5.
        If Range <= 0 Then
            InRefNumbers.Range = 1.0
            InRefNumbers.Interval = 1.0
            InRefNumbers.Decimals = 1
            InRefNumbers.OutMin = InRefNumbers.InMin - 0.5
            InRefNumbers.OutMax = InRefNumbers.InMin + 0.5
            InRefNumbers.RangeRatio = 1.0
            InRefNumbers.NumTicks = 3
            InRefNumbers.NumActiveTicks = 3
            ReDim InRefNumbers.X(InRefNumbers.NumTicks)
            InRefNumbers.X(1) = InRefNumbers.OutMin
            InRefNumbers.X(2) = InRefNumbers.InMin
            InRefNumbers.X(3) = InRefNumbers.OutMax
            Exit Sub
        End If

        'Select the properly sized interval and decimals
        InRefNumbers.Range = ChartAxisHelpers.NiceNumber(InRefNumbers.InMax - InRefNumbers.InMin, InRefNumbers.Base, 1)

        ' The range is first rounded with NiceNumber's last argument set to 1. That nice range is
        ' then split into TargetTicks - 1 gaps and rounded again with the argument set to 0 to
        ' give the interval.
        InRefNumbers.Interval = ChartAxisHelpers.NiceNumber(InRefNumbers.Range / (InRefNumbers.TargetTicks - 1), InRefNumbers.Base, 0)

        ' Decimals are taken from the interval's order of magnitude in Base and kept at zero or
        ' more. In base 10, an interval of 0.2 has log -0.7, which floors to -1, so 1 decimal; an
        ' interval of 20 gives -1, which is clamped to 0.
        InRefNumbers.Decimals = -Math.Floor(ChartAxisHelpers.LogBase(InRefNumbers.Interval, InRefNumbers.Base))
        If InRefNumbers.Decimals < 0 Then InRefNumbers.Decimals = 0

        ' The input limits are snapped outward to whole multiples of the interval. With interval
        ' 10, InMin 3 and InMax 47 give OutMin 0 and OutMax 50.
        InRefNumbers.OutMin = Math.Floor(InRefNumbers.InMin / InRefNumbers.Interval) * InRefNumbers.Interval
        InRefNumbers.OutMax = Math.Ceiling(InRefNumbers.InMax / InRefNumbers.Interval) * InRefNumbers.Interval


        ' The array is sized well above the expected tick count and then trimmed to NumTicks after
        ' the loop.
        I = CInt(InRefNumbers.Range / InRefNumbers.Interval + 1000)
        ReDim InRefNumbers.X(I)
        InRefNumbers.NumTicks = 0


        ' Going half an interval past OutMax lets floating-point error in the repeated additions
        ' still reach the last tick without adding an extra one. Ticks are stored from index 1,
        ' and NumActiveTicks is incremented for each tick inside InMin to InMax. In the example, 0
        ' to 50 gives 6 ticks, 4 of them active.
        For Range5 = InRefNumbers.OutMin To InRefNumbers.OutMax + 0.5 * InRefNumbers.Interval Step InRefNumbers.Interval
            InRefNumbers.NumTicks = InRefNumbers.NumTicks + 1
            InRefNumbers.X(InRefNumbers.NumTicks) = Range5
            If InRefNumbers.InMin <= Range5 And Range5 <= InRefNumbers.InMax Then InRefNumbers.NumActiveTicks = InRefNumbers.NumActiveTicks + 1
        Next Range5
        ' OutMax is reset to the last tick the loop actually produced, so it matches X exactly.
        InRefNumbers.OutMax = InRefNumbers.X(InRefNumbers.NumTicks)

        'Reset the array to the correct size
        ReDim Preserve InRefNumbers.X(InRefNumbers.NumTicks)
        ' RangeRatio is the data span as a whole percentage of the axis span. In the example, 44
        ' of 50 gives 88.
        InRefNumbers.RangeRatio = Int(100.0 * (InRefNumbers.InMax - InRefNumbers.InMin) / (InRefNumbers.OutMax - InRefNumbers.OutMin))
    End Sub

End Module
End Namespace
