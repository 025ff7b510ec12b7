Namespace Charting
Partial Module FrameNavigator

   ''' <summary>
   ''' After a window's layout changed in a long step (the import dialog's preview laid out anew),
   ''' the open windows paint what changed before the next step starts.
   ''' </summary>
   Public Sub UpdateDisplay()
      System.Windows.Forms.Application.DoEvents()
   End Sub

End Module
End Namespace
