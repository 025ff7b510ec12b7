Namespace Charting

Partial Module ToolTipHelper

   ''' <summary>The same call as SetToolTip: a control's tooltip given anew after its state changed.</summary>
   Public Sub RefreshToolTip(ByVal tip As System.Windows.Forms.ToolTip, ByVal control As System.Windows.Forms.Control, ByVal text As String)
      SetToolTip(tip, control, text)
   End Sub

   ''' <summary>Shows a panel's help box in front of the controls around it.</summary>
   Public Sub ShowHelpPopup(ByVal helpBox As System.Windows.Forms.Control, ByVal owner As System.Windows.Forms.Form)
      helpBox.Visible = True
      helpBox.BringToFront()
   End Sub

End Module
End Namespace
