Namespace Charting
Partial Module FrameNavigator

   ''' <summary>
   ''' After the data grid of the main window took the focus (a file opened): the variable
   ''' information grid above it follows the data grid's columns. With the information showing in
   ''' the primary view each of its column viewports starts at the data grid's left column, as
   ''' GridForm.SetVarInfoShowing lines them up when the panel opens.
   ''' </summary>
   Public Sub VarInfoShiftCntrl()
      Dim Frm As BRAVATRO.GridForm = AppContext.ChartFormFactory.GetMainForm()
      If Not Frm.VarInfoShowingFlag Or Frm.ViewMode <> ImportSettings.ViewMode2.Primary Then Exit Sub
      For i As Integer = 0 To Frm.FpSpread1.GetColumnViewportCount - 1
         Frm.FpSpread2.SetViewportLeftColumn(i, Frm.FpSpread1.GetViewportLeftColumn(i))
      Next
   End Sub

End Module
End Namespace
