Namespace Charting
Partial Module FrameNavigator

   ''' <summary>
   ''' Before another data file is read: the notices that ExpressionParser shows at most once (their
   ''' ReportSettings flags NoticeShown1 to 5 depend on the data file's type) may show again for it.
   ''' </summary>
   Public Sub PrepareForNewMessages()
      ReportSettings.NoticeShown1 = False
      ReportSettings.NoticeShown2 = False
      ReportSettings.NoticeShown3 = False
      ReportSettings.NoticeShown4 = False
      ReportSettings.NoticeShown5 = False
   End Sub

End Module
End Namespace
