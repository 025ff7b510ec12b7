Namespace Charting
Partial Module FrameNavigator

   ''' <summary>The state of the program's licence (a MessageKinds.MessageKind): 6 and above is no valid licence.</summary>
   Public Function CurrModId() As Integer
      Return CInt(ReportSettings.LicenseInfo.Status)
   End Function

   ''' <summary>Moves the active window up so that its lower border stays on the screen's working area.</summary>
   Public Sub MyLowerBorder()
      Dim Frm As System.Windows.Forms.Form = System.Windows.Forms.Form.ActiveForm
      If Frm Is Nothing Then Exit Sub
      Dim Area As System.Drawing.Rectangle = System.Windows.Forms.Screen.FromControl(Frm).WorkingArea
      If Frm.Bottom > Area.Bottom Then Frm.Top = Math.Max(Area.Top, Area.Bottom - Frm.Height)
   End Sub

End Module
End Namespace
