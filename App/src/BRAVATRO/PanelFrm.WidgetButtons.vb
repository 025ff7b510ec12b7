' Click handlers for the per-row buttons on the panel, which use the row's Records entry to decide
' what a click does. A handler finds its row from the sender's position in a button control array,
' then does nothing unless ReportSettings.Mode is 0. The first button forwards to a row's text box
' or combo box handler, shows an input prompt, or opens a procedure. The other two clear or check
' every item of the row's checked list box.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Namespace BRAVATRO
Partial Public NotInheritable Class PanelFrm
	Inherits System.Windows.Forms.Form

	Private Sub WidgetButton1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim Response As String
        Dim Prompt As String
        Dim Row As Integer
        ' The sender must be an element of Button1, because IndexOf gives -1 otherwise and
        ' Records(-1) would fail.
        Row = Array.IndexOf(Button1, eventSender)
        If Charting.ReportSettings.Mode <> 0 Then Exit Sub
        ' Datatypes not listed here, such as 1, fall to Case Else and return without effect.
        Select Case Records(Row).Datatype
            Case 0, 30, 99
                OnInputValidated(Textbox1(Row), New System.EventArgs())

            Case 43, 44
                OnInputValidated(Combobox1(Row), New System.EventArgs())

            Case 32
                OnTextBoxBrowse(Textbox1(Row), New System.EventArgs())

            Case 5, 13, 31
                OnTextBoxClick(Textbox1(Row), New System.EventArgs())

            Case 49
                OnTextBoxClick(Textbox1(Row), New System.EventArgs())

            Case 8, 9, 10, 11, 12
                Select Case Records(Row).Datatype

                    Case 10
                        Prompt = Charting.StringTable2.GetText(401859)
                        Charting.ReportSettings.Message2 = Charting.StringTable2.GetText(401918)
                    Case 12
                        Prompt = Charting.StringTable2.GetText(401923)
                        Charting.ReportSettings.Message2 = Charting.StringTable2.GetText(401984)
                    Case 11
                        Prompt = Charting.StringTable2.GetText(401989)
                        Charting.ReportSettings.Message2 = Charting.StringTable2.GetText(402050)
                    Case 8
                        Prompt = Charting.StringTable2.GetText(402055)
                        Charting.ReportSettings.Message2 = Charting.StringTable2.GetText(402130)
                    ' Of datatypes 8 to 12, only 9 reaches this branch, since 8, 10, 11 and 12
                    ' each have their own prompt and message.
                    Case Else
                        Prompt = Charting.StringTable2.GetText(402135)
                        Charting.ReportSettings.Message2 = Charting.StringTable2.GetText(402202)
                End Select
                ' Response starts as Nothing, so VB.Len gives 0 unless ShowInput fills it in. An
                ' empty answer leaves the text box unchanged.
                Charting.ButtonFactory.ShowInput(3, Response, Prompt, Me)
                If VB.Len(Response) > 0 Then
                    Textbox1(Row).Text = Response
                End If

                Return

            Case 24
                ' The row's current string is compared with looked-up texts, three per procedure.
                ' A value matching none of them opens nothing.
                Select Case Records(Row).NowString
                    Case Charting.StringTable2.GetText(399877), Charting.StringTable2.GetText(399882), Charting.StringTable2.GetText(399931)
                        Charting.FrameNavigator.ShowProcedure(138)
                    Case Charting.StringTable2.GetText(181591), Charting.StringTable2.GetText(333610), Charting.StringTable2.GetText(399996)
                        Charting.FrameNavigator.ShowProcedure(144)
                    Case Charting.StringTable2.GetText(400069), Charting.StringTable2.GetText(400074), Charting.StringTable2.GetText(400115)
                        Charting.FrameNavigator.ShowProcedure(139)
                    Case Charting.StringTable2.GetText(400239), Charting.StringTable2.GetText(400244), Charting.StringTable2.GetText(400269)
                        Charting.FrameNavigator.ShowProcedure(137)
                End Select
            Case Else
                Return
        End Select
    End Sub
	
	Private Sub WidgetButton2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim Row As Integer
        Row = Array.IndexOf(Button2, eventSender)
        If Charting.ReportSettings.Mode <> 0 Then Exit Sub
        Select Case Records(Row).Datatype
            Case 102
                ' ResizeFlag stays True while the items are unchecked one by one. The selection
                ' handler is then called once for this row after the flag is cleared.
                ResizeFlag = True
                For i As Integer = 0 To CheckedListbox1(Row).Items.Count - 1
                    CheckedListbox1(Row).SetItemChecked(i, False)
                Next
                ResizeFlag = False
                CheckedListbox1_SelectedIndexChanged(Row)
        End Select
    End Sub
	Private Sub WidgetButton4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim Row As Integer
        ' Finds its row with the same lookup as WidgetButton1_Click, then runs the same steps as
        ' WidgetButton2_Click but checks every item instead of clearing it.
        Row = Array.IndexOf(Button1, eventSender)
        If Charting.ReportSettings.Mode <> 0 Then Exit Sub
        Select Case Records(Row).Datatype
            Case 102
                ResizeFlag = True
                For i As Integer = 0 To CheckedListbox1(Row).Items.Count - 1
                    CheckedListbox1(Row).SetItemChecked(i, True)
                Next
                ResizeFlag = False
                CheckedListbox1_SelectedIndexChanged(Row)
        End Select
    End Sub
	
End Class
End Namespace
