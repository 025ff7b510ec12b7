' Shows a modal message dialog with a title, note text, icon and optional "no more message" check
' box, and reports which button closed it. ShowInfo fills the form, sets button captions from the
' MessageBoxButtons value, blocks in ShowDialog, then returns the dialog result and writes the
' check box state back through OutputIndex. ShowNoDataWarning uses it for the no-data panel case,
' with the shared DialogOutcome as the in/out value, and skips it once NoDataWarningShown is set.
Imports BRAVATRO


Namespace BRAVATRO
Partial Public Class InformationFrm

    Dim CloseByCode As Boolean
    Friend _noMoreMessageValue As Integer
    Dim RF As System.Windows.Forms.Form
    Friend _isNoMoreMessageChecked As Boolean
    Friend _messageButtons As MessageBoxButtons

    Private Function ShowInfo(ByVal Title As String, ByVal Note As String, ByRef Icon1 As System.Drawing.Icon, ByVal Width1 As Integer, ByVal Height1 As Integer, ByRef RF As Form, ByVal ShowCheckBox As Boolean, ByRef OutputIndex As Integer, ByVal IconStyle As MessageBoxButtons) As DialogResult

        Me.Text = Title
        Me.PictureBoxNC1.Image = Charting.DpiScaler.ResizeImage(Icon1.ToBitmap, 1, True)

        ' A zero in either dimension keeps the form's existing size.
        If Width1 <> 0 And Height1 <> 0 Then
            Me.Size = New Size(Width1, Height1)
        End If
        Me.RF = RF

        Me.CheckBox_NoMoreMessage.Visible = ShowCheckBox
        ' Any nonzero OutputIndex pre-ticks the box; a change here raises CheckedChanged, which
        ' seeds the field read after the dialog closes.
        Me.CheckBox_NoMoreMessage.Checked = OutputIndex

        Charting.RichTextHelper.AppendNote(Me.RichTextBox_Notes, Note)
        Me._messageButtons = IconStyle

        Select Case Me._messageButtons
            Case MessageBoxButtons.YesNo
                Me.OKBtn.Text = Charting.StringTable2.GetText(339578) '"Yes"
                Me.CancelBtn.Text = Charting.StringTable2.GetText(339587)  '"No"
            Case MessageBoxButtons.OK
                ' With OK only, the OK button takes the Cancel button's place and Cancel is
                ' hidden.
                Me.OKBtn.Left = Me.CancelBtn.Left
                Me.CancelBtn.Visible = False
                Me.OKBtn.Text = Charting.StringTable2.GetText(44178) '"OK"
                Me.CancelBtn.Text = Charting.StringTable2.GetText(44143) '"Cancel"
            Case Else
                Me.OKBtn.Text = Charting.StringTable2.GetText(44178) '"OK"
                Me.CancelBtn.Text = Charting.StringTable2.GetText(44143) '"Cancel"
        End Select

        Me.ShowDialog()
        ShowInfo = Me.DialogResult

        If ShowCheckBox Then
            ' CInt(True) is -1 in Visual Basic, so Abs turns a ticked box into 1 and an unticked
            ' one into 0.
            OutputIndex = System.Math.Abs(CInt(Me._isNoMoreMessageChecked))
        Else
            OutputIndex = 0
        End If

    End Function

    ' The box's state is what ShowInfo hands back through OutputIndex.
    Private Sub CheckBox_NoMoreMessage_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox_NoMoreMessage.CheckedChanged
        _isNoMoreMessageChecked = CheckBox_NoMoreMessage.Checked
    End Sub

    Friend Sub ShowNoDataWarning(ByVal Style As Enums._GraphicsInitType, ByRef RefFrm As Form)
        ' Runs only while no earlier outcome is stored and the style is the no-data panel.
        If Charting.ReportSettings.DialogOutcome = 0 And Style = Enums._GraphicsInitType.PanelFrmNoData Then
            If Not Charting.ReportSettings.NoDataWarningShown Then

                Call ShowInfo(Charting.StringTable2.GetText(339594),
                        1422,
                        SystemIcons.Information, 666, 480,
                        RefFrm, True, Charting.ReportSettings.DialogOutcome, MessageBoxButtons.OK)
                ' An outcome of 1 means the box was ticked when the dialog closed.
                If Charting.ReportSettings.DialogOutcome = 1 Then
                    Charting.DpiScaler.GowebSite(Charting.DpiScaler.ConfigScope.App_Website_PurchaseURL, Charting.StringTable2.GetText(149432), Charting.StringTable2.GetText(339601), Trim(CStr(Charting.ReportSettings.DialogOutcome)), True)
                End If

                ' Set whatever the outcome, so later calls skip the dialog.
                Charting.ReportSettings.NoDataWarningShown = True
            End If
        End If
    End Sub
End Class
End Namespace
