Imports System.Windows.Forms

Public Class RenlevoControlsTests
    <Fact>
    Public Sub SplitButtonDropDownPicksAButton()
        Using form As New Form()
            Dim btn As New RENLEVO1.SplitButton With {.Size = New Drawing.Size(56, 36)}
            form.Controls.Add(btn)
            form.Show()
            Dim readied As Integer = 0, picked As Integer = -1
            ' The owner fills the window when it is about to open, as the forms do.
            AddHandler btn.GetWindowReady, Sub()
                                               readied += 1
                                               btn.ButtonCount = 3
                                               btn.DDWT.B(2).Text = "second"
                                           End Sub
            AddHandler btn.ButtonClicked, Sub(s, e) picked = CType(s, RENLEVO1.SplitButton).SelectedIndex
            btn.ShowDropDown()
            Assert.Equal(1, readied)
            Dim host = CType(btn.popupHelper.Items(0), ToolStripControlHost)
            Dim second = CType(host.Control.Controls("DDWT_B2"), Button)
            Assert.Equal("second", second.Text)
            second.PerformClick()
            ' B(2) is the second button: SelectedIndex counts from 0.
            Assert.Equal(1, picked)
        End Using
    End Sub
End Class

Public Class SettingsNumberTests
    <Fact>
    Public Sub ToDouble2ReadsPointOrCommaAndEmptyAsZero()
        Assert.Equal(2.5, Charting.ColorConversion.ToDouble2("2.5"))
        Assert.Equal(2.5, Charting.ColorConversion.ToDouble2("2,5"))
        Assert.Equal(-16777216.0, Charting.ColorConversion.ToDouble2(" -16777216 "))
        Assert.Equal(0.0, Charting.ColorConversion.ToDouble2(""))
    End Sub
End Class

Public Class ReportTemplateTests
    <Fact>
    Public Sub ReplaceFieldFillsEveryPlaceholderWithValueAndSuffix()
        Dim footnote As String = "n1=<a>, n2=<b>, again <a>"
        footnote = Charting.FormatHelpers.ReplaceField(footnote, "<a>", "12", ";")
        footnote = Charting.FormatHelpers.ReplaceToken(footnote, "<b>", "7", "")
        Assert.Equal("n1=12;, n2=7, again 12;", footnote)
    End Sub

    <Fact>
    Public Sub ReplaceIgnoreCaseWithAReplacementOfTheSameLength()
        Assert.Equal("Middle time, Middle survival", Charting.FormatHelpers.ReplaceIgnoreCase("Median time, median survival", "MEDIAN", "Middle"))
    End Sub
End Class

Public Class DeepCopyTests
    Private Class Holder
        Public Values() As Double
        Public Self As Holder
    End Class

    <Fact>
    Public Sub DeepCopyCopiesArraysInsideAndKeepsCycles()
        Dim original As New Holder With {.Values = New Double() {1, 2}}
        original.Self = original
        Dim copy = CType(Charting.AppHelpers.DeepCopy(original), Holder)
        copy.Values(0) = 9
        Assert.Equal(1.0, original.Values(0))
        Assert.Same(copy, copy.Self)
    End Sub
End Class
