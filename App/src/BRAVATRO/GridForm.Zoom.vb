' Handles zoom and focus for the grid form: the zoom buttons, slider and combo box all lead into
' ApplyZoom, which scales both spreads and resizes the split panels. The slider uses two scales.
' Values 400–1000 map to 40–100% as value/10, and values 1000–1900 map to 100–400% as 100 + (value
' − 1000)/3. Every handler converts with these same formulas. Pressing a zoom button takes one
' step snapped to a multiple of 10%, then runs a DoEvents loop that calls the repeat routine until
' the MouseUp handler clears IsZoomRepeating. FocusActiveCell scrolls the spreads so the active
' cell is visible, swapping row and column indices where the code pairs sheets transposed, and
' LoadGridData gathers numeric headings from the report entries.
Option Strict Off
Option Explicit On

Imports Charting
Imports Charting.ImportSettings
Imports Charting.StringTable2


Namespace BRAVATRO
    Partial Public NotInheritable Class GridForm
        Inherits System.Windows.Forms.Form


        ''' <summary>
        ''' True from a zoom button's MouseDown until its MouseUp. The press loops and both repeat
        ''' routines poll it, and DoEvents must run for the MouseUp handler to clear it.
        ''' </summary>
        Friend IsZoomRepeating As Boolean
        ''' <summary>
        ''' Milliseconds between the current HoldTimer reading and LastTickTime, used to keep
        ''' auto-repeat steps more than 20 ms apart.
        ''' </summary>
        Friend LastTickDelta As Long
        ''' <summary>
        ''' HoldTimer reading at the last auto-repeat step; set back to 0 on each button press.
        ''' </summary>
        Friend LastTickTime As Long
        ''' <summary>
        ''' Set to True at the end of each FocusActiveCell call.
        ''' </summary>
        Private _activeCellSynced As Boolean
        ''' <summary>
        ''' Brings the active cell of the sheet picked by ErrType into view and focuses the matching
        ''' spread. Each viewport test checks whether the index lies before the first visible
        ''' position or after the last one, and only then centers it, so a cell already on screen
        ''' does not scroll. In the preview and Primary-mode branches, a column scroll is followed
        ''' by SyncColumnView(True, 0).
        ''' </summary>
        Friend Sub FocusActiveCell(ByVal ErrType As FocusTarget)
            Dim j As Integer
            Dim i As Integer
            Dim TempRange As FarPoint.Win.Spread.Model.CellRange


            Select Case ErrType
                Case FocusTarget.PreviewSheet
                    Dim GV As FarPoint.Win.Spread.SheetView
                    GV = FpSpread2.ActiveSheet
                    If FpSpread2.GetViewportLeftColumn(0) > GV.ActiveColumnIndex Or FpSpread2.GetViewportRightColumn(0) < GV.ActiveColumnIndex Then
                        FpSpread2.ShowColumn(0, GV.ActiveColumnIndex, FarPoint.Win.Spread.HorizontalPosition.Center)
                        SyncColumnView(True, 0)
                    End If
                    If FpSpread2.GetViewportTopRow(0) > GV.ActiveRowIndex Or FpSpread2.GetViewportBottomRow(0) < GV.ActiveRowIndex Then
                        FpSpread2.ShowRow(0, GV.ActiveRowIndex, FarPoint.Win.Spread.VerticalPosition.Center)
                    End If
                    GV = Nothing
                    FpSpread2.Focus()
                Case FocusTarget.SecondarySheet
                    If VarInfoShowingFlag = False Then
                        VarInfoManuallyShowAllInfo()
                    End If
                    Dim GV As FarPoint.Win.Spread.SheetView
                    GV = FpSpread2.ActiveSheet
                    ' In Primary mode, FpSpread1 is scrolled with the secondary sheet's indices
                    ' unchanged.
                    If ViewMode = ViewMode2.Primary Then
                        If FpSpread1.GetViewportLeftColumn(0) > GV.ActiveColumnIndex Or FpSpread1.GetViewportRightColumn(0) < GV.ActiveColumnIndex Then
                            FpSpread1.ShowColumn(0, GV.ActiveColumnIndex, FarPoint.Win.Spread.HorizontalPosition.Center)
                            SyncColumnView(True, 0)
                        End If
                        If FpSpread1.GetViewportTopRow(0) > GV.ActiveRowIndex Or FpSpread1.GetViewportBottomRow(0) < GV.ActiveRowIndex Then
                            FpSpread1.ShowRow(0, GV.ActiveRowIndex, FarPoint.Win.Spread.VerticalPosition.Center)
                        End If
                    Else
                        ' Otherwise the active cell and every selected range are copied onto
                        ' DataSheet with the column passed where the row was, the same swap the
                        ' scroll tests below make.
                        DataSheet.SetActiveCell(GV.ActiveColumnIndex, GV.ActiveRowIndex)
                        ' Clearing first keeps earlier ranges on DataSheet from surviving
                        ' alongside the copied ones.
                        DataSheet.Models.Selection.ClearSelection()
                        For i = 0 To GV.SelectionCount - 1
                            TempRange = GV.Models.Selection(i)
                            DataSheet.Models.Selection.AddSelection(TempRange.Column, TempRange.Row, TempRange.ColumnCount, TempRange.RowCount)
                            TempRange = Nothing
                        Next i
                        ' Indices are swapped here: the active row index is tested against
                        ' FpSpread1's visible columns, and the active column index against its
                        ' visible rows.
                        If FpSpread1.GetViewportLeftColumn(0) > GV.ActiveRowIndex Or FpSpread1.GetViewportRightColumn(0) < GV.ActiveRowIndex Then
                            FpSpread1.ShowColumn(0, GV.ActiveRowIndex, FarPoint.Win.Spread.HorizontalPosition.Center)
                        End If
                        If FpSpread1.GetViewportTopRow(0) > GV.ActiveColumnIndex Or FpSpread1.GetViewportBottomRow(0) < GV.ActiveColumnIndex Then
                            FpSpread1.ShowRow(0, GV.ActiveColumnIndex, FarPoint.Win.Spread.VerticalPosition.Center)
                        End If
                    End If
                    GV = Nothing
                    FpSpread1.Focus()
                Case FocusTarget.MainSheet

                    If VarInfoShowingFlag = False Then
                        VarInfoManuallyShowAllInfo()
                    End If

                    Dim GV As FarPoint.Win.Spread.SheetView
                    GV = DataSheet
                    If ViewMode = ViewMode2.Primary Then
                        ' In Primary mode, DataSheet's active cell and selections are mirrored
                        ' onto FpSpread2 with rows and columns exchanged, and FpSpread1 is
                        ' scrolled with the same swap.
                        FpSpread2.ActiveSheet.SetActiveCell(GV.ActiveColumnIndex, GV.ActiveRowIndex)
                        FpSpread2.ActiveSheet.Models.Selection.ClearSelection()
                        For j = 0 To GV.SelectionCount - 1
                            TempRange = GV.Models.Selection(j)
                            FpSpread2.ActiveSheet.Models.Selection.AddSelection(TempRange.Column, TempRange.Row, TempRange.ColumnCount, TempRange.RowCount)
                            TempRange = Nothing
                        Next j
                        If FpSpread1.GetViewportLeftColumn(0) > GV.ActiveRowIndex Or FpSpread1.GetViewportRightColumn(0) < GV.ActiveRowIndex Then
                            FpSpread1.ShowColumn(0, GV.ActiveRowIndex, FarPoint.Win.Spread.HorizontalPosition.Center)
                            SyncColumnView(True, 0)
                        End If
                        If FpSpread1.GetViewportTopRow(0) > GV.ActiveColumnIndex Or FpSpread1.GetViewportBottomRow(0) < GV.ActiveColumnIndex Then
                            FpSpread1.ShowRow(0, GV.ActiveColumnIndex, FarPoint.Win.Spread.VerticalPosition.Center)
                        End If

                    Else
                        ' Otherwise FpSpread1 is scrolled with DataSheet's indices as they are.
                        If FpSpread1.GetViewportLeftColumn(0) > GV.ActiveColumnIndex Or FpSpread1.GetViewportRightColumn(0) < GV.ActiveColumnIndex Then
                            FpSpread1.ShowColumn(0, GV.ActiveColumnIndex, FarPoint.Win.Spread.HorizontalPosition.Center)
                        End If
                        If FpSpread1.GetViewportTopRow(0) > GV.ActiveRowIndex Or FpSpread1.GetViewportBottomRow(0) < GV.ActiveRowIndex Then
                            FpSpread1.ShowRow(0, GV.ActiveRowIndex, FarPoint.Win.Spread.VerticalPosition.Center)
                        End If
                    End If
                    GV = Nothing
                    FpSpread1.Focus()
            End Select

            _activeCellSynced = True
        End Sub
        ''' <summary>
        ''' MouseDown on the zoom-in button: turns the icon red, advances the slider one step, snaps
        ''' the result down to a multiple of 10%, then stays in a DoEvents loop that drives
        ''' auto-repeat until release. Each change to Value raises ValueChanged, so UpdateZoomText
        ''' may apply intermediate zooms before the snapped one.
        ''' </summary>
        Private Sub ZoomInClicked(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles ZoomInButton.MouseDown
            Dim ZoomPercent As Integer
            IsZoomRepeating = True
            ZoomInButton().BackgroundImage = DpiScaler.ResizeImage(ImageResources.Zoom_Plus_Red, 1, True)

            '10-29-2005.  enhanced zoom in button
            If TrackBarZoomSlider().Value <= 900 Then
                ' Up to 90%, a press adds 100 units, that is 10%.
                TrackBarZoomSlider().Value = TrackBarZoomSlider().Value + 100
            ElseIf TrackBarZoomSlider().Value <= 1000 Then
                ' Between 90% and 100%, this reduces to 1000 + (10 − (1000 − v)/10)·3. For v = 950
                ' it gives 1015 (105%), which the floor snap below turns into 1000 (100%); for v =
                ' 1000 it gives 1030 (110%).
                TrackBarZoomSlider().Value = ((TrackBarZoomSlider().Value + 1000) - TrackBarZoomSlider().Value) + (10 - (1000 - TrackBarZoomSlider().Value) / 10) * 3
            ElseIf TrackBarZoomSlider().Value <= 1870 Then
                ' Above 100%, each 30 units is 10%.
                TrackBarZoomSlider().Value = TrackBarZoomSlider().Value + 30
            Else 'just make it 1900
                TrackBarZoomSlider().Value = 1900
            End If


            'THIS SECTION ALWAYS MAKES THE ACTUAL ZOOM NUMBER THE WHOLE NUMBER
            If TrackBarZoomSlider().Value <= 1000 Then
                ZoomPercent = CInt(TrackBarZoomSlider().Value / 10)
            Else
                ZoomPercent = CInt(100 + (TrackBarZoomSlider().Value - 1000) / 3)
            End If
            ' Floors to a multiple of 10. For example, from 115% (1045) the step gives 1075, which
            ' is 125%, floored to 120% and stored back as 1060.
            ZoomPercent = CInt(10 * Math.Floor(ZoomPercent / 10))
            ' Inverse of the slider mapping, so the slider sits exactly on the snapped percentage.
            If ZoomPercent <= 100 Then
                TrackBarZoomSlider().Value = ZoomPercent * 10
            Else
                TrackBarZoomSlider().Value = 1000 + (ZoomPercent - 100) * 3
            End If
            ' GetText(29083) supplies the suffix shown after the number, which ApplyZoomFromText
            ' strips again.
            ZoomComboBox().Text = CStr(ZoomPercent) & GetText(29083)
            ApplyZoom(ZoomPercent)

            Application.DoEvents()
            LastTickDelta = 0
            LastTickTime = 0
            ' The stopwatch restarts on each press, so the 600 ms hold delay in the repeat routine
            ' counts from this MouseDown.
            HoldTimer.Reset()
            HoldTimer.Start()
            ' The handler does not return until the flag clears; DoEvents lets the MouseUp event
            ' run inside this loop.
            Do Until IsZoomRepeating = False
                Application.DoEvents()
                RepeatZoomIn()
            Loop

        End Sub
        ' Releasing a zoom button ends the repeat loop of ZoomInClicked or ZoomOutClicked.
        Private Sub ZoomButtonReleased(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles ZoomInButton.MouseUp, ZoomOutButton.MouseUp
            IsZoomRepeating = False
        End Sub
        ''' <summary>
        ''' One auto-repeat pass. After the button has been held 600 ms, it steps the slider by 10
        ''' units whenever more than 20 ms have passed since the previous step, and keeps stepping
        ''' in its own loop while that holds. Unlike the first press there is no snapping, so above
        ''' 100% the percent moves by about 3.3 and is rounded by CInt; for example, 1040 gives 113.
        ''' </summary>
        Private Sub RepeatZoomIn()
            Dim ElseLimitMet As Boolean
            ElseLimitMet = False
            ' With the flag cleared, control jumps past the checks, ElseLimitMet stays False and
            ' the loop body never runs.
            If IsZoomRepeating = False Then GoTo 1
            If TrackBarZoomSlider().Value < 1900 Then
                If HoldTimer.ElapsedMilliseconds >= 600 Then
                    LastTickDelta = HoldTimer.ElapsedMilliseconds - LastTickTime
                    If LastTickDelta > 20 Then
                        LastTickTime = HoldTimer.ElapsedMilliseconds
                        ElseLimitMet = True
                    End If
                End If
            End If
1:
            Do While ElseLimitMet = True
                ' Capped at 1900, the 400% end of the scale.
                If TrackBarZoomSlider().Value <= 1890 Then
                    TrackBarZoomSlider().Value = TrackBarZoomSlider().Value + 10
                Else
                    TrackBarZoomSlider().Value = 1900
                End If
                Dim ZoomPercent As Integer
                If TrackBarZoomSlider().Value <= 1000 Then
                    ZoomPercent = CInt(TrackBarZoomSlider().Value / 10)
                Else
                    ZoomPercent = CInt(100 + (TrackBarZoomSlider().Value - 1000) / 3)
                End If

                ZoomComboBox().Text = CStr(ZoomPercent) & GetText(29083)
                ApplyZoom(ZoomPercent)

                Application.DoEvents()
                ElseLimitMet = False
                ' Same gates as above, checked again after each step, so the inner loop goes on
                ' only while the button is held, the maximum is not reached and the 20 ms spacing
                ' has passed.
                If IsZoomRepeating = True Then
                    If TrackBarZoomSlider().Value < 1900 Then
                        If HoldTimer.ElapsedMilliseconds >= 600 Then
                            LastTickDelta = HoldTimer.ElapsedMilliseconds - LastTickTime
                            If LastTickDelta > 20 Then
                                LastTickTime = HoldTimer.ElapsedMilliseconds
                                ElseLimitMet = True
                            End If
                        End If
                    End If
                End If
            Loop
        End Sub
        ''' <summary>
        ''' Mirror of ZoomInClicked for zooming out, snapping up to a multiple of 10% with
        ''' Math.Ceiling instead of down.
        ''' </summary>
        Private Sub ZoomOutClicked(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles ZoomOutButton.MouseDown
            Dim ZoomPercent As Integer
            IsZoomRepeating = True
            ZoomOutButton().BackgroundImage = DpiScaler.ResizeImage(ImageResources.Zoom_Minus_Red, 1, True)

            '10-29-2005.  enhanced zoom out button
            If TrackBarZoomSlider().Value >= 1030 Then   'down to 100%
                TrackBarZoomSlider().Value = TrackBarZoomSlider().Value - 30
            ElseIf TrackBarZoomSlider().Value >= 1000 Then  'descend to 1000
                ' For 1000–1029 this reduces to 900 + 10·(v − 1000)/3, so v = 1000 gives 900
                ' (90%).
                TrackBarZoomSlider().Value = (TrackBarZoomSlider().Value - (TrackBarZoomSlider().Value - 1000)) - (100 - 10 * (TrackBarZoomSlider().Value - 1000) / 3)
            ElseIf TrackBarZoomSlider().Value >= 500 Then
                TrackBarZoomSlider().Value = TrackBarZoomSlider().Value - 100
            Else
                ' Below 500, the slider goes straight to 400, the 40% floor.
                TrackBarZoomSlider().Value = 400
            End If


            'THIS SECTION ALWAYS MAKES THE ACTUAL ZOOM NUMBER THE WHOLE NUMBER
            If TrackBarZoomSlider().Value <= 1000 Then
                ZoomPercent = CInt(TrackBarZoomSlider().Value / 10)
            Else
                ZoomPercent = CInt(100 + (TrackBarZoomSlider().Value - 1000) / 3)
            End If
            ' For example, from 115% (1045) the step gives 1015, which is 105%, rounded up to 110%
            ' and stored as 1030.
            ZoomPercent = CInt(10 * Math.Ceiling(ZoomPercent / 10))
            If ZoomPercent <= 100 Then
                TrackBarZoomSlider().Value = ZoomPercent * 10
            Else
                TrackBarZoomSlider().Value = 1000 + (ZoomPercent - 100) * 3
            End If
            ZoomComboBox().Text = CStr(ZoomPercent) & GetText(29083)
            ApplyZoom(ZoomPercent)

            Application.DoEvents()
            LastTickDelta = 0
            LastTickTime = 0
            HoldTimer.Reset()
            HoldTimer.Start()
            Do Until IsZoomRepeating = False
                Application.DoEvents()
                RepeatZoomOut()
            Loop
        End Sub
        ''' <summary>
        ''' Auto-repeat for zooming out: the same 600 ms hold delay and 20 ms spacing as
        ''' RepeatZoomIn, stepping down 10 units at a time and stopping at 400.
        ''' </summary>
        Private Sub RepeatZoomOut()
            Dim ElseLimitMet As Boolean
            ElseLimitMet = False
            If IsZoomRepeating = False Then GoTo 1
            If TrackBarZoomSlider().Value < 1900 Then
                If HoldTimer.ElapsedMilliseconds >= 600 Then
                    LastTickDelta = HoldTimer.ElapsedMilliseconds - LastTickTime
                    If LastTickDelta > 20 Then
                        LastTickTime = HoldTimer.ElapsedMilliseconds
                        ElseLimitMet = True
                    End If
                End If
            End If
1:
            Do While ElseLimitMet = True
                If TrackBarZoomSlider().Value >= 410 Then
                    TrackBarZoomSlider().Value = TrackBarZoomSlider().Value - 10
                Else
                    TrackBarZoomSlider().Value = 400
                End If
                Dim ZoomPercent As Integer
                If TrackBarZoomSlider().Value <= 1000 Then
                    ZoomPercent = CInt(TrackBarZoomSlider().Value / 10)
                Else
                    ZoomPercent = CInt(100 + (TrackBarZoomSlider().Value - 1000) / 3)
                End If

                ZoomComboBox().Text = CStr(ZoomPercent) & GetText(29083)
                ApplyZoom(ZoomPercent)

                Application.DoEvents()
                ElseLimitMet = False
                If IsZoomRepeating = True Then
                    ' The continue test uses the 400 floor.
                    If TrackBarZoomSlider().Value > 400 Then
                        If HoldTimer.ElapsedMilliseconds >= 600 Then
                            LastTickDelta = HoldTimer.ElapsedMilliseconds - LastTickTime
                            If LastTickDelta > 20 Then
                                LastTickTime = HoldTimer.ElapsedMilliseconds
                                ElseLimitMet = True
                            End If
                        End If
                    End If
                End If
            Loop
        End Sub
        ''' <summary>
        ''' Runs on every slider change, including those made by the other handlers; converts the
        ''' value to a percent without snapping and applies it.
        ''' </summary>
        Private Sub UpdateZoomText(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles TrackBarZoomSlider.ValueChanged
            Dim ZoomPercent As Integer

            If TrackBarZoomSlider().Value <= 1000 Then
                ZoomPercent = CInt(TrackBarZoomSlider().Value / 10)
            Else
                ZoomPercent = CInt(100 + (TrackBarZoomSlider().Value - 1000) / 3)
            End If
            ZoomComboBox().Text = CStr(ZoomPercent) & GetText(29083)
            ApplyZoom(ZoomPercent)

        End Sub
        ''' <summary>
        ''' Parses the combo box text, removing one trailing character when it equals
        ''' GetText(29083). Non-numeric text falls back to 100, and numbers are clamped to 40–400
        ''' and rounded by CInt; for example, 250 gives slider 1000 + 150·3 = 1450.
        ''' </summary>
        Private Sub ApplyZoomFromText()
            Dim EditText As String
            Dim FinalNumber As Integer
            EditText = ZoomComboBox().Text.Trim
            If Microsoft.VisualBasic.Right(EditText, 1) = GetText(29083) Then
                EditText = Microsoft.VisualBasic.Left(EditText, EditText.Length - 1)
                EditText = EditText.Trim
            End If
            If IsNumeric(EditText) Then
                FinalNumber = CInt(Math.Min(Math.Max(CDbl(EditText), 40), 400))
            Else
                FinalNumber = 100
            End If
            If FinalNumber > 400 Then FinalNumber = 400
            If FinalNumber < 40 Then FinalNumber = 40
            ZoomComboBox().Text = CStr(FinalNumber) & GetText(29083)
            ApplyZoom(FinalNumber)
            ' Setting the slider last raises ValueChanged, and for whole numbers in range the
            ' percent UpdateZoomText recomputes equals FinalNumber; for example, 133 maps to 1099,
            ' which maps back to 133.
            If FinalNumber <= 100 Then
                TrackBarZoomSlider().Value = FinalNumber * 10
            Else
                TrackBarZoomSlider().Value = 1000 + (FinalNumber - 100) * 3
            End If
        End Sub
        ''' <summary>
        ''' Central zoom routine. It applies NewZoom/100 to both spreads and DefaultScale, then
        ''' rescales the split-panel sizes by ExRatio, which is DefaultScale raised below 100% and
        ''' lowered above 200%. For example, 50% gives 0.5 × 1.2 = 0.6, and 250% gives 2.5 × 0.96 =
        ''' 2.4.
        ''' </summary>
        Private Sub ApplyZoom(ByVal NewZoom As Single)
            FpSpread2.ZoomFactor = NewZoom / 100
            FpSpread1.ZoomFactor = NewZoom / 100
            DefaultScale = NewZoom / 100
            CreateGoToColButton(DefaultScale)

            Dim ExRatio As Single
            ExRatio = DefaultScale
            If NewZoom < 70 Then
                ExRatio = ExRatio * 1.2
            ElseIf NewZoom < 100 Then
                ExRatio = ExRatio * 1.1
            ElseIf NewZoom > 200 Then
                ExRatio = ExRatio * 0.96
            End If
            ' Both the panel minimum and the Primary-mode splitter position follow ExRatio.
            PanelMinSize = CInt(BaseWidth * ExRatio)
            SavedLastRow = CInt(BaseHeight * ExRatio)

            ' The splitter moves in steps of one scaled default row height.
            GridSplitContainer().SplitterIncrement = CInt(FpSpread2.ActiveSheet.Rows.Default.Height * ExRatio)
            NextRow = PanelMinSize + 1
            GridSplitContainer().Panel1MinSize = PanelMinSize
            ' Primary mode puts the splitter at the saved scaled position; other modes snap the
            ' current position onto the grid NextRow + n·increment.
            If ViewMode = ViewMode2.Primary Then
                GridSplitContainer().SplitterDistance = SavedLastRow
            Else
                Dim NewLocation As Integer
                NewLocation = NextRow
                ' Walks up to the first grid position beyond the current distance.
                Do Until NewLocation > GridSplitContainer().SplitterDistance
                    NewLocation = NewLocation + GridSplitContainer().SplitterIncrement
                Loop

                ' Picks the nearer of that position and the one below it. With NextRow 41,
                ' increment 20 and distance 95, the walk reaches 101 and 6 ≤ 10, so 101; with
                ' distance 85 it also reaches 101, but 16 > 10, so 81.
                If (NewLocation - GridSplitContainer().SplitterDistance) > (GridSplitContainer().SplitterIncrement / 2) Then
                    GridSplitContainer().SplitterDistance = NewLocation - GridSplitContainer().SplitterIncrement
                Else
                    GridSplitContainer().SplitterDistance = NewLocation
                End If
            End If

            ClampSplitter()
        End Sub
        ''' <summary>
        ''' Works in the reverse direction: reads FpSpread2's zoom, clamps it to 40–400% and moves
        ''' the slider and text to match. The slider assignment raises ValueChanged, so
        ''' UpdateZoomText applies that zoom again to both spreads.
        ''' </summary>
        Private Sub SyncZoomFromSheet()
            Dim ZoomPercent As Integer

            ZoomPercent = CInt(FpSpread2.ZoomFactor * 100)
            If ZoomPercent > 400 Then ZoomPercent = 400
            If ZoomPercent < 40 Then ZoomPercent = 40

            If ZoomPercent <= 100 Then
                TrackBarZoomSlider().Value = ZoomPercent * 10
            Else
                TrackBarZoomSlider().Value = 1000 + (ZoomPercent - 100) * 3
            End If

            ZoomComboBox().Text = CStr(ZoomPercent) & GetText(29083)
        End Sub
        ''' <summary>
        ''' Walks the report entries and parses each one with a non-empty VarName. For every
        ''' variable whose heading is not Nothing, it stores the heading's first delimited field as
        ''' a Double in the 1-based SortStorage, counting them in u, then passes them to
        ''' AppHelpers.RankUniqueValues. Any exception, such as a non-numeric first field, ends the
        ''' method quietly through the empty Catch.
        ''' </summary>
        Private Sub LoadGridData()
            Dim ColHeaders() As String
            Dim tAns As String
            Dim u As Integer
            Dim SortStorage() As Double
            Dim tCount As Integer
            Dim tFn As Integer
            Dim VarList() As PlotData.VariableInfo
            Dim Layout As ButtonFactory.LayoutState
            Dim TempInt() As Double
            Dim i As Integer
            Dim j As Integer
            Dim k As Integer
            Dim p As Integer

            Try

                u = 0
                For i = 1 To ReportSettings.EntryCount
                    If ReportSettings.Entries(i).VarName <> "" Then
                        ' Cleared before each parse so a count left from the previous entry is not
                        ' reused.
                        tFn = 0
                        ButtonFactory.ParseRecord(i, tFn, VarList, tAns, Layout)
                        If tFn > 0 Then 'non blank variable currently in the grid
                            ' Makes room for up to tFn new values; the array is trimmed back to u
                            ' afterwards, since headings that are Nothing are skipped.
                            ReDim Preserve SortStorage(u + tFn)
                            For k = 1 To tFn
                                If VarList(k).Heading IsNot Nothing Then
                                    u = u + 1
                                    ' Splits the heading on the GetText(272517) delimiter, and
                                    ' only the first field is kept.
                                    tCount = LineParser.GetColumnCount(VarList(k).Heading, GetText(272517), ColHeaders)
                                    SortStorage(u) = CDbl(ColHeaders(1))
                                End If
                            Next k
                            ReDim Preserve SortStorage(u)
                        End If
                    End If
                Next i

                AppHelpers.RankUniqueValues(u, SortStorage, 0, TempInt)
                j = 1
                For p = 1 To 2752
                    If p = TempInt(j) Then
                        j = j + 1
                    End If
                Next p
            Catch ex As Exception
            End Try

        End Sub
    End Class
End Namespace
