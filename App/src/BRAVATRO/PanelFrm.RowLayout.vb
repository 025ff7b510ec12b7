' Positions the controls of one form row vertically, and clears leftover text selections across
' all rows. PositionRowControls takes a row's control type, its index into the per-row control
' arrays and a base top. It derives a few candidate tops from that base and scales them for DPI
' only when EventsEnabled is set. It then assigns them to whichever controls that type uses,
' raising LayoutInProgress for the duration of the pass. ClearSelections walks row indices 1
' through NumFields and zeroes any visible selection in each row's text box and combo box.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.PowerPacks
Imports NevronChart = Nevron.Chart.WinForm
Imports Nevron.Chart
Imports Nevron.Presentation
Imports Nevron.Dom
Imports System.Drawing.Printing
Imports Nevron.GraphicsCore
Imports Nevron.UI.WinForm.Control
Imports Nevron.UI
Imports TXTextControl.Windows.Forms
Imports Charting
Namespace BRAVATRO
Partial Public NotInheritable Class PanelFrm
    Inherits System.Windows.Forms.Form
#Region "Variable Declarations"
#Region " Common Variable Declarations for All Templates "
#End Region
#End Region
#Region "SetControlTops"
    ''' <summary>
    ''' num indexes the shared control arrays (Textbox1, Button1, Combobox1 and so on), and each
    ''' case touches only the arrays its type uses. s is read only for HeadingPanel_36.
    ''' OldButtonSaveStyle_22, OldShape_37 and types with no case move nothing except the Label1
    ''' handled after the Select.
    ''' </summary>
    Private Sub PositionRowControls(ByVal buttontype As Enums._ButtonType, ByVal num As Integer, ByVal ControlTop As Integer, ByVal s As String)
        Dim NewTop, NewTopBy2, NewTopbyOffset, Offset As Integer
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '''''''''Add something to ControlTo Give More Space   
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Offset = 3
        ' ControlTop is passed ByVal, so the added 10 stays local. For example, ControlTop 100
        ' becomes 110, giving NewTop 110, NewTopBy2 107 and NewTopbyOffset 106 before any scaling.
        ControlTop = ControlTop + 10
        ' Raised before any Top assignment and lowered only after the last one, so code that
        ' checks this flag can tell that moves made here come from layout.
        LayoutInProgress = True
        NewTop = ControlTop
        NewTopBy2 = ControlTop - Offset
        NewTopbyOffset = ControlTop - Offset - 1
        ' The offsets are applied in logical units before scaling, so the 3- and 4-pixel gaps grow
        ' with DPI. When EventsEnabled is False, the unscaled values are used as they are.
        If EventsEnabled Then
            NewTop = DpiScaler.ScaleHeight(NewTop)
            NewTopBy2 = DpiScaler.ScaleHeight(NewTopBy2)
            NewTopbyOffset = DpiScaler.ScaleHeight(NewTopbyOffset)
        End If
        Select Case buttontype
            Case Enums._ButtonType.TextBoxVarsMultiLine_0, Enums._ButtonType.TextBoxVarsMultiLineOutput_99
                Textbox1(num).Top = NewTopBy2
                Button1(num).Top = NewTopbyOffset
            Case Enums._ButtonType.TextBoxSingleVar_5, Enums._ButtonType.TextBoxSingleVar_13, Enums._ButtonType.TextBoxSingleVar_31, Enums._ButtonType.TextBoxVarsMultiLine_30, Enums._ButtonType.TextBoxSingleVarOutput_49
                Textbox1(num).Top = NewTopBy2
                Button1(num).Top = NewTopbyOffset
                If buttontype = Enums._ButtonType.TextBoxSingleVar_13 Then Button2(num).Top = NewTop
            Case Enums._ButtonType.CheckedListBox_102
                Dim LastTop As Integer
                ' Numerically this is the same as NewTopBy2 before scaling (ControlTop minus 3),
                ' but it is computed and scaled separately.
                LastTop = ControlTop - 3
                If EventsEnabled Then LastTop = DpiScaler.ScaleHeight(LastTop)
                CheckedListbox1(num).Top = LastTop
                ' Button1 and Button2 stack downward from the list's top edge, 1 above it and 2
                ' apart. Button3 and Button4 stack upward from its bottom edge.
                Button1(num).Top = CheckedListbox1(num).Top - DpiScaler.ScaleHeight(1)
                Button2(num).Top = Button1(num).Bottom + DpiScaler.ScaleHeight(2)
                ' The Height values are already in screen pixels, so only the 1-pixel gap is
                ' scaled. At a scale of 1, and with Button3 and Button4 the same height h, Button3
                ' starts at list bottom minus 2h minus 1, and Button4 then ends 1 pixel below the
                ' list's bottom.
                Button3(num).Top = CheckedListbox1(num).Bottom - 2 * Button3(num).Height - DpiScaler.ScaleHeight(1)
                Button4(num).Top = Button3(num).Bottom + DpiScaler.ScaleHeight(2)
            Case Enums._ButtonType.TextBox_3, Enums._ButtonType.TextBoxScroll_33, Enums._ButtonType.Spin_7
                Textbox1(num).Top = NewTopBy2
            Case Enums._ButtonType.DateTimeBox_98
                DateTime1(num).Top = NewTopBy2
            Case Enums._ButtonType.Spreadsheet_101
                SpreadsheetPanel(num).Top = NewTopBy2
                ' Reads SpreadsheetPanel's Bottom after moving it, so the panel's height must
                ' already be set for the button to land 3 scaled pixels under it.
                Button1(num).Top = SpreadsheetPanel(num).Bottom + DpiScaler.ScaleHeight(3)
            Case Enums._ButtonType.TextBox_15
                Textbox1(num).Top = NewTop
                Button2(num).Top = NewTop
            Case Enums._ButtonType.List_1, Enums._ButtonType.List_40, Enums._ButtonType.List_42, Enums._ButtonType.SolveForList_100
                Combobox1(num).Top = NewTopBy2
            Case Enums._ButtonType.Combo_4, Enums._ButtonType.Combo_41, Enums._ButtonType.Combo_45
                Dim s2 As String
                ' The current text is kept in s2 so it can be written back after the move, leaving
                ' the displayed value unchanged.
                s2 = Combobox1(num).Text
                Combobox1(num).Text = "" 'VB6 FIX FOR TEXT NOT CLEARING ON TOP SETTING
                Combobox1(num).Top = NewTopBy2
                Combobox1(num).Text = s2
            Case Enums._ButtonType.ComboVarSel_43, Enums._ButtonType.ComboVarSel_44
                Dim s2 As String
                s2 = Combobox1(num).Text
                Combobox1(num).Text = "" 'VB6 FIX FOR TEXT NOT CLEARING ON TOP SETTING
                Combobox1(num).Top = NewTopBy2
                Combobox1(num).Text = s2
                ' Same text save and restore as the plain combo types, plus a companion button 1
                ' pixel above the combo's top.
                Button1(num).Top = NewTopbyOffset
            Case Enums._ButtonType.CheckBox_2, Enums._ButtonType.CheckBoxButton_29
                Checkbox1(num).Top = NewTop
            Case Enums._ButtonType.Label_6, Enums._ButtonType.LabelTitle_27
                Label1(num).Top = NewTop
            Case Enums._ButtonType.OldTextBoxPlotStyles_8, Enums._ButtonType.OldTextBoxPlotStyles_11, _
                Enums._ButtonType.OldTextBoxPlotStyles_10, Enums._ButtonType.OldTextBoxPlotStyles_9, Enums._ButtonType.OldTextBoxPlotStyles_12
                Textbox1(num).Top = NewTop
                Button1(num).Top = NewTop
            Case Enums._ButtonType.CheckBoxPicButton_14, Enums._ButtonType.CheckBoxPicButton_21
                Dim SlightlyLower As Integer
                ' The picture and button sit 20 units below the adjusted base, for example 110 +
                ' 20 = 130 when ControlTop was passed as 100.
                SlightlyLower = ControlTop + 20
                If EventsEnabled Then SlightlyLower = DpiScaler.ScaleHeight(SlightlyLower)
                Checkbox1(num).Top = NewTop
                Picturebox1(num).Top = SlightlyLower
                Button1(num).Top = SlightlyLower
            Case Enums._ButtonType.PicBoxSymbols_16, Enums._ButtonType.PicBoxAxis_18, Enums._ButtonType.PicBoxButton_Blend_39, Enums._ButtonType.PicBoxTickGrid_19, Enums._ButtonType.PicBoxSingleColor_20, Enums._ButtonType.PicBoxLines_23
                Dim SlightlyLower As Integer
                SlightlyLower = ControlTop + 20
                If EventsEnabled Then SlightlyLower = DpiScaler.ScaleHeight(SlightlyLower)
                Picturebox1(num).Top = SlightlyLower
                Button1(num).Top = SlightlyLower
            Case Enums._ButtonType.ButtonTickRef_17
                Button2(num).Top = NewTop
            Case Enums._ButtonType.OldButtonSaveStyle_22
            Case Enums._ButtonType.ButtonTools_24, Enums._ButtonType.ButtonHistogram_47, Enums._ButtonType.ButtonBlandAltman_59, Enums._ButtonType.ButtonBarChart1_71, Enums._ButtonType.ButtonBarChart2_72, Enums._ButtonType.ButtonDemingRegPlot_58, Enums._ButtonType.ButtonContourPlot_78 _
                , Enums._ButtonType.ButtonDensityPlot2_64, Enums._ButtonType.ButtonScatterPlot3D_52, Enums._ButtonType.ButtonScatterPlotGS_50 _
                , Enums._ButtonType.ButtonLinePlot_79, Enums._ButtonType.ButtonPieChart_77, Enums._ButtonType.Button3DBarChart1_56, Enums._ButtonType.Button3DBarChart2_57, Enums._ButtonType.ButtonErrorBarPlot2_68 _
                , Enums._ButtonType.ButtonRosePlot_80, Enums._ButtonType.ButtonSpreadSheet_48, Enums._ButtonType.ButtonPercentilePlot2_70 _
                , Enums._ButtonType.ButtonScatterPlot_46, Enums._ButtonType.ButtonSurfacePlot3D_53, Enums._ButtonType.ButtonBoxPlot2_62, Enums._ButtonType.ButtonErrorBarPlot1_67, Enums._ButtonType.ButtonProbPlot_60, Enums._ButtonType.ButtonPercentilePlot1_69 _
                , Enums._ButtonType.ButtonBoxPlot1_61, Enums._ButtonType.ButtonDensityPlot1_63, Enums._ButtonType.ButtonHistogram2_82, Enums._ButtonType.ButtonHistogram1_81, Enums._ButtonType.ButtonScatterPlotError_54, Enums._ButtonType.ButtonCFPlot_94, Enums._ButtonType.ButtonComboPlot1_95, Enums._ButtonType.ButtonComboPlot2_96 _
                , Enums._ButtonType.ButtonParetoChart_73, Enums._ButtonType.ButtonForestPlot_84 _
                , Enums._ButtonType.ButtonQCPlot_85, Enums._ButtonType.ButtonMosaicPlot_86, Enums._ButtonType.ButtonDotPlot1_65, Enums._ButtonType.ButtonDotPlot2_66, Enums._ButtonType.ButtonDendrogram_83
                ' Every chart and tool button type in this case uses a single button placed at the
                ' plain adjusted top.
                Button1(num).Top = NewTop
            Case Enums._ButtonType.ButtonAction_97
                Dim NewTopTweak As Integer
                ' With ControlTop 100, this gives 110 - 4 = 106, one unit above NewTopbyOffset.
                NewTopTweak = ControlTop - 4
                If EventsEnabled Then NewTopTweak = DpiScaler.ScaleHeight(NewTopTweak)
                Button1(num).Top = NewTopTweak
            Case Enums._ButtonType.RadioButton_25
                Dim NewTopTweak As Integer
                NewTopTweak = ControlTop - 2
                If EventsEnabled Then NewTopTweak = DpiScaler.ScaleHeight(NewTopTweak)
                RadioButton1(num).Top = NewTopTweak
            Case Enums._ButtonType.TextBoxDataBaseName_32
                Dim NewTopTweak As Integer
                NewTopTweak = ControlTop - 1
                If EventsEnabled Then NewTopTweak = DpiScaler.ScaleHeight(NewTopTweak)
                ' The text box takes NewTop, while its button sits 1 unit higher, for example 109
                ' against 110.
                Textbox1(num).Top = NewTop
                Button1(num).Top = NewTopTweak
            Case Enums._ButtonType.PicBoxSingleColorNoButton_34, Enums._ButtonType.PicBoxLines_35
                Dim SlightlyLower As Integer
                SlightlyLower = ControlTop + 20
                If EventsEnabled Then SlightlyLower = DpiScaler.ScaleHeight(SlightlyLower)
                Picturebox1(num).Top = SlightlyLower
            Case Enums._ButtonType.HeadingPanel_36
                ' InStr returns a position, and a nonzero position counts as True. When s contains
                ' the looked-up table text, the first heading panel is lifted by 8. Otherwise the
                ' second heading panel takes the plain top.
                If VB.InStr(s, StringTable2.GetText(399788)) Then
                    Dim NewTopTweak As Integer
                    NewTopTweak = ControlTop - 8
                    If EventsEnabled Then NewTopTweak = DpiScaler.ScaleHeight(NewTopTweak)
                    HeadingPanel1(num).Top = NewTopTweak
                Else
                    HeadingPanel2(num).Top = NewTop
                End If
            Case Enums._ButtonType.Line_51
                Dim NewTopTweak As Integer
                ' Uses the same HeadingPanel1 array and the same upward shift of 8 as the matching
                ' heading branch.
                NewTopTweak = ControlTop - 8
                If EventsEnabled Then NewTopTweak = DpiScaler.ScaleHeight(NewTopTweak)
                HeadingPanel1(num).Top = NewTopTweak
            Case Enums._ButtonType.OldShape_37
            Case Enums._ButtonType.CheckBoxPicBoxButton_38
                Dim SlightlyLower, EvenMoreLower As Integer
                ' move picture slightly lower and move button even lower
                SlightlyLower = ControlTop + 18
                ' With ControlTop passed as 100, the checkbox goes to 110, the picture to 128 and
                ' the button to 162, so the button clears the picture beneath the checkbox.
                EvenMoreLower = ControlTop + 52
                If EventsEnabled Then
                    SlightlyLower = DpiScaler.ScaleHeight(SlightlyLower)
                    EvenMoreLower = DpiScaler.ScaleHeight(EvenMoreLower)
                End If
                Checkbox1(num).Top = NewTop
                Picturebox1(num).Top = SlightlyLower
                Button1(num).Top = EvenMoreLower
        End Select
        ' The label types are excluded because their case has already placed Label1. Every other
        ' type moves Label1 to NewTop only when that row has a label. And evaluates both
        ' comparisons, which is harmless here.
        If buttontype <> Enums._ButtonType.Label_6 And buttontype <> Enums._ButtonType.LabelTitle_27 Then If Label1(num) IsNot Nothing Then Label1(num).Top = NewTop
        LayoutInProgress = False
    End Sub
#End Region
#Region "Clear Selection"
    ''' <summary>
    ''' Row indices run from 1, so index 0 of the arrays is never visited.
    ''' </summary>
    Private Sub ClearSelections()
        Dim I As Integer
        For I = 1 To NumFields
            ' The Try sits inside the loop, so an exception on one row is swallowed and the
            ' remaining rows are still processed.
            Try
                If Textbox1(I) IsNot Nothing Then
                    If Textbox1(I).Visible Then
                        ' Only visible boxes with a nonempty selection are changed, which leaves
                        ' caret positions in other boxes alone.
                        If Textbox1(I).SelectionLength > 0 Then Textbox1(I).SelectionLength = 0
                    End If
                End If


                'VB6 FIXES WHERE SELECTION BACKGROUNDS DIDN'T CLEAR.
                'UNABLE TO OVERRIDE TEXTBOX CLASS IN VB.NET
                'SO JUST CLEAR SELECTION ON SCREEN LOAD
                If Combobox1(I) IsNot Nothing Then If Combobox1(I).Visible Then If Combobox1(I).SelectionLength > 0 Then Combobox1(I).SelectionLength = 0
            Catch ex As Exception
            End Try
        Next
    End Sub
#End Region
End Class
End Namespace
