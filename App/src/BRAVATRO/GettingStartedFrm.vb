' Prepares the getting-started form the first time it becomes active: each button image goes
' through the DPI resizer, the whole form is scaled, the form is centered on _ownerForm, and the
' checkbox is loaded from the report settings. FormIs3DOrMore marks that this setup has been done.
Namespace BRAVATRO

'-----------------------------------------------------------------------------------------
'                                  GettingStartedFrm
'-----------------------------------------------------------------------------------------
Partial Public NotInheritable Class GettingStartedFrm
    Inherits Form

    Private FormIs3DOrMore As Boolean
    ''' <summary>
    ''' Must be assigned before the form is first activated, because the centering step reads it as
    ''' the owner to center on.
    ''' </summary>
    Friend _ownerForm As Form
    '-----------------------------------------------------------------------------------------
    '                                  Activated
    '-----------------------------------------------------------------------------------------
#Region " Activated "


    Private Sub GettingStartedFrm_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated

        ' Activated fires every time the form regains focus, so this guard keeps the images and
        ' form from being scaled and repositioned again.
        If FormIs3DOrMore = False Then
            Btn_GettingStartedVideo.Image = Charting.DpiScaler.ResizeImage(Btn_GettingStartedVideo.Image, 1.0R, True)
            Btn_DemoVideo.Image = Charting.DpiScaler.ResizeImage(Btn_DemoVideo.Image, 1.0R, True)
            Btn_TrainingVideos.Image = Charting.DpiScaler.ResizeImage(Btn_TrainingVideos.Image, 1.0R, True)
            Btn_Documentation.Image = Charting.DpiScaler.ResizeImage(Btn_Documentation.Image, 1.0R, True)
            Btn_ContactUs.Image = Charting.DpiScaler.ResizeImage(Btn_ContactUs.Image, 1.0R, True)

            Charting.DpiScaler.ScaleForm(Me, False)
            Charting.AppHelpers.PositionForm(Charting.AppHelpers.FormPosition.CenterOnOwner, _ownerForm, Me)

            ' The box is checked only when NoMoreOnStart is exactly 1; 0 or any other value leaves
            ' it unchecked.
            CheckBox_NoMoreMessage.Checked = (Charting.ReportSettings.NoMoreOnStart = 1)

            ' Set last, so the next activation skips this block.
            FormIs3DOrMore = True

        End If

    End Sub

#End Region ' Activated

End Class

End Namespace
