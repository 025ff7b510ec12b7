Imports BRAVATRO.Enums
Imports Charting.ChartStructures

Namespace Charting
Partial Module ContourRenderer

    ' Queue Functions ==================================================================
    Private Sub MergeLines(ByVal Level As Integer, ByVal OpType As EdgeKind, ByVal NextLevel As Integer, ByVal NextOpType As EdgeKind, ByRef Queue As ContourPlotList)
        ' Purpose: End the current operation and perform the regular queue

        ' Level:      Queue level number we're working on
        ' OpType:  EdgeKind of current operation
        ' In some cases the next level to work on may change, for example if adjacent levels are of the same type.
        ' NextLevel:  Next level # to work on
        ' NextOpType:  EdgeKind of next operation
        Dim KK, j As Integer
        Dim TS As ContourLine
        Dim NewLevel As Integer

        ' Determine which level we're going to work on next

        If OpType = EdgeKind.Head And NextOpType = EdgeKind.Head Then
            ' Merge this level with the next one down
            j = 0
            ' Copy queue for this level into new variable
            TS = Queue.Items(Level).Clone
            ' TS holds the untouched points because this loop rewrites the same arrays in place.
            ' Reading backwards from the live arrays would read points that were already
            ' overwritten. With 4 points the order becomes 4,3,2,1.
            For KK = Queue.Items(Level).NumCoords To 1 Step -1
                j = j + 1 ' Keep track of current Contour point
                ' Copy this level to next down after its current points
                Queue.Items(Level).XCoordP(j) = TS.XCoordP(KK)
                Queue.Items(Level).YCoordP(j) = TS.YCoordP(KK)
            Next KK

            ' The new count is set before the ReDim so the arrays grow to 0..NumCoords. Index 0
            ' stays unused because points are 1-based. For example, 3 points plus 2 points gives 5
            ' points in arrays sized 0..5.
            Queue.Items(Level).NumCoords = Queue.Items(Level).NumCoords + Queue.Items(NextLevel).NumCoords
            ReDim Preserve Queue.Items(Level).XCoordP(0 To Queue.Items(Level).NumCoords)
            ReDim Preserve Queue.Items(Level).YCoordP(0 To Queue.Items(Level).NumCoords)
            For KK = 1 To Queue.Items(NextLevel).NumCoords
                j = j + 1
                Queue.Items(Level).XCoordP(j) = Queue.Items(NextLevel).XCoordP(KK)
                Queue.Items(Level).YCoordP(j) = Queue.Items(NextLevel).YCoordP(KK)
            Next KK

            ' Next operation starts on next down from current
            NewLevel = NextLevel

        ElseIf OpType = EdgeKind.Head And NextOpType = EdgeKind.Tail Then
            ' Cut previous level
            j = Queue.Items(NextLevel).NumCoords
            ' Level's points go after NextLevel's own points. NextLevel survives, and Level is the
            ' entry deleted below.
            Queue.Items(NextLevel).NumCoords = Queue.Items(NextLevel).NumCoords + Queue.Items(Level).NumCoords
            ReDim Preserve Queue.Items(NextLevel).XCoordP(0 To Queue.Items(NextLevel).NumCoords)
            ReDim Preserve Queue.Items(NextLevel).YCoordP(0 To Queue.Items(NextLevel).NumCoords)
            For KK = 1 To Queue.Items(Level).NumCoords
                j = j + 1
                Queue.Items(NextLevel).XCoordP(j) = Queue.Items(Level).XCoordP(KK)
                Queue.Items(NextLevel).YCoordP(j) = Queue.Items(Level).YCoordP(KK)
            Next KK
            ' This is the only branch that deletes Level rather than NextLevel.
            NewLevel = Level

        ElseIf OpType = EdgeKind.Tail And NextOpType = EdgeKind.Head Then
            ' Merge Cut level with previous level
            j = Queue.Items(Level).NumCoords
            Queue.Items(Level).NumCoords = Queue.Items(Level).NumCoords + Queue.Items(NextLevel).NumCoords
            ReDim Preserve Queue.Items(Level).XCoordP(0 To Queue.Items(Level).NumCoords)
            ReDim Preserve Queue.Items(Level).YCoordP(0 To Queue.Items(Level).NumCoords)
            For KK = 1 To Queue.Items(NextLevel).NumCoords
                j = j + 1
                Queue.Items(Level).XCoordP(j) = Queue.Items(NextLevel).XCoordP(KK)
                Queue.Items(Level).YCoordP(j) = Queue.Items(NextLevel).YCoordP(KK)
            Next KK
            ' Start next operation at next down
            NewLevel = NextLevel
        ElseIf OpType = EdgeKind.Tail And NextOpType = EdgeKind.Tail Then
            ' j is read before NumCoords grows, so the appended points start right after the
            ' existing ones.
            j = Queue.Items(Level).NumCoords
            Queue.Items(Level).NumCoords = Queue.Items(Level).NumCoords + Queue.Items(NextLevel).NumCoords
            ReDim Preserve Queue.Items(Level).XCoordP(0 To Queue.Items(Level).NumCoords)
            ReDim Preserve Queue.Items(Level).YCoordP(0 To Queue.Items(Level).NumCoords)
            ' NextLevel is appended backwards, so its last point follows directly after Level's
            ' last point.
            For KK = Queue.Items(NextLevel).NumCoords To 1 Step -1
                j = j + 1
                Queue.Items(Level).XCoordP(j) = Queue.Items(NextLevel).XCoordP(KK)
                Queue.Items(Level).YCoordP(j) = Queue.Items(NextLevel).YCoordP(KK)
            Next KK
            ' Start next operation after the one we just did.
            NewLevel = NextLevel
        End If


        ' Delete level NewLevel by moving higher levels to lower levels
        For j = NewLevel To Queue.Header - 1
            ' Using Clone to copy whole structure with all members
            Queue.Items(j) = Queue.Items(j + 1).Clone
        Next j
        ' The loop above has shifted every entry after NewLevel down by one using Clone, so
        ' neighbouring entries do not share coordinate arrays. The array then shrinks to
        ' 0..Header, dropping the duplicated last entry.
        Queue.Header = Queue.Header - 1
        ReDim Preserve Queue.Items(0 To Queue.Header)
    End Sub

    ' Procedure to graph the Contour lines using lines that have
    ' gone through the Queue
    Private Sub DrawContourLines(ByRef Contour As ContourPlotType, ByRef GraphDevice As System.Drawing.Graphics)
        ' Plot ContourLines

        ' Contour: Variable containing all info for contour
        ' GraphDevice: graphics output device to plot them on

        Dim JJ, II, N As Integer
        Dim TP() As Point
        Dim XX, YY As Double
        Dim XYMinMax As New XYMinMaxType

        ' Loop through the levels of the main queue
        For II = 1 To Contour.ContourSettings.Header

            ' Go over the number of coordinates for each queue
            N = Contour.ContourSettings.Items(II).NumCoords - 1
            ' TP is 0-based while the stored points are 1-based, so point JJ goes to TP(JJ-1). N
            ' is the last index, not the count, and N is what GraphColor receives.
            ReDim TP(0 To N)
            For JJ = 1 To Contour.ContourSettings.Items(II).NumCoords
                ' Convert the points to device coordinates and place
                ' in a temporary variable for the queue
                XX = (Contour.ContourSettings.Items(II).XCoordP(JJ) * Contour.Meta.Slope(Contour.Meta.iX)) + Contour.Meta.Intercept(Contour.Meta.iX)
                YY = (Contour.ContourSettings.Items(II).YCoordP(JJ) * Contour.Meta.Slope(Contour.Meta.iY)) + Contour.Meta.Intercept(Contour.Meta.iY)
                ' Device coordinate = data value * Slope + Intercept. For example, 2 * 50 + 100 =
                ' 200. CInt rounds half to even and throws OverflowException outside the Integer
                ' range.
                AxisGeometry.SetPoint(TP(JJ - 1), False, CInt(XX), CInt(YY), XYMinMax)
            Next JJ

            ' A closed line gets its first point appended again so the drawn polyline returns to
            ' its start.
            If Contour.ContourSettings.Items(II).IsClosed Then
                ' If it was closed, repeat the first point
                N = N + 1
                ReDim Preserve TP(0 To N)
                XX = (Contour.ContourSettings.Items(II).XCoordP(1) * Contour.Meta.Slope(Contour.Meta.iX)) + Contour.Meta.Intercept(Contour.Meta.iX)
                YY = (Contour.ContourSettings.Items(II).YCoordP(1) * Contour.Meta.Slope(Contour.Meta.iY)) + Contour.Meta.Intercept(Contour.Meta.iY)
                AxisGeometry.SetPoint(TP(N), False, CInt(XX), CInt(YY), XYMinMax)
            End If

            ' Graph the contour lines on the graph
            LineRenderer.LineGroupSegments(0, Contour.ContourSettings.Items(II).Level, _
                Contour.ContourLines.Line, N, TP, XYMinMax, Contour.Meta, GraphDevice)
        Next II
    End Sub


    ''' <summary>
    ''' Labels each queued line at its first point. When labels are not custom, only the first line
    ''' of each level gets a label.
    ''' </summary>
    Private Sub DrawContourLabels(ByRef Contour As ContourPlotType, ByRef GraphDevice As System.Drawing.Graphics)

        Dim JJ As Integer ' Temp integer
        Dim Printit As Boolean ' Temp var
        Dim R As RefValsStructure  ' Refvals struct for label
        Dim II As Integer ' Contour counter

        ' make copy of label formatting structure
        R = Contour.ContourValLabs.Clone

        ' Loop through levels in queue
        For II = 1 To Contour.ContourSettings.Header

            ' R is a clone, so the location and colour written below never change the stored label
            ' settings.
            Printit = True

            If R.RefVals(0).CustomLabel = _YesNo.No Then
                ' need to make sure we don't repeat the same label

                For JJ = 1 To II - 1
                    If Contour.ContourSettings.Items(II).Level = Contour.ContourSettings.Items(JJ).Level Then
                        Printit = False
                    End If
                Next JJ
            End If
            If Printit Then
                ' put the cursor at the first X/Y coordinates
                R.RefVals(0).RefValTxt.LocationH(0) = CStr(Contour.ContourSettings.Items(II).XCoordP(1))
                R.RefVals(0).RefValTxt.LocationV(0) = CStr(Contour.ContourSettings.Items(II).YCoordP(1))

                ' set the text color depending there is a custom label
                ' or not
                If R.RefVals(0).CustomFont = _YesNo.Yes Then
                    ' With a custom font, the label takes the colour of the fill for its level's
                    ' group.
                    R.RefVals(0).RefValTxt.Color = ChartAxisHelpers.GetFillColor(Contour.ContourLines.Line.Group(Contour.ContourSettings.Items(II).Level).Fill).ToArgb
                End If

                ' now write the text at the location indicated by the curors
                DrawLabelText(Contour.ContourSettings.Items(II).RefValue, R, Contour.Axis(3), Contour.Axis(0), Contour.ZAxis, Contour.Meta, GraphDevice)
                ' on to the next label
            End If
            ' Continue the loop
        Next II
    End Sub

    ' Print the contour value text
    Private Sub DrawLabelText(ByVal ContourVal As Double, ByVal R As RefValsStructure, ByVal XAxis As AxisParmsType, ByVal YAxis As AxisParmsType, ByVal ZAxis As AxisParmsType, ByVal Meta As MetaType, ByRef GraphDevice As System.Drawing.Graphics)
        ' Purpose: Prints the contour height values on the graph
        '          And makes sure that those values are inside the coordinate
        '          system.
        ' Inputs: ContourVal: the value to print
        '           R: Refval structure for label to use for value
        '           XAxis: parameters and limits for X axis
        '           YAxis: parameters and limits for Y axis
        '           ZAxis: parameters and limits for Z axis
        '           Meta:  assorted info for contour
        '

        ' Local variables
        Dim LenY, LenX As Single ' Height and length of string
        Dim YStart, XStart, XPos, YPos As Integer ' Start coordinates for string
        Dim T As TextLineStructure ' Local text structure
        Dim XAxPos, YAxPos As Integer ' Positions of min and max of the axes
        Dim YShift, XShift As Single
        Dim Rotate As Integer
        Dim TempStr As String
        Dim XMargin, YMargin As Single
        Dim Xh, Yv As Double

        ' Check to see if the refval is turned on
        If R.Active = _YesNo.Yes Then
            If R.RefVals(0).RefValTxt.Active = 1 Then
                ' Set the start of the string to the first refval point
                T = R.RefVals(0).RefValTxt.Clone
                ' Automatic decimals come from the Z axis range, so every contour label shares the
                ' same number of decimals.
                If R.Format.DecimalsAuto Then
                    LineRenderer.SetAutoDecimals(ZAxis.Ref.Minimum, ZAxis.Ref.Maximum, R.Format)
                Else
                    R.Format.NumDecimals = R.Format.NumCustomDecimals
                End If
                R.Format.BuildFormatStrings()
                TempStr = Format(ContourVal, R.Format.OutNumberFormatString)
                T.Text = TempStr
                TextMeasurer.MeasureText(T, LenX, LenY, GraphDevice)
                YShift = R.RefVals(0).RefValTxt.ShiftV(0)
                XShift = R.RefVals(0).RefValTxt.ShiftH(0)
                Rotate = R.RefVals(0).RefValTxt.Rotation(0)

                Xh = R.RefVals(0).RefValTxt.LocationH(0)
                Yv = R.RefVals(0).RefValTxt.LocationV(0)

                ' X position of label
                XStart = CInt(AxisGeometry.ToPixel(XAxis.Ref.Minimum, XAxis.Ref.Minimum, XAxis.Intercept, XAxis.Slope))
                XPos = CInt(AxisGeometry.ToPixel(XAxis.Ref.Maximum, XAxis.Ref.Maximum, XAxis.Intercept, XAxis.Slope))
                XAxPos = CInt(AxisGeometry.ToPixel(Xh, Xh, XAxis.Intercept, XAxis.Slope))
                ' If the label would run past the device position of the X maximum, it moves left
                ' by its own width. For example, label start 480, width 40 and axis end 500 gives
                ' 520 > 500, so the label starts at 440.
                If XAxPos + LenX > XPos Then
                    XMargin = -LenX
                End If

                ' Y position of label 
                YStart = CInt(AxisGeometry.ToPixel(YAxis.Ref.Minimum, YAxis.Ref.Minimum, YAxis.Intercept, YAxis.Slope))
                YPos = CInt(AxisGeometry.ToPixel(YAxis.Ref.Maximum, YAxis.Ref.Maximum, YAxis.Intercept, YAxis.Slope))
                YAxPos = CInt(AxisGeometry.ToPixel(Yv, Yv, YAxis.Intercept, YAxis.Slope))
                ' If the anchor sits at or beyond the device position of the Y minimum, the label
                ' is offset by its text height. This keeps it on the axis side.
                If YAxPos >= YStart Then
                    YMargin = LenY
                End If

                ' The margins are locals that start at 0 on each call, so only this label's
                ' overflow is added to the user's shift.
                T.ShiftV(0) = CInt(YShift + YMargin)
                T.ShiftH(0) = CInt(XShift + XMargin)

                LineRenderer.DrawValueLabel(False, T, YAxis, XAxis, Meta, GraphDevice)

            End If

        End If


    End Sub

    ' Procedure to erase the background so only the axes and contour lines
    ' show through
    Private Sub ClipContourGroups(ByRef Contour As ContourPlotType, ByRef GraphDevice As System.Drawing.Graphics)

        ' Clear previous clipping region
        GraphDevice.ResetClip()

        ' XYMinMax is shared by every line in every group and is passed to each ForceInRange and
        ' GraphFill call.
        Dim XYMinMax As New XYMinMaxType

        ' Loop through the fills and paint each
        ' region of the same color
        For II As Integer = 1 To Contour.PlotData.NumGroups

            ' Now loop through the main queue
            For JJ As Integer = 1 To Contour.ContourSettings.Header

                ' Group II fills only lines whose level is II + 1. Groups are visited in ascending
                ' order, so fills happen level by level.
                If Contour.ContourSettings.Items(JJ).Level = II + 1 Then


                    ' Calculate the number of coordinates for each queue
                    Dim N As Integer = Contour.ContourSettings.Items(JJ).NumCoords - 1
                    ' A fresh array is built for each line. Points map 1-based to 0-based as in
                    ' DrawContourLines.
                    Dim TP(N) As Point

                    ' Populate temporary variable with device coordinates
                    Dim KK As Integer
                    Dim XX, YY As Double
                    For KK = 1 To Contour.ContourSettings.Items(JJ).NumCoords
                        XX = (Contour.ContourSettings.Items(JJ).XCoordP(KK) * Contour.Meta.Slope(Contour.Meta.iX)) + Contour.Meta.Intercept(Contour.Meta.iX)
                        YY = (Contour.ContourSettings.Items(JJ).YCoordP(KK) * Contour.Meta.Slope(Contour.Meta.iY)) + Contour.Meta.Intercept(Contour.Meta.iY)
                        AxisGeometry.SetPoint(TP(KK - 1), False, CInt(XX), CInt(YY), XYMinMax)
                    Next KK

                    If Contour.ContourSettings.Items(JJ).IsClosed Then
                        N = N + 1
                        ReDim Preserve TP(N)
                        XX = (Contour.ContourSettings.Items(JJ).XCoordP(1) * Contour.Meta.Slope(Contour.Meta.iX)) + Contour.Meta.Intercept(Contour.Meta.iX)
                        YY = (Contour.ContourSettings.Items(JJ).YCoordP(1) * Contour.Meta.Slope(Contour.Meta.iY)) + Contour.Meta.Intercept(Contour.Meta.iY)
                        AxisGeometry.SetPoint(TP(N), False, CInt(XX), CInt(YY), XYMinMax)
                    End If

                    ' The type array is sized after any closing point is added. GraphicsPath needs
                    ' exactly one type per point. Type 1 marks a line segment, so the path is the
                    ' polygon through TP.
                    Dim TP1AL(N) As Byte
                    For MM As Integer = 0 To N
                        TP1AL(MM) = 1
                    Next MM

                    ' Fill the contour region on the graph
                    LineRenderer.FillPolygon(0, 0, _
                        Contour.ContourLines.Line.Group(Contour.ContourSettings.Items(JJ).Level).Fill, _
                        N, TP, XYMinMax, GraphDevice)

                    Dim WGP As System.Drawing.Drawing2D.GraphicsPath = New System.Drawing.Drawing2D.GraphicsPath(TP, TP1AL)
                    Dim TR As Region = New Region(WGP)

                    ' The fill has already been painted. Excluding its region afterwards means
                    ' every later fill and drawing call skips this area, so the earlier,
                    ' lower-level fill stays visible there. ResetClip at the start keeps
                    ' exclusions from a previous draw from carrying over.
                    GraphDevice.ExcludeClip(TR)
                    TR.Dispose()
                    WGP.Dispose()

                End If

            Next JJ
        Next II
    End Sub


End Module
End Namespace
