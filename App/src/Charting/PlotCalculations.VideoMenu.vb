Namespace Charting
Partial Module PlotCalculations

    ' The click handlers of the video button and menu that BuildHelpVideoMenu adds. The button and every
    ' item carry the video picture; each item opens the help video its own text names (the button,
    ' like the first item, the first one), as the windows' help items open the topic of their text.

    Friend Sub HelpVideo1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Commands.DoHelpSystem(StringTable2.GetText(398141), 0)
    End Sub

    Friend Sub HelpVideo2_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Commands.DoHelpSystem(StringTable2.GetText(398275), 0)
    End Sub

    Friend Sub HelpVideo3_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Commands.DoHelpSystem(StringTable2.GetText(398413), 0)
    End Sub

    Friend Sub HelpVideo4_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Commands.DoHelpSystem(StringTable2.GetText(398533), 0)
    End Sub

    Friend Sub HelpVideo5_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Commands.DoHelpSystem(StringTable2.GetText(398639), 0)
    End Sub

    Friend Sub HelpVideo6_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Commands.DoHelpSystem(StringTable2.GetText(398733), 0)
    End Sub

    Friend Sub HelpVideo7_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Commands.DoHelpSystem(StringTable2.GetText(256190), 0)
    End Sub

End Module
End Namespace
