Namespace BRAVATRO
Partial Public NotInheritable Class EditNameDescFrm

    ''' <summary>Asks for a name (constructor 2: no description); on OK the edited name is passed back in Name.</summary>
    Public Shared Function DoEdit(ByRef Name As String, ByVal NameCaption As String, ByVal FormCaption As String, ByVal Owner As System.Windows.Forms.IWin32Window) As System.Windows.Forms.DialogResult
        Using frm As New EditNameDescFrm(Name, NameCaption, FormCaption)
            Dim result As System.Windows.Forms.DialogResult = frm.ShowDialog(Owner)
            If result = System.Windows.Forms.DialogResult.OK Then
                Name = frm.TB_Name.Text
            End If
            Return result
        End Using
    End Function

    ''' <summary>StartPosition is Manual: the dialog is centred over its owner (or the screen) when it shows.</summary>
    Private Sub EditNameDescFrm_Shown(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim area As System.Drawing.Rectangle
        If Me.Owner IsNot Nothing Then
            area = Me.Owner.Bounds
        Else
            area = System.Windows.Forms.Screen.FromControl(Me).WorkingArea
        End If
        Me.Location = New System.Drawing.Point(area.Left + (area.Width - Me.Width) \ 2, area.Top + (area.Height - Me.Height) \ 2)
        TB_Name.Focus()
    End Sub

    Private Sub Btn_OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_OK.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

End Class
End Namespace
