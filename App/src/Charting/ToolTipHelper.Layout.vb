Namespace Charting

Partial Module ToolTipHelper

   ''' <summary>The colours of a drawn tooltip: a vertical gradient inside the program's border colour.</summary>
   Public ToolTipGradientTop As System.Drawing.Color = System.Drawing.Color.White
   Public ToolTipGradientBottom As System.Drawing.Color = System.Drawing.Color.FromArgb(221, 232, 245)
   Public ToolTipBorderColor As System.Drawing.Color = System.Drawing.Color.FromArgb(54, 112, 179)

   ''' <summary>
   ''' Lays the wrapped lines out one below the other, inside a small margin, and sets the block's
   ''' width to its widest line and its height to all lines.
   ''' </summary>
   Public Sub SetMTextWidth(ByRef block As RichTextHelper.LineBlock)
      Const Margin As Single = 3
      Dim y As Single = Margin
      block.Width = 0
      For i As Integer = 1 To block.Count
         Dim size As System.Drawing.Size = System.Windows.Forms.TextRenderer.MeasureText(block.Lines(i).Text, block.Lines(i).Font)
         block.Lines(i).X = Margin
         block.Lines(i).Y = y
         y += size.Height
         If size.Width > block.Width Then block.Width = size.Width
      Next
      block.Width += 2 * Margin
      block.Height = y + Margin
   End Sub

End Module
End Namespace
