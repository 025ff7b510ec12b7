' Controls the layout of a form with two spreadsheet controls divided by a split container.
' FpSpread1 shows the data, and FpSpread2 shows either VarInfoSheet or VarInfoSheetVertical, which
' is its transposed form. SetVarInfoShowing expands or collapses the info panel and calls
' LayoutPanels to size the toolbar panels. SwitchSheet swaps the active info sheet, carries the
' active cell across with rows and columns exchanged, and restores the splitter distance that
' ClampSplitter last recorded for that mode. Column width drags on FpSpread1 are captured into one
' of two width-state fields, chosen by sheet.
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports TXTextControl
Imports RENLEVO1
Imports Charting


Namespace BRAVATRO


Partial Public NotInheritable Class GridForm
   Inherits System.Windows.Forms.Form

   ''' <summary>
   ''' True only while SetVarInfoShowing copies viewport left columns from FpSpread1 to FpSpread2,
   ''' so scroll changes made by that loop can be told apart from other scrolling.
   ''' </summary>
   Dim _scrollSyncActive As Boolean
   ''' <summary>
   ''' Holds the last width snapshot from OnColumnWidthChanging for any sheet other than DataSheet;
   ''' _columnState holds the DataSheet one.
   ''' </summary>
   Dim _otherSheetColumnWidths As ValueModule.ColumnWidthState
   Dim _columnState As ValueModule.ColumnWidthState

   Friend Sub SetVarInfoShowing(ByVal Showing As Boolean)

      VarInfoShowingFlag = Showing
      If Showing Then
         ' The flag is cleared before the layout changes, and in this branch it is set again only
         ' after focus has moved to FpSpread2.
         UpdateFPSVIShortFlag = False
         CPnlShort.CurveMode = RENLEVO1.CornerCurveMode.UpperLeftLowerLeft
         CPnlShort.Height = DpiScaler.ScaleHeight(31)
         VarInfoButton.Image = DpiScaler.ResizeImage(ImageResources.Panel_Collapse_Dark, 1.0, True)
         VariableInfoMenuItem.Checked = True
         ShortVIBar.Visible = True
         ToolTipHelper.SetToolTipText(ShortFSToolTip, VarInfoButton, ReportSettings.TipTexts(37))
         GridSplitContainer.Panel1Collapsed = False
         ' Makes PnlS0 visible and widens TLPanel0 to fit it before the sheets are aligned.
         LayoutPanels(True)
         If ViewMode = ImportSettings.ViewMode2.Primary Then
            ' Matching the row header width and each viewport's left column keeps the info sheet's
            ' columns lined up under the data columns.
            VarInfoSheet.RowHeader.Columns(0).Width = VarInfoSheetVertical.RowHeader.Columns(0).Width
            _scrollSyncActive = True
            Dim i As Integer
            For i = 0 To FpSpread1.GetColumnViewportCount - 1
               FpSpread2.SetViewportLeftColumn(i, FpSpread1.GetViewportLeftColumn(i))
            Next
            _scrollSyncActive = False
         Else
            ' The vertical sheet is scrolled so its top row is the info sheet's active column, and
            ' DataSheet's active row follows that same index.
            VarInfoSheet.RowHeader.Columns(0).Width = FindRowLabelWidth
            FpSpread2.SetViewportTopRow(0, VarInfoSheet.ActiveColumnIndex)
            DataSheet.ActiveRowIndex = VarInfoSheet.ActiveColumnIndex
         End If
         FpSpread2.Focus()
         UpdateFPSVIShortFlag = True
      Else
         UpdateFPSVIShortFlag = False
         GridSplitContainer.Panel1Collapsed = True
         PnlS0.Visible = False
         CPnlShort.CurveMode = RENLEVO1.CornerCurveMode.UpperRightLowerRight
         ' When collapsed, the short panel takes PnlMas's full height and rounds its right corners
         ' instead of its left ones.
         CPnlShort.Height = PnlMas.Height
         VarInfoButton.Image = DpiScaler.ResizeImage(ImageResources.Panel_Expand_Dark, 1.0, True)

         LayoutPanels(False)
         ToolTipHelper.SetToolTipText(ShortFSToolTip, VarInfoButton, ReportSettings.TipTexts(36))
         VariableInfoMenuItem.Checked = False
         ShortVIBar.Visible = False
         VarInfoSheet.RowHeader.Columns(0).Width = FindRowLabelWidth
         FpSpread1.Focus()
      End If

   End Sub

   ''' <summary>
   ''' ViewMode is stored first so that UpdateStatusLabels, called at the end of either branch, sees
   ''' the new mode.
   ''' </summary>
   Friend Sub SwitchSheet(ByVal Sheet As ImportSettings.ViewMode2)

      ViewMode = Sheet
      If Sheet = ImportSettings.ViewMode2.Primary Then
         FpSpread2.ActiveSheet = VarInfoSheet
         ' Rows and columns swap between the two sheets. The code sheet's active row becomes the
         ' info sheet's active column, and the reverse in the other branch.
         VarInfoSheet.ActiveColumnIndex = VarInfoSheetVertical.ActiveRowIndex
         ' The code sheet's button column 10 maps to info row 0 rather than row 10.
         If VarInfoSheetVertical.ActiveColumnIndex = 10 Then
            VarInfoSheet.ActiveRowIndex = 0
         Else
            VarInfoSheet.ActiveRowIndex = VarInfoSheetVertical.ActiveColumnIndex
         End If
         VarInfoSheet.RowHeader.Columns(0).Width = VarInfoSheetVertical.RowHeader.Columns(0).Width
         ' Restores the height that ClampSplitter last recorded in Primary mode; the other branch
         ' restores MaxRow.
         GridSplitContainer.SplitterDistance = CurrentLastRow
         FpSpread2.ZoomFactor = DefaultScale
         Dim i As Integer
         ' For each FpSpread1 viewport index, FpSpread2 gains or loses one viewport while the
         ' counts differ, then copies the width and left column. For example, with 2 viewports
         ' against 1, a viewport is added at index 0, and both indices then get FpSpread1's
         ' widths.
         For i = 0 To FpSpread1.GetColumnViewportCount() - 1
            If FpSpread1.GetColumnViewportCount() > FpSpread2.GetColumnViewportCount() Then
               FpSpread2.AddViewport(-1, i)
            ElseIf FpSpread1.GetColumnViewportCount() < FpSpread2.GetColumnViewportCount() Then
               FpSpread2.RemoveViewport(-1, i)
            End If
            FpSpread2.SetViewportPreferredWidth(i, FpSpread1.GetViewportPreferredWidth(i))
            FpSpread2.ShowColumn(i, FpSpread1.GetViewportLeftColumn(i), HorizontalPosition.Left)
         Next
         UpdateFPSVIShortFlag = False
         UpdateStatusLabels()
         ToolTipHelper.SetToolTipText(ShortFSToolTip, PnlS0, ReportSettings.TipTexts(28))
      Else
         FpSpread2.ActiveSheet = VarInfoSheetVertical
         VarInfoSheet.RowHeader.Columns(0).Width = FindRowLabelWidth()
         ' The reverse of the Primary branch's swap: info row becomes code column and info column
         ' becomes code row.
         VarInfoSheetVertical.ActiveColumnIndex = VarInfoSheet.ActiveRowIndex
         VarInfoSheetVertical.ActiveRowIndex = VarInfoSheet.ActiveColumnIndex
         GridSplitContainer.SplitterDistance = MaxRow
         FpSpread2.ZoomFactor = DefaultScale
         ' Scrolls so the carried-over active cell is visible in the vertical sheet.
         FpSpread2.ShowActiveCell(VerticalPosition.Nearest, HorizontalPosition.Nearest)
         UpdateFPSVIShortFlag = True
         UpdateStatusLabels()
         ToolTipHelper.SetToolTipText(ShortFSToolTip, PnlS0, ReportSettings.TipTexts(29))
      End If

   End Sub

   ''' <summary>
   ''' TLPanel0 is the sum of its visible panels plus a DPI-scaled margin of 12 or 9. PnlMas is
   ''' placed 2 or 3 pixels right of whichever panel now precedes it.
   ''' </summary>
   Private Sub LayoutPanels(ByVal Flag As Boolean)

      If Flag Then
         PnlS0.Visible = True
         TLPanel0.Width = CPnlShort.Width + PnlS0.Width + PnlMas.Width + DpiScaler.ScaleByDpi(12)
         PnlMas.Left = PnlS0.Right + 2
      Else
         PnlS0.Visible = False
         TLPanel0.Width = CPnlShort.Width + PnlMas.Width + DpiScaler.ScaleByDpi(9)
         PnlMas.Left = CPnlShort.Right + 3
      End If

   End Sub

   ''' <summary>
   ''' In Primary mode the distance is kept between PanelMinSize and SavedLastRow; otherwise only
   ''' NextRow bounds it from below. The clamped value is saved for SwitchSheet to restore.
   ''' </summary>
   Private Sub ClampSplitter()

        If ViewMode = ImportSettings.ViewMode2.Primary Then
            If GridSplitContainer.SplitterDistance < PanelMinSize Then
                GridSplitContainer.SplitterDistance = PanelMinSize
            End If
            If GridSplitContainer.SplitterDistance > SavedLastRow Then
                GridSplitContainer.SplitterDistance = SavedLastRow
            End If
            CurrentLastRow = GridSplitContainer.SplitterDistance
        Else
            If GridSplitContainer.SplitterDistance < NextRow Then
                GridSplitContainer.SplitterDistance = NextRow
            End If
            MaxRow = GridSplitContainer.SplitterDistance
        End If

   End Sub

   Friend Sub SetExtraRowVisible(ByVal Value As Boolean)

      If Value Then
         VarInfoSheet.Rows(9).Visible = True
         VarInfoSheetVertical.Columns(9).Visible = True
         ' Row 9 of the info sheet and column 9 of the code sheet are shown or hidden
         ' together. With 10 rows this gives 22*10+48 = 268 before DPI scaling, or 246 when one
         ' row is hidden.
         BaseHeight = DpiScaler.ScaleHeight(22 * VarInfoSheet.RowCount + 48)
         ' SavedLastRow is reset to the new height so ClampSplitter's upper bound follows the row
         ' count.
         SavedLastRow = BaseHeight
      Else
         VarInfoSheet.Rows(9).Visible = False
         VarInfoSheetVertical.Columns(9).Visible = False
         BaseHeight = DpiScaler.ScaleHeight(22 * (VarInfoSheet.RowCount - 1) + 48)
         SavedLastRow = BaseHeight
      End If
      ' Reapplies the zoom so the new height takes effect; a DefaultScale of 1.0 is passed as 100.
      ApplyZoom(DefaultScale * 100)

   End Sub

   ''' <summary>
   ''' Records the new width plus, for each column range in the event, the widths the sheet reports
   ''' for every column in that range when the event fires.
   ''' </summary>
   Private Sub OnColumnWidthChanging(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.ColumnWidthChangingEventArgs) Handles FpSpread1.ColumnWidthChanging

        Dim ColumnWidthChange As ValueModule.ColumnWidthState
        Dim i, j, m As Integer

        ColumnWidthChange.NewWidth = e.Width
        ColumnWidthChange.RangeCount = e.ColumnList.Count
        ' Entries is sized to RangeCount, so valid indices run from 0 to RangeCount. The loop
        ' fills slots 1 to RangeCount; with two ranges, slots 1 and 2 are filled and slot 0 stays
        ' empty.
        ReDim ColumnWidthChange.Entries(ColumnWidthChange.RangeCount)
      For i = 1 To ColumnWidthChange.RangeCount
         Dim CCEA As FarPoint.Win.Spread.ColumnWidthChangeExtents
         CCEA = CType(e.ColumnList.Item(i - 1), FarPoint.Win.Spread.ColumnWidthChangeExtents)
         ColumnWidthChange.Entries(i).FirstColumn = CCEA.FirstColumn
         ColumnWidthChange.Entries(i).LastColumn = CCEA.LastColumn
         ' One slot per column, inclusive: columns 3 to 5 give Widths(2), which is indices 0 to 2,
         ' and j walks them in order.
         ReDim ColumnWidthChange.Entries(i).Widths(CCEA.LastColumn - CCEA.FirstColumn)
         j = 0
         For m = CCEA.FirstColumn To CCEA.LastColumn
            ColumnWidthChange.Entries(i).Widths(j) = CInt(e.View.GetSheetView.Columns(m).Width)
            j += 1
         Next m
      Next i
      ' The sheet is identified by name, so any sheet other than DataSheet goes to the other
      ' field.
      If e.View.GetSheetView.SheetName = DataSheet.SheetName Then
         _columnState = ColumnWidthChange
      Else
         _otherSheetColumnWidths = ColumnWidthChange
      End If

   End Sub

   ''' <summary>
   ''' Measures both strings in their grids' fonts, adds 4 pixels of padding to each, and returns
   ''' the larger width.
   ''' </summary>
   Public Function FindRowLabelWidth() As Integer

      Dim TextDataMessage As String = CStr(ReportSettings.VariableInformationFPSSheetTextDataChangeMessage)
      Dim LabelMessage As String = CStr(ReportSettings.SortColumnIndex)
      Dim g As Graphics = Nothing
      Try
         g = Me.CreateGraphics
         Dim SValueLength As Integer = CInt(g.MeasureString(TextDataMessage, FpSpread1.Font).Width + 4.0F)
         Dim SLabelLength As Integer = CInt(g.MeasureString(LabelMessage, FpSpread2.Font).Width + 4.0F)
         FindRowLabelWidth = MathHelper.Max(SValueLength, SLabelLength)
      Catch ex As Exception
         ' Fall back to an estimate from the message length
         FindRowLabelWidth = 25 + 7 * Len(TextDataMessage)
      End Try
      ' Disposal happens after the Try, whether or not measuring failed. The Nothing check covers
      ' a failure in CreateGraphics itself.
      If g IsNot Nothing Then g.Dispose()

   End Function

End Class

End Namespace
