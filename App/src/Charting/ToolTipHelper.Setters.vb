Namespace Charting

Partial Module ToolTipHelper

   ''' <summary>
   ''' Gives control the tooltip text on tip; an empty text removes it. The data window calls this
   ''' under several names (SetButtonToolTip, SetToolTipText, MakeToolTip).
   ''' </summary>
   Public Sub SetToolTip(ByVal tip As System.Windows.Forms.ToolTip, ByVal control As System.Windows.Forms.Control, ByVal text As String)
      tip.SetToolTip(control, text)
   End Sub

   Public Sub SetButtonToolTip(ByVal tip As System.Windows.Forms.ToolTip, ByVal control As System.Windows.Forms.Control, ByVal text As String)
      SetToolTip(tip, control, text)
   End Sub

   Public Sub SetToolTipText(ByVal tip As System.Windows.Forms.ToolTip, ByVal control As System.Windows.Forms.Control, ByVal text As String)
      SetToolTip(tip, control, text)
   End Sub

   Public Sub MakeToolTip(ByVal tip As System.Windows.Forms.ToolTip, ByVal control As System.Windows.Forms.Control, ByVal text As String)
      SetToolTip(tip, control, text)
   End Sub

End Module
End Namespace
