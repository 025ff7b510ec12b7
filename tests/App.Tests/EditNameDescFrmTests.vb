Imports System.Windows.Forms

Public Class EditNameDescFrmTests
    ' Acts on the dialog once it is shown: types a new name and presses OK or Cancel.
    Private Shared Function Answer(ByVal typed As String, ByVal pressOk As Boolean) As Timer
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               Dim frm = Application.OpenForms.OfType(Of BRAVATRO.EditNameDescFrm)().FirstOrDefault()
                               If frm Is Nothing OrElse Not frm.Visible Then Return
                               t.Stop()
                               frm.TB_Name.Text = typed
                               If pressOk Then frm.Btn_OK.PerformClick() Else frm.Btn_Cancel.PerformClick()
                           End Sub
        t.Start()
        Return t
    End Function

    <Fact>
    Public Sub DoEditReturnsTheTypedNameOnOkAndKeepsTheOldOneOnCancel()
        Dim name As String = "List1"
        Using Answer("Ages", True)
            Assert.Equal(DialogResult.OK, BRAVATRO.EditNameDescFrm.DoEdit(name, "Name", "Rename", Nothing))
        End Using
        Assert.Equal("Ages", name)

        Using Answer("Other", False)
            Assert.Equal(DialogResult.Cancel, BRAVATRO.EditNameDescFrm.DoEdit(name, "Name", "Rename", Nothing))
        End Using
        Assert.Equal("Ages", name)
    End Sub
End Class
