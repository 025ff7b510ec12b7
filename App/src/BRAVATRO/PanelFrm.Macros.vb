' Runs a step-by-step GuideMe mode on the form and saves or loads record templates.
' guidemeSwitches takes the name of the control that raised the event and sets the Start/Stop,
' Forward and Backward buttons and their Help menu twins. It then passes an option number to
' RuleRunner.NavigatePanel: 1 for start or backward, 2 for forward. Rules are parsed first if
' StateHolder shows none loaded. After navigation, StateHolder.selectedColor decides whether the
' header and left control box take the highlight color or go back to the default.
' MacroSaveTemplate and LoadMacro write and read Records through ButtonFactory, share tfilename,
' and report the result in the notes box.
Option Strict Off
Option Explicit On

Imports System.IO
Imports Charting
Namespace BRAVATRO
Partial Public Class PanelFrm
	Inherits System.Windows.Forms.Form
	
#Region " Guide Me Events "
	 
    Private Sub guidemeSwitches(ByVal sender As String)
        ' defColor and defBackColor are never assigned, so they keep the default Color value,
        ' which every reset below applies.
        Dim defColor As System.Drawing.Color 'contains the default title color
        Dim defBackColor As System.Drawing.Color 'Default back color for the field boxes
        Dim option_num As Integer

        ' Both sides are upper-cased, so a sender name with different letter case still matches.
        ' An unmatched name falls through to sendMessage with option_num still 0.
        Select Case UCase(sender)
            Case UCase("Button_GuideMe_start")
                ' The button caption doubles as the running flag: "Stop GuideMe" means GuideMe is
                ' active, so this branch shuts it down.
                If Button_GuideMe_start.Text = "Stop GuideMe" Then
                    option_num = 0

                    'assign default
                    StateHolder.selectedColor = 0
                    If StateHolder.checkBoxON = 1 Then
                        ' Must run before onSubTopic is reset below, because it indexes topics by
                        ' the current sub-topic to restore that topic's check option colors.
                        Call RuleRunner.ColorSelected(StateHolder.topics(StateHolder.onSubTopic).CheckOption, StateHolder.checkForColor, defColor, StateHolder.checkForBackColor, defColor, Records, Me)
                    End If

                    StateHolder.onStep = 0
                    StateHolder.checkForColor = System.Drawing.Color.Empty 'default
                    StateHolder.onSubTopic = 0
                    Panel_GuideMe_Controller.Visible = True
                    Panel_GuideMe_Start.Visible = False
                    Button_GuideMe_start.Text = "Start GuideMe"
                    Button_GuideMe_start.Image = DpiScaler.ResizeImage(ImageResources.GuideMe_Small, 1, True)
                    Label_GuideMe.BackColor = Color.Transparent
                    Label_GuideMe.ForeColor = Color.White
                    With PanelHeaderD
                        .BackColor = defBackColor
                    End With
                    With ControlBox_left
                        .BackColor = defBackColor
                    End With
                    RadioBtn_GuideMe_Forward.Enabled = False
                    RadioBtn_GuideMe_Backward.Enabled = False
                    Menu_Help_GuideMe_Start.Text = "Start GuideMe"
                    Menu_Help_GuideMe_Start.Image = DpiScaler.ResizeImage(ImageResources.GuideMe_Small, 1, True)
                    Menu_Help_GuideMe_Forward.Enabled = False
                    Menu_Help_GuideMe_Backward.Enabled = False
                    ' Stopping returns here, so NavigatePanel and rule parsing are not reached on
                    ' this path.
                    Exit Sub
                Else
                    option_num = 1
                    Panel_GuideMe_Start.Visible = True
                    Panel_GuideMe_Controller.Visible = False
                    RadioBtn_GuideMe_Forward.Enabled = True
                    Button_GuideMe_start.Text = "Stop GuideMe"
                    Button_GuideMe_start.Image = DpiScaler.ResizeImage(ImageResources.GuideMe_Stop_Small, 1, True)
                    Menu_Help_GuideMe_Forward.Enabled = True
                    Menu_Help_GuideMe_Start.Text = "Stop GuideMe"
                    Menu_Help_GuideMe_Start.Image = DpiScaler.ResizeImage(ImageResources.GuideMe_Stop_Small, 1, True)
                End If
                GoTo sendMessage
            Case UCase("RadioBtn_GuideMe_Backward")
                ' onStep is read before NavigatePanel moves it. For example, onStep 1 keeps Back
                ' enabled, while onStep 0 disables it.
                If StateHolder.onStep > 0 Then
                    'enable back button
                    RadioBtn_GuideMe_Backward.Enabled = True
                    Menu_Help_GuideMe_Backward.Enabled = True
                Else
                    'disable back button
                    RadioBtn_GuideMe_Backward.Enabled = False
                    Menu_Help_GuideMe_Backward.Enabled = False
                End If
                option_num = 1
                GoTo sendMessage
            Case UCase("RadioBtn_GuideMe_Forward")
                ' Moving forward from any step of 0 or more leaves a step to return to, so Back is
                ' enabled.
                If StateHolder.onStep >= 0 Then
                    'enable back button
                    RadioBtn_GuideMe_Backward.Enabled = True
                    Menu_Help_GuideMe_Backward.Enabled = True
                Else
                    'disable back button
                    RadioBtn_GuideMe_Backward.Enabled = False
                    Menu_Help_GuideMe_Backward.Enabled = False
                End If
                option_num = 2
                GoTo sendMessage
        End Select

sendMessage:

        ' Rules are parsed on the first navigation only. A rulesLoaded value of 0 means ParseRules
        ' has not yet filled StateHolder.
        If StateHolder.rulesLoaded = 0 Then
            Call RuleRunner.ParseRules(Me, StateHolder)
        End If

        ' A history of 0 stops here, keeping only the button states set above.
        If StateHolder.history = 0 Then
            Exit Sub
        End If

        ' NavigatePanel updates StateHolder. Its selectedColor afterward chooses between the
        ' highlight branch and the reset branch below.
        Call RuleRunner.NavigatePanel(option_num, StateHolder, Records, Me)

        'check which option was chosen
        If StateHolder.selectedColor = 1 Then

            'disable button forward
            RadioBtn_GuideMe_Forward.Enabled = False
            'change color
            Label_GuideMe.ForeColor = Color.Yellow
            With PanelHeaderD
                .BackColor = StateHolder.selectedBackColor
            End With
            With ControlBox_left
                .BackColor = StateHolder.selectedBackColor
            End With
            Menu_Help_GuideMe_Forward.Enabled = False
            ' Focus moves to the label, since the Forward button it might have held is now
            ' disabled.
            Label_GuideMe.Focus()
            If StateHolder.checkBoxON = 1 Then
                Call RuleRunner.ColorSelected(StateHolder.topics(StateHolder.onSubTopic).CheckOption, StateHolder.checkForColor, defColor, StateHolder.checkForBackColor, defColor, Records, Me)
            End If
        Else

            ' Reverting to white and the default back color undoes an earlier highlight and
            ' re-enables Forward.
            Label_GuideMe.ForeColor = Color.White
            With PanelHeaderD
                .BackColor = defBackColor
            End With
            With ControlBox_left
                .BackColor = defBackColor
            End With
            RadioBtn_GuideMe_Forward.Enabled = True
            Menu_Help_GuideMe_Forward.Enabled = True
        End If


    End Sub

#End Region
	'Macro Functions Below - OUTPUT DOCUMENTS
	
	Function MacroSaveTemplate() As Boolean
		Dim errvalue As Integer
		Dim tdir As String
        Dim tname As String = ""

        ' A gTemplate value of 1 marks save mode; LoadMacro sets it to 0.
        ReportSettings.gTemplate = 1

        ' The save path is templateDir joined with the trimmed outputTemplate name; for example,
        ' "C:\T" and " a.tpl " give "C:\T\a.tpl".
        tfilename = Path.Combine(ReportSettings.SelectionCache.templateDir, Trim(ReportSettings.SelectionCache.outputTemplate))

        'figure out where to save first
        Call FileHelpers.SplitPath(tfilename, tdir, tname)

        ' Only the directory part is checked. If it is invalid, nothing is exported and the
        ' function returns False.
        If FileHelpers.IsValidDirectoryPath(tdir) Then
            ' ExportRecords is called with mode 2, and an errvalue of 1 counts as a successful
            ' save.
            Call ButtonFactory.ExportRecords(errvalue, 2, tfilename, NumFields, Records, ProcIdNum)
            If errvalue = 1 Then
                RichTextHelper.AppendNote(RichTextBox_Notes, "Template Saved as: ")
            Else
                RichTextHelper.AppendNote(RichTextBox_Notes, "Template Not Saved")
            End If
            ' Returns True whenever the directory was valid, even if errvalue was not 1, so the
            ' caller sees the directory check rather than the export outcome.
            Return True
        Else
            RichTextHelper.AppendNote(RichTextBox_Notes, "Template Not Saved")
            Return False
        End If
    End Function

    Sub LoadMacro()
        ' Loading happens only when Mode is 0; any other mode leaves the form untouched.
        If ReportSettings.Mode = 0 Then

            ReportSettings.gTemplate = 0

            ' The input template path is used as given, without joining a directory as the save
            ' path does.
            tfilename = ReportSettings.SelectionCache.inputTemplate

            Call ButtonFactory.ImportRecords(tfilename, NumFields, ProcIdNum, Records)

            ' Display follows import, so the form shows the records just read into Records.
            Call ButtonFactory.DisplayTemplate(Records, NumFields, Me)

            RichTextHelper.AppendNote(RichTextBox_Notes, "Template '" & tfilename & "' has been opened.")
            ' Resets the cursor to the default once the template is shown.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        End If
    End Sub
End Class
End Namespace
