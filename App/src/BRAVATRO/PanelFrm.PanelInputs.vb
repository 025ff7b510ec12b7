Option Strict Off
Option Explicit On

Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class PanelFrm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Creates the controls of record K on layout panel P, as PositionRowControls moves them for
    ''' its ButtonType: the text box, combo box, check box, list, picture, date, grid or heading
    ''' of the row and the buttons beside it, each joined to the handler the panel has for it.
    ''' XLoc is the row's left and YLoc its top (unscaled); PositionRowControls then sets the
    ''' tops. The record's ButtonType, Datatype, SubType and Category are its ButtonType: the tab
    ''' layout, the button and text-box handlers and the value check read it under those names.
    ''' Command2, HandShift, LocationPercent and ExploreProcPointer are not read here.
    ''' </summary>
    Private Sub PanelInitialize(ByVal P As Integer, ByVal ButtonType As Integer, ByVal K As Integer, ByVal Command2 As Integer, ByVal XLoc As Integer,
                                ByVal YLoc As Integer, ByVal HandShift As Integer, ByVal LocationPercent As Integer, ByVal ExploreProcPointer As Integer)
        Dim LineType As Charting.PlotData.LabelInfo
        Dim Kind As Enums._ButtonType = CType(ButtonType, Enums._ButtonType)
        Dim Left As Integer = DpiScaler.ScaleByDpi(XLoc)
        With Records(K)
            .ButtonType = ButtonType : .Datatype = ButtonType : .SubType = ButtonType : .Category = ButtonType
        End With
        FrameNavigator.ParseVersionSuffix(Records(K), LineType)

        ' An input row has its caption in Label1 at the row's left and its control to the right of it.
        Select Case Kind
            Case Enums._ButtonType.Label_6, Enums._ButtonType.LabelTitle_27, Enums._ButtonType.CheckBox_2, Enums._ButtonType.CheckBoxButton_29,
                 Enums._ButtonType.CheckBoxPicButton_14, Enums._ButtonType.CheckBoxPicButton_21, Enums._ButtonType.CheckBoxPicBoxButton_38,
                 Enums._ButtonType.RadioButton_25, Enums._ButtonType.HeadingPanel_36, Enums._ButtonType.Line_51, Enums._ButtonType.ButtonTickRef_17,
                 Enums._ButtonType.OldButtonSaveStyle_22, Enums._ButtonType.OldShape_37, Enums._ButtonType.VertSpacer_28, Enums._ButtonType.SubHeadingPanel_26
            Case Else
                If Not Kind.ToString.StartsWith("Button") Then
                    Label1(K) = New RENLEVO1.LabelNC With {.Left = Left, .Text = LineType.OptionLabel, .AutoSize = True}
                    LayoutPanel1(P).Controls.Add(Label1(K))
                    If Label1(K).Text <> "" Then Left = Label1(K).Left + Label1(K).PreferredWidth + DpiScaler.ScaleByDpi(6)
                End If
        End Select

        Select Case Kind
            Case Enums._ButtonType.Label_6, Enums._ButtonType.LabelTitle_27
                InitializeLabel(P, K, Records(K).Notes, YLoc, Left, 0, 0)
                Exit Sub
            Case Enums._ButtonType.TextBoxVarsMultiLine_0, Enums._ButtonType.TextBoxVarsMultiLineOutput_99,
                 Enums._ButtonType.TextBoxSingleVar_5, Enums._ButtonType.TextBoxSingleVar_13, Enums._ButtonType.TextBoxSingleVar_31,
                 Enums._ButtonType.TextBoxVarsMultiLine_30, Enums._ButtonType.TextBoxSingleVarOutput_49, Enums._ButtonType.TextBoxDataBaseName_32,
                 Enums._ButtonType.OldTextBoxPlotStyles_8, Enums._ButtonType.OldTextBoxPlotStyles_9, Enums._ButtonType.OldTextBoxPlotStyles_10,
                 Enums._ButtonType.OldTextBoxPlotStyles_11, Enums._ButtonType.OldTextBoxPlotStyles_12
                AddTextBox(P, K, Left)
                AddRowButton(Button1, P, K, Textbox1(K).Right + 2, "...", AddressOf WidgetButton1_Click)
                If Kind = Enums._ButtonType.TextBoxSingleVar_13 Then AddRowButton(Button2, P, K, Button1(K).Right + 2, "", Nothing)
            Case Enums._ButtonType.TextBox_3, Enums._ButtonType.TextBoxScroll_33, Enums._ButtonType.Spin_7
                AddTextBox(P, K, Left)
                If Kind = Enums._ButtonType.TextBoxScroll_33 Then Textbox1(K).ScrollBars = ScrollBars.Vertical
            Case Enums._ButtonType.TextBox_15
                AddTextBox(P, K, Left)
                AddRowButton(Button2, P, K, Textbox1(K).Right + 2, "", Nothing)
            Case Enums._ButtonType.DateTimeBox_98
                DateTime1(K) = New DateTimePicker With {.Left = Left, .Format = DateTimePickerFormat.Short}
                AddHandler DateTime1(K).Validating, AddressOf OnDatePickerValidating
                LayoutPanel1(P).Controls.Add(DateTime1(K))
            Case Enums._ButtonType.List_1, Enums._ButtonType.List_40, Enums._ButtonType.List_42, Enums._ButtonType.SolveForList_100,
                 Enums._ButtonType.Combo_4, Enums._ButtonType.Combo_41, Enums._ButtonType.Combo_45,
                 Enums._ButtonType.ComboVarSel_43, Enums._ButtonType.ComboVarSel_44
                Combobox1(K) = New RENLEVO1.ComboBoxNC With {.Left = Left}
                Select Case Kind
                    Case Enums._ButtonType.List_1, Enums._ButtonType.List_40, Enums._ButtonType.List_42, Enums._ButtonType.SolveForList_100
                        Combobox1(K).DropDownStyle = ComboBoxStyle.DropDownList
                End Select
                AddHandler Combobox1(K).TextChanged, AddressOf OnComboTextChanged
                AddHandler Combobox1(K).SelectedIndexChanged, AddressOf OnComboIndexChanged
                AddHandler Combobox1(K).Validated, AddressOf OnInputValidated
                LayoutPanel1(P).Controls.Add(Combobox1(K))
                If Kind = Enums._ButtonType.ComboVarSel_43 Or Kind = Enums._ButtonType.ComboVarSel_44 Then
                    AddRowButton(Button1, P, K, Combobox1(K).Right + 2, "...", AddressOf WidgetButton1_Click)
                End If
            Case Enums._ButtonType.CheckBox_2, Enums._ButtonType.CheckBoxButton_29
                AddCheckBox(P, K, Left, LineType.OptionLabel)
            Case Enums._ButtonType.CheckBoxPicButton_14, Enums._ButtonType.CheckBoxPicButton_21, Enums._ButtonType.CheckBoxPicBoxButton_38
                AddCheckBox(P, K, Left, LineType.OptionLabel)
                AddPicture(P, K, Left)
                AddRowButton(Button1, P, K, Picturebox1(K).Right + 2, "...", AddressOf WidgetButton1_Click)
            Case Enums._ButtonType.PicBoxSymbols_16, Enums._ButtonType.PicBoxAxis_18, Enums._ButtonType.PicBoxButton_Blend_39, Enums._ButtonType.PicBoxTickGrid_19,
                 Enums._ButtonType.PicBoxSingleColor_20, Enums._ButtonType.PicBoxLines_23
                AddPicture(P, K, Left)
                AddRowButton(Button1, P, K, Picturebox1(K).Right + 2, "...", AddressOf WidgetButton1_Click)
            Case Enums._ButtonType.PicBoxSingleColorNoButton_34, Enums._ButtonType.PicBoxLines_35
                AddPicture(P, K, Left)
            Case Enums._ButtonType.ButtonTickRef_17
                AddRowButton(Button2, P, K, Left, LineType.OptionLabel, Nothing)
            Case Enums._ButtonType.RadioButton_25
                RadioButton1(K) = New RENLEVO1.RadioButtonNC With {.Left = Left, .Text = LineType.OptionLabel, .AutoSize = True}
                LayoutPanel1(P).Controls.Add(RadioButton1(K))
            Case Enums._ButtonType.CheckedListBox_102
                CheckedListbox1(K) = New CheckedListBox With {.Left = Left, .CheckOnClick = True}
                AddHandler CheckedListbox1(K).SelectedIndexChanged, Sub(s As Object, e As EventArgs) CheckedListbox1_SelectedIndexChanged(Array.IndexOf(CheckedListbox1, s))
                LayoutPanel1(P).Controls.Add(CheckedListbox1(K))
                AddRowButton(Button1, P, K, CheckedListbox1(K).Right + 2, "", AddressOf WidgetButton4_Click)
                AddRowButton(Button2, P, K, CheckedListbox1(K).Right + 2, "", AddressOf WidgetButton2_Click)
                AddRowButton(Button3, P, K, CheckedListbox1(K).Right + 2, "", Nothing)
                AddRowButton(Button4, P, K, CheckedListbox1(K).Right + 2, "", Nothing)
            Case Enums._ButtonType.Spreadsheet_101
                SpreadsheetPanel(K) = New RENLEVO1.PanelBlueBorder With {.Left = Left}
                Spreadsheet(K) = New FarPoint.Win.Spread.FpSpread With {.Dock = DockStyle.Fill}
                AddHandler Spreadsheet(K).ColumnWidthChanged, AddressOf OnColumnWidthChanged
                If Spreadsheet(K).Sheets.Count > 0 Then AddHandler Spreadsheet(K).Sheets(0).CellChanged, AddressOf HandleCellChanged
                SpreadsheetPanel(K).Controls.Add(Spreadsheet(K))
                LayoutPanel1(P).Controls.Add(SpreadsheetPanel(K))
                AddRowButton(Button1, P, K, Left, LineType.OptionLabel, AddressOf HandleButtonClick)
            Case Enums._ButtonType.HeadingPanel_36, Enums._ButtonType.Line_51
                ' As PositionRowControls: a heading whose Notes hold this text, and a line, are
                ' underlined headings; other headings are headings with a line.
                If Kind = Enums._ButtonType.Line_51 OrElse InStr(Records(K).Notes, StringTable2.GetText(399788)) Then
                    HeadingPanel1(K) = New RENLEVO1.HeadingUnderline With {.Left = Left, .Text = LineType.OptionLabel, .AutoSize = True}
                    LayoutPanel1(P).Controls.Add(HeadingPanel1(K))
                Else
                    HeadingPanel2(K) = New RENLEVO1.HeadingLine With {.Left = Left, .Text = LineType.OptionLabel, .AutoSize = True}
                    LayoutPanel1(P).Controls.Add(HeadingPanel2(K))
                End If
            Case Enums._ButtonType.OldButtonSaveStyle_22, Enums._ButtonType.OldShape_37, Enums._ButtonType.VertSpacer_28, Enums._ButtonType.SubHeadingPanel_26
                ' No control of its own.
            Case Else
                ' The tool, plot and action buttons: their clicks go through the panel's grid buttons.
                AddRowButton(Button1, P, K, Left, LineType.OptionLabel, AddressOf ButtonGridClick)
        End Select

        PositionRowControls(Kind, K, YLoc, Records(K).Notes)
        If Records(K).Locked = 1 Then
            For Each Arr As Array In New Array() {Textbox1, Combobox1, Checkbox1, RadioButton1, CheckedListbox1, Picturebox1, DateTime1, Button1, Button2}
                If Arr.GetValue(K) IsNot Nothing Then CType(Arr.GetValue(K), Control).Enabled = False
            Next
        End If
    End Sub

    Private Sub AddTextBox(ByVal P As Integer, ByVal K As Integer, ByVal Left As Integer)
        Textbox1(K) = New RENLEVO1.TextBoxNC With {.Left = Left}
        AddHandler Textbox1(K).Validating, AddressOf OnTextBoxValidating
        AddHandler Textbox1(K).Validated, AddressOf OnTextBoxValidated
        AddHandler Textbox1(K).Leave, AddressOf OnTextBoxLeave
        AddHandler Textbox1(K).Click, AddressOf OnTextBoxClick
        LayoutPanel1(P).Controls.Add(Textbox1(K))
    End Sub

    Private Sub AddCheckBox(ByVal P As Integer, ByVal K As Integer, ByVal Left As Integer, ByVal Caption As String)
        Checkbox1(K) = New RENLEVO1.CheckBoxNC With {.Left = Left, .Text = Caption, .AutoSize = True}
        AddHandler Checkbox1(K).CheckedChanged, AddressOf OnCheckboxChanged
        LayoutPanel1(P).Controls.Add(Checkbox1(K))
    End Sub

    Private Sub AddPicture(ByVal P As Integer, ByVal K As Integer, ByVal Left As Integer)
        Picturebox1(K) = New RENLEVO1.PictureBoxNC With {.Left = Left, .Size = New Size(DpiScaler.ScaleByDpi(60), DpiScaler.ScaleHeight(20))}
        LayoutPanel1(P).Controls.Add(Picturebox1(K))
    End Sub

    ''' <summary>A button of row K in one of the button arrays, at Left, joined to Click when one is given.</summary>
    Private Sub AddRowButton(ByVal Buttons() As RENLEVO1.ButtonNC, ByVal P As Integer, ByVal K As Integer, ByVal Left As Integer, ByVal Caption As String, ByVal Click As EventHandler)
        Buttons(K) = New RENLEVO1.ButtonNC With {.Left = Left, .Text = Caption, .AutoSize = True}
        If Click IsNot Nothing Then AddHandler Buttons(K).Click, Click
        LayoutPanel1(P).Controls.Add(Buttons(K))
    End Sub

    ''' <summary>Variables for text box Row of procedure 260 from the data file fileSpec, through the variable selector; the choice goes into the row's record.</summary>
    Private Sub VariableButtonClick(ByVal Row As Integer, ByVal fileSpec As String)
        VarSelFrm.Start(Textbox1(Row).Text, False, False, Label1(Row).Text, fileSpec, Me)
        ButtonFactory.SetTextBoxValue(Textbox1(Row), Row, Records, ProcIdNum, True, "")
    End Sub

    ''' <summary>A variable for combo box Row of procedure 260 from the data file fileSpec (a typed name is accepted); the choice goes into the row's record.</summary>
    Private Sub VariableComboButtonClick(ByVal Row As Integer, ByVal fileSpec As String)
        VarSelFrm.Start(Combobox1(Row).Text, True, False, Label1(Row).Text, fileSpec, Me)
        Records(Row).Values(0) = Trim(Combobox1(Row).Text)
    End Sub

    ''' <summary>
    ''' The refresh of the Kaplan-Meier panels (procedures 339 and 349 to 351) after an input is
    ''' validated. Their layouts are not in the files (LayoutsNotInFiles.vb: ScaleRecordParser), so
    ''' the panel has no controls of theirs to refresh: this does nothing.
    ''' </summary>
    Private Sub AlgControlSub_KaplanMeier()
    End Sub

    ''' <summary>Shows the tool box of the layout controls as part of the tab page: visible, in front of the tab's background.</summary>
    Private Sub showtoolbox_LC_AsPartOfTab(ByVal pnl As RENLEVO1.PanelNC)
        pnl.Visible = True
        pnl.BringToFront()
    End Sub

    ''' <summary>Puts the side panel back at the window's top edge, outside the other docked panels.</summary>
    Private Sub RestoreSidePanel()
        SidePanel.SendToBack()
    End Sub

End Class
End Namespace
