' Paints owner-drawn tooltips and rewrites tooltip text across a form. SetTooltipsForm walks a
' control tree recursively and passes each non-empty tooltip through ExpandToolTipText, which
' resolves numeric message keys, wraps the text and rejoins it line by line. DrawToolTip paints a
' gradient box with a border, then draws the lines held in the module-level RichToolTip at their
' stored positions.
Namespace Charting

Partial Module ToolTipHelper

   Private RichToolTip As RichTextHelper.LineBlock
   Public IsEnabled As Boolean

   Friend Sub DrawToolTip(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawToolTipEventArgs)
      Dim brush As New System.Drawing.Drawing2D.LinearGradientBrush(e.Bounds, ToolTipGradientTop, ToolTipGradientBottom, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
      Try
         e.Graphics.FillRectangle(brush, e.Bounds)
      Finally
         If brush IsNot Nothing Then
            brush.Dispose()
         End If
      End Try
      Using borderPen As New System.Drawing.Pen(ToolTipBorderColor)
         ' Width and height are reduced by 1 so that the border's right and bottom edges fall
         ' inside the bounds instead of being clipped.
         e.Graphics.DrawRectangle(borderPen, New System.Drawing.Rectangle(e.Bounds.X, e.Bounds.Y, e.Bounds.Width - 1, e.Bounds.Height - 1))
      End Using

      For i As Integer = 1 To RichToolTip.Count
         Using lineBrush As New System.Drawing.SolidBrush(RichToolTip.Lines(i).Color)
            e.Graphics.DrawString(RichToolTip.Lines(i).Text, RichToolTip.Lines(i).Font, lineBrush, _
               RichToolTip.Lines(i).X, RichToolTip.Lines(i).Y)
         End Using
      Next
   End Sub

   Public Sub SetTooltipsForm(ByRef ToolTip1 As System.Windows.Forms.ToolTip, ByRef ControlX As System.Windows.Forms.Control)
      Dim ChildControl As System.Windows.Forms.Control
      Dim CurrentToolTip As String
      For Each ChildControl In ControlX.Controls
         ' Containers are not treated as tooltip targets themselves, and the recursion reaches
         ' their children at any depth.
         If Not RichTextHelper.IsContainerControl(ChildControl) Then
            CurrentToolTip = ToolTip1.GetToolTip(ChildControl)
            If Len(CurrentToolTip) > 0 Then
               ExpandToolTipText(CurrentToolTip)
               ToolTip1.SetToolTip(ChildControl, CurrentToolTip)
            End If
         Else
            SetTooltipsForm(ToolTip1, ChildControl)
         End If
      Next ChildControl
   End Sub

   Public Sub ExpandToolTipText(ByRef ToolTip As String)
      Dim textBlock As RichTextHelper.LineBlock
      Dim i As Integer

      If Len(ToolTip) > 0 Then
         textBlock = Nothing
         textBlock.Text = ToolTip
         ToolTip = ""
         ' Numeric text is a key into ReportSettings.Messages, and because CInt rounds, "3.7"
         ' would look up entry 4.
         If IsNumeric(textBlock.Text) Then
            textBlock.Text = ReportSettings.Messages(CInt(textBlock.Text))
         End If
         RichTextHelper.MTextWrap(textBlock, True)
         SetMTextWidth(textBlock)
         ' Each wrapped line is trimmed and followed by a separator string, and one trailing
         ' string closes the result, while empty input leaves ToolTip unchanged.
         For i = 1 To textBlock.Count
            ToolTip = ToolTip & Trim(textBlock.Lines(i).Text) & StringTable2.GetText(175687)
         Next i
         ToolTip = ToolTip & StringTable2.GetText(278581)
      End If
   End Sub

End Module
End Namespace
