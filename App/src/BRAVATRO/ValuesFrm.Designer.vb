Namespace BRAVATRO
Partial Public NotInheritable Class ValuesFrm
    Inherits System.Windows.Forms.Form

    Private _components As System.ComponentModel.IContainer

    Friend WithEvents _panelFormBack1 As RENLEVO1.PanelFormBack
    Friend WithEvents _panelBlueBorder1 As RENLEVO1.PanelBlueBorder
    Friend WithEvents StateTimer As System.Windows.Forms.Timer
    Friend WithEvents _headingUnderline1 As RENLEVO1.HeadingUnderline
    Friend WithEvents _tabControlNc1 As RENLEVO1.TabControlNC
    Friend WithEvents _tabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents _tabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents _panelNc2 As RENLEVO1.PanelNC
    Friend WithEvents _panelNc3 As RENLEVO1.PanelNC
    Friend WithEvents _tabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents _panelNc4 As RENLEVO1.PanelNC
    Friend WithEvents _tabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents _panelNc5 As RENLEVO1.PanelNC
    Friend WithEvents _tabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents _panelNc6 As RENLEVO1.PanelNC
    Friend WithEvents _panelNc7 As RENLEVO1.PanelNC
    Friend WithEvents _panelNc8 As RENLEVO1.PanelNC
    Friend WithEvents _panelNc9 As RENLEVO1.PanelNC
    Friend WithEvents _headingUnderline3 As RENLEVO1.HeadingUnderline
    Friend WithEvents _panelNc10 As RENLEVO1.PanelNC
    Friend WithEvents ChooseValueCB As RENLEVO1.DropDownButton
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents _panelBlueBorder3 As RENLEVO1.PanelBlueBorder
    Friend WithEvents _panelNc17 As RENLEVO1.PanelNC
    Friend WithEvents _richTextBoxNotes As System.Windows.Forms.RichTextBox
    Friend WithEvents _panel001 As RENLEVO1.PanelNC
    Friend WithEvents _label7 As System.Windows.Forms.Label
    Friend WithEvents _panelNc15 As RENLEVO1.PanelNC
    Friend WithEvents _label11 As System.Windows.Forms.Label
    Friend WithEvents _panelNc13 As RENLEVO1.PanelNC
    Friend WithEvents _label10 As System.Windows.Forms.Label
    Friend WithEvents _panelNc11 As RENLEVO1.PanelNC
    Friend WithEvents _label9 As System.Windows.Forms.Label
    Friend WithEvents _panelNc20 As RENLEVO1.PanelNC
    Friend WithEvents _label13 As System.Windows.Forms.Label
    Friend WithEvents _panelNc22 As RENLEVO1.PanelNC
    Friend WithEvents _label14 As System.Windows.Forms.Label
    Friend WithEvents _panelNc24 As RENLEVO1.PanelNC
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents _panelNc26 As RENLEVO1.PanelNC
    Friend WithEvents _label16 As System.Windows.Forms.Label
    Friend WithEvents _panelNc28 As RENLEVO1.PanelNC
    Friend WithEvents _label17 As System.Windows.Forms.Label
    Friend WithEvents _panelNc18 As RENLEVO1.PanelNC
    Friend WithEvents _label12 As System.Windows.Forms.Label
    Friend WithEvents _panelNc30 As RENLEVO1.PanelNC
    Friend WithEvents _label18 As System.Windows.Forms.Label
    Friend WithEvents _panelNc32 As RENLEVO1.PanelNC
    Friend WithEvents _label20 As System.Windows.Forms.Label
    Friend WithEvents _panelNc34 As RENLEVO1.PanelNC
    Friend WithEvents _label21 As System.Windows.Forms.Label
    Friend WithEvents _panelNc36 As RENLEVO1.PanelNC
    Friend WithEvents _label22 As System.Windows.Forms.Label
    Friend WithEvents _panelNc38 As RENLEVO1.PanelNC
    Friend WithEvents _label23 As System.Windows.Forms.Label
    Friend WithEvents _panelNc40 As RENLEVO1.PanelNC
    Friend WithEvents _label24 As System.Windows.Forms.Label
    Friend WithEvents _panelNc42 As RENLEVO1.PanelNC
    Friend WithEvents _label25 As System.Windows.Forms.Label
    Friend WithEvents _panelNc44 As RENLEVO1.PanelNC
    Friend WithEvents _label26 As System.Windows.Forms.Label
    Friend WithEvents _panelNc46 As RENLEVO1.PanelNC
    Friend WithEvents _label31 As System.Windows.Forms.Label
    Friend WithEvents _panelNc48 As RENLEVO1.PanelNC
    Friend WithEvents _label35 As System.Windows.Forms.Label
    Friend WithEvents _panelNc70 As RENLEVO1.PanelNC
    Friend WithEvents _label109 As System.Windows.Forms.Label
    Friend WithEvents _panelNc72 As RENLEVO1.PanelNC
    Friend WithEvents Label111 As System.Windows.Forms.Label
    Friend WithEvents _panelNc74 As RENLEVO1.PanelNC
    Friend WithEvents Label113 As System.Windows.Forms.Label
    Friend WithEvents _panelNc76 As RENLEVO1.PanelNC
    Friend WithEvents _panelNc78 As RENLEVO1.PanelNC
    Friend WithEvents _label122 As System.Windows.Forms.Label
    Friend WithEvents _panelNc80 As RENLEVO1.PanelNC
    Friend WithEvents _label124 As System.Windows.Forms.Label
    Friend WithEvents _panelNc82 As RENLEVO1.PanelNC
    Friend WithEvents _label125 As System.Windows.Forms.Label
    Friend WithEvents _panelNc84 As RENLEVO1.PanelNC
    Friend WithEvents _label127 As System.Windows.Forms.Label
    Friend WithEvents _panelNc86 As RENLEVO1.PanelNC
    Friend WithEvents _label141 As System.Windows.Forms.Label
    Friend WithEvents _panelNc88 As RENLEVO1.PanelNC
    Friend WithEvents _label142 As System.Windows.Forms.Label
    Friend WithEvents _panelNc50 As RENLEVO1.PanelNC
    Friend WithEvents _label37 As System.Windows.Forms.Label
    Friend WithEvents _panelNc52 As RENLEVO1.PanelNC
    Friend WithEvents _label42 As System.Windows.Forms.Label
    Friend WithEvents _panelNc54 As RENLEVO1.PanelNC
    Friend WithEvents _label43 As System.Windows.Forms.Label
    Friend WithEvents _panelNc56 As RENLEVO1.PanelNC
    Friend WithEvents _label47 As System.Windows.Forms.Label
    Friend WithEvents _panelNc58 As RENLEVO1.PanelNC
    Friend WithEvents _label50 As System.Windows.Forms.Label
    Friend WithEvents _panelNc60 As RENLEVO1.PanelNC
    Friend WithEvents _label51 As System.Windows.Forms.Label
    Friend WithEvents _panelNc62 As RENLEVO1.PanelNC
    Friend WithEvents _label56 As System.Windows.Forms.Label
    Friend WithEvents _panelNc64 As RENLEVO1.PanelNC
    Friend WithEvents _label104 As System.Windows.Forms.Label
    Friend WithEvents _panelNc66 As RENLEVO1.PanelNC
    Friend WithEvents _label107 As System.Windows.Forms.Label
    Friend WithEvents _panelNc68 As RENLEVO1.PanelNC
    Friend WithEvents _label108 As System.Windows.Forms.Label
    Friend WithEvents _panelNc90 As RENLEVO1.PanelNC
    Friend WithEvents _label143 As System.Windows.Forms.Label
    Friend WithEvents _panelNc92 As RENLEVO1.PanelNC
    Friend WithEvents _label144 As System.Windows.Forms.Label
    Friend WithEvents _panelNc94 As RENLEVO1.PanelNC
    Friend WithEvents _label145 As System.Windows.Forms.Label
    Friend WithEvents _panelNc96 As RENLEVO1.PanelNC
    Friend WithEvents _label146 As System.Windows.Forms.Label
    Friend WithEvents _panelNc98 As RENLEVO1.PanelNC
    Friend WithEvents _label147 As System.Windows.Forms.Label
    Friend WithEvents _panelNc100 As RENLEVO1.PanelNC
    Friend WithEvents _label148 As System.Windows.Forms.Label
    Friend WithEvents _panelNc102 As RENLEVO1.PanelNC
    Friend WithEvents _label149 As System.Windows.Forms.Label
    Friend WithEvents _panelNc104 As RENLEVO1.PanelNC
    Friend WithEvents _label150 As System.Windows.Forms.Label
    Friend WithEvents _panelNc106 As RENLEVO1.PanelNC
    Friend WithEvents _label151 As System.Windows.Forms.Label
    Friend WithEvents _panelNc108 As RENLEVO1.PanelNC
    Friend WithEvents _label152 As System.Windows.Forms.Label
    Friend WithEvents _panelNc110 As RENLEVO1.PanelNC
    Friend WithEvents _label153 As System.Windows.Forms.Label
    Friend WithEvents _panelNc112 As RENLEVO1.PanelNC
    Friend WithEvents _label154 As System.Windows.Forms.Label
    Friend WithEvents _panelNc114 As RENLEVO1.PanelNC
    Friend WithEvents _label155 As System.Windows.Forms.Label
    Friend WithEvents _panelNc116 As RENLEVO1.PanelNC
    Friend WithEvents Label156 As System.Windows.Forms.Label
    Friend WithEvents _panelNc118 As RENLEVO1.PanelNC
    Friend WithEvents _label157 As System.Windows.Forms.Label
    Friend WithEvents _panelNc120 As RENLEVO1.PanelNC
    Friend WithEvents _label158 As System.Windows.Forms.Label
    Friend WithEvents _panelNc122 As RENLEVO1.PanelNC
    Friend WithEvents _label159 As System.Windows.Forms.Label
    Friend WithEvents _panelNc124 As RENLEVO1.PanelNC
    Friend WithEvents _label160 As System.Windows.Forms.Label
    Friend WithEvents _panelNc126 As RENLEVO1.PanelNC
    Friend WithEvents _label161 As System.Windows.Forms.Label
    Friend WithEvents _panelNc128 As RENLEVO1.PanelNC
    Friend WithEvents _label162 As System.Windows.Forms.Label
    Friend WithEvents _panelNc130 As RENLEVO1.PanelNC
    Friend WithEvents _label163 As System.Windows.Forms.Label
    Friend WithEvents _panelNc132 As RENLEVO1.PanelNC
    Friend WithEvents _label164 As System.Windows.Forms.Label
    Friend WithEvents _panelNc134 As RENLEVO1.PanelNC
    Friend WithEvents _label165 As System.Windows.Forms.Label
    Friend WithEvents _panelNc136 As RENLEVO1.PanelNC
    Friend WithEvents _label166 As System.Windows.Forms.Label
    Friend WithEvents _panelNc138 As RENLEVO1.PanelNC
    Friend WithEvents _label167 As System.Windows.Forms.Label
    Friend WithEvents _panelNc140 As RENLEVO1.PanelNC
    Friend WithEvents _label168 As System.Windows.Forms.Label
    Friend WithEvents _panelNc142 As RENLEVO1.PanelNC
    Friend WithEvents _label169 As System.Windows.Forms.Label
    Friend WithEvents _panelNc144 As RENLEVO1.PanelNC
    Friend WithEvents _label170 As System.Windows.Forms.Label
    Friend WithEvents _panelNc146 As RENLEVO1.PanelNC
    Friend WithEvents _label171 As System.Windows.Forms.Label
    Friend WithEvents _panelNc148 As RENLEVO1.PanelNC
    Friend WithEvents _label172 As System.Windows.Forms.Label
    Friend WithEvents _panelNc150 As RENLEVO1.PanelNC
    Friend WithEvents _label173 As System.Windows.Forms.Label
    Friend WithEvents _panelNc152 As RENLEVO1.PanelNC
    Friend WithEvents _label174 As System.Windows.Forms.Label
    Friend WithEvents _panelNc154 As RENLEVO1.PanelNC
    Friend WithEvents _label175 As System.Windows.Forms.Label
    Friend WithEvents _panelNc156 As RENLEVO1.PanelNC
    Friend WithEvents _label176 As System.Windows.Forms.Label
    Friend WithEvents _panelNc158 As RENLEVO1.PanelNC
    Friend WithEvents _label177 As System.Windows.Forms.Label
    Friend WithEvents _panelNc160 As RENLEVO1.PanelNC
    Friend WithEvents _label178 As System.Windows.Forms.Label
    Friend WithEvents _panelNc162 As RENLEVO1.PanelNC
    Friend WithEvents _label179 As System.Windows.Forms.Label
    Friend WithEvents _panelNc164 As RENLEVO1.PanelNC
    Friend WithEvents _label180 As System.Windows.Forms.Label
    Friend WithEvents _panelNc166 As RENLEVO1.PanelNC
    Friend WithEvents _label181 As System.Windows.Forms.Label
    Friend WithEvents _panelNc168 As RENLEVO1.PanelNC
    Friend WithEvents _label182 As System.Windows.Forms.Label
    Friend WithEvents _panelNc170 As RENLEVO1.PanelNC
    Friend WithEvents _label183 As System.Windows.Forms.Label
    Friend WithEvents _panelNc172 As RENLEVO1.PanelNC
    Friend WithEvents _label184 As System.Windows.Forms.Label
    Friend WithEvents _panelNc174 As RENLEVO1.PanelNC
    Friend WithEvents _label185 As System.Windows.Forms.Label
    Friend WithEvents _panelNc176 As RENLEVO1.PanelNC
    Friend WithEvents _label186 As System.Windows.Forms.Label
    Friend WithEvents _panelNc178 As RENLEVO1.PanelNC
    Friend WithEvents _label187 As System.Windows.Forms.Label
    Friend WithEvents _panelNc180 As RENLEVO1.PanelNC
    Friend WithEvents _label188 As System.Windows.Forms.Label
    Friend WithEvents _panelNc182 As RENLEVO1.PanelNC
    Friend WithEvents _label189 As System.Windows.Forms.Label
    Friend WithEvents _panelNc184 As RENLEVO1.PanelNC
    Friend WithEvents _label190 As System.Windows.Forms.Label
    Friend WithEvents _panelNc186 As RENLEVO1.PanelNC
    Friend WithEvents _label191 As System.Windows.Forms.Label
    Friend WithEvents _panelNc188 As RENLEVO1.PanelNC
    Friend WithEvents _label192 As System.Windows.Forms.Label
    Friend WithEvents _panelNc190 As RENLEVO1.PanelNC
    Friend WithEvents _label193 As System.Windows.Forms.Label
    Friend WithEvents _panelNc192 As RENLEVO1.PanelNC
    Friend WithEvents _label194 As System.Windows.Forms.Label
    Friend WithEvents _panelNc194 As RENLEVO1.PanelNC
    Friend WithEvents _label195 As System.Windows.Forms.Label
    Friend WithEvents _panelNc196 As RENLEVO1.PanelNC
    Friend WithEvents _label196 As System.Windows.Forms.Label
    Friend WithEvents _panelNc198 As RENLEVO1.PanelNC
    Friend WithEvents _label197 As System.Windows.Forms.Label
    Friend WithEvents _panelNc200 As RENLEVO1.PanelNC
    Friend WithEvents _label198 As System.Windows.Forms.Label
    Friend WithEvents _panelNc202 As RENLEVO1.PanelNC
    Friend WithEvents _label199 As System.Windows.Forms.Label
    Friend WithEvents _panelNc204 As RENLEVO1.PanelNC
    Friend WithEvents _label200 As System.Windows.Forms.Label
    Friend WithEvents _panelNc206 As RENLEVO1.PanelNC
    Friend WithEvents _label201 As System.Windows.Forms.Label
    Friend WithEvents _panelNc208 As RENLEVO1.PanelNC
    Friend WithEvents _label202 As System.Windows.Forms.Label
    Friend WithEvents _panel1 As System.Windows.Forms.Panel
    Friend WithEvents _btnCancel As System.Windows.Forms.Button
    Friend WithEvents _btnOk As System.Windows.Forms.Button
    Friend WithEvents _label118 As System.Windows.Forms.Label
    Friend WithEvents SpinBox_17 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_03 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_02 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_12 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_04 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_05 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_21 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_11 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_18 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_10 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_09 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_20 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_08 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_19 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_14 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_07 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_16 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_06 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_13 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_15 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_41 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_31 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_30 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_40 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_32 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_29 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_39 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_28 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_38 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_27 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_37 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_36 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_26 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_25 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_35 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_24 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_33 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_23 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_34 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_22 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_61 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_51 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_50 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_60 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_52 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_49 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_59 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_48 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_58 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_47 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_57 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_56 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_46 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_53 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_45 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_55 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_44 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_43 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_42 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_54 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_81 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_71 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_70 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_72 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_80 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_69 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_68 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_79 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_67 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_76 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_66 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_78 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_65 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_75 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_64 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_73 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_63 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_74 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_62 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_77 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_91 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_90 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_92 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_89 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_88 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_87 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_86 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_85 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_84 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_83 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_82 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_101 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_100 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_99 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_96 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_93 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_95 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_98 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_97 As RENLEVO1.SpinBoxNC
    Friend WithEvents SpinBox_94 As RENLEVO1.SpinBoxNC
    Friend WithEvents ConstantPanel As RENLEVO1.PanelNC
    Friend WithEvents SpinBox_01 As RENLEVO1.SpinBoxNC
    Friend WithEvents DataPanel As RENLEVO1.PanelNC
    Friend WithEvents _headingUnderline2 As RENLEVO1.HeadingUnderline
    Friend WithEvents CaptionLabel As System.Windows.Forms.Label
    Friend WithEvents FirstValueEdit As RENLEVO1.LabeledEditNC
    Friend WithEvents SecondValueEdit As RENLEVO1.LabeledEditNC
    Friend WithEvents ThirdValueEdit As RENLEVO1.LabeledEditNC
    Friend WithEvents DataRadio As RENLEVO1.RadioButtonNC
    Friend WithEvents ConstantRadio As RENLEVO1.RadioButtonNC

    Friend HasChanges As Boolean
    Friend ValueGroups As Charting.ChartStructures.ValueGroupsStructure
    Friend BackupValueGroups As Charting.ChartStructures.ValueGroupsStructure
    Friend ValueText As String
    Friend TitleText As String
    Friend ValueCount As Integer
    Friend ValueIndex As Integer
    Private _displayIndex As Integer
    Private _isDirty As Boolean
    Private _selectedRow As Integer
    Private _savedSplitterDistance As Integer
    Private _groupCount As Integer
    Private _hasPreset As Boolean
    Private _splitButtons As RENLEVO1.SplitButton()
    Private _spinBoxes As RENLEVO1.SpinBoxNC()
    Private _indexValues As Integer()
    Private _tagValue As Object
    ''' <summary>
    ''' The controls the form's code uses: the constant value (SpinBox_01, group 0) in ConstantPanel,
    ''' the values of groups 1 to 100 (SpinBox_02 to SpinBox_101) in DataPanel, the two radios that
    ''' choose between them with their caption, the preset menu, and OK and Cancel.
    ''' </summary>
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Me.StateTimer = New System.Windows.Forms.Timer(Me._components)
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.ConstantPanel = New RENLEVO1.PanelNC()
        Me.DataPanel = New RENLEVO1.PanelNC()
        Me.ConstantRadio = New RENLEVO1.RadioButtonNC()
        Me.DataRadio = New RENLEVO1.RadioButtonNC()
        Me.ChooseValueCB = New RENLEVO1.DropDownButton()
        Me._btnOk = New System.Windows.Forms.Button()
        Me._btnCancel = New System.Windows.Forms.Button()
        Me.SpinBox_01 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_02 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_03 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_04 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_05 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_06 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_07 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_08 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_09 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_10 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_11 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_12 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_13 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_14 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_15 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_16 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_17 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_18 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_19 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_20 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_21 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_22 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_23 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_24 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_25 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_26 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_27 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_28 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_29 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_30 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_31 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_32 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_33 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_34 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_35 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_36 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_37 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_38 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_39 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_40 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_41 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_42 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_43 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_44 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_45 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_46 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_47 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_48 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_49 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_50 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_51 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_52 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_53 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_54 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_55 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_56 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_57 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_58 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_59 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_60 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_61 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_62 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_63 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_64 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_65 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_66 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_67 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_68 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_69 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_70 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_71 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_72 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_73 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_74 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_75 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_76 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_77 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_78 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_79 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_80 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_81 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_82 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_83 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_84 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_85 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_86 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_87 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_88 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_89 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_90 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_91 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_92 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_93 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_94 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_95 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_96 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_97 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_98 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_99 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_100 = New RENLEVO1.SpinBoxNC()
        Me.SpinBox_101 = New RENLEVO1.SpinBoxNC()
        Me.ConstantRadio.Name = "ConstantRadio"
        Me.ConstantRadio.Location = New System.Drawing.Point(8, 8)
        Me.DataRadio.Name = "DataRadio"
        Me.DataRadio.Location = New System.Drawing.Point(8, 32)
        Me.ChooseValueCB.Name = "ChooseValueCB"
        Me.ChooseValueCB.Location = New System.Drawing.Point(8, 56)
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.SplitterDistance = 90
        Me.SplitContainer1.Panel1.Controls.Add(Me.ConstantRadio)
        Me.SplitContainer1.Panel1.Controls.Add(Me.DataRadio)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ChooseValueCB)
        Me.CaptionLabel = New System.Windows.Forms.Label()
        Me.CaptionLabel.Name = "CaptionLabel"
        Me.CaptionLabel.Location = New System.Drawing.Point(8, 88)
        Me.CaptionLabel.AutoSize = True
        Me.SplitContainer1.Panel1.Controls.Add(Me.CaptionLabel)
        ' The captions of the value fields, which ChartHelpers.EditValueGroups retitles for indexes 1 and 2.
        Me.FirstValueEdit = New RENLEVO1.LabeledEditNC()
        Me.FirstValueEdit.Name = "FirstValueEdit"
        Me.FirstValueEdit.Bounds = New System.Drawing.Rectangle(8, 108, 80, 20)
        Me.SecondValueEdit = New RENLEVO1.LabeledEditNC()
        Me.SecondValueEdit.Name = "SecondValueEdit"
        Me.SecondValueEdit.Bounds = New System.Drawing.Rectangle(8, 130, 80, 20)
        Me.ThirdValueEdit = New RENLEVO1.LabeledEditNC()
        Me.ThirdValueEdit.Name = "ThirdValueEdit"
        Me.ThirdValueEdit.Bounds = New System.Drawing.Rectangle(8, 152, 80, 20)
        Me.SplitContainer1.Panel1.Controls.Add(Me.FirstValueEdit)
        Me.SplitContainer1.Panel1.Controls.Add(Me.SecondValueEdit)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ThirdValueEdit)
        Me.ConstantPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataPanel.AutoScroll = True
        Me.SplitContainer1.Panel2.Controls.Add(Me.ConstantPanel)
        Me.SplitContainer1.Panel2.Controls.Add(Me.DataPanel)
        Me.SpinBox_01.Name = "SpinBox_01"
        Me.SpinBox_01.Location = New System.Drawing.Point(8, 8)
        Me.ConstantPanel.Controls.Add(Me.SpinBox_01)
        Me.SpinBox_02.Name = "SpinBox_02"
        Me.SpinBox_02.Location = New System.Drawing.Point(8, 8)
        Me.DataPanel.Controls.Add(Me.SpinBox_02)
        Me.SpinBox_03.Name = "SpinBox_03"
        Me.SpinBox_03.Location = New System.Drawing.Point(8, 34)
        Me.DataPanel.Controls.Add(Me.SpinBox_03)
        Me.SpinBox_04.Name = "SpinBox_04"
        Me.SpinBox_04.Location = New System.Drawing.Point(8, 60)
        Me.DataPanel.Controls.Add(Me.SpinBox_04)
        Me.SpinBox_05.Name = "SpinBox_05"
        Me.SpinBox_05.Location = New System.Drawing.Point(8, 86)
        Me.DataPanel.Controls.Add(Me.SpinBox_05)
        Me.SpinBox_06.Name = "SpinBox_06"
        Me.SpinBox_06.Location = New System.Drawing.Point(8, 112)
        Me.DataPanel.Controls.Add(Me.SpinBox_06)
        Me.SpinBox_07.Name = "SpinBox_07"
        Me.SpinBox_07.Location = New System.Drawing.Point(8, 138)
        Me.DataPanel.Controls.Add(Me.SpinBox_07)
        Me.SpinBox_08.Name = "SpinBox_08"
        Me.SpinBox_08.Location = New System.Drawing.Point(8, 164)
        Me.DataPanel.Controls.Add(Me.SpinBox_08)
        Me.SpinBox_09.Name = "SpinBox_09"
        Me.SpinBox_09.Location = New System.Drawing.Point(8, 190)
        Me.DataPanel.Controls.Add(Me.SpinBox_09)
        Me.SpinBox_10.Name = "SpinBox_10"
        Me.SpinBox_10.Location = New System.Drawing.Point(8, 216)
        Me.DataPanel.Controls.Add(Me.SpinBox_10)
        Me.SpinBox_11.Name = "SpinBox_11"
        Me.SpinBox_11.Location = New System.Drawing.Point(8, 242)
        Me.DataPanel.Controls.Add(Me.SpinBox_11)
        Me.SpinBox_12.Name = "SpinBox_12"
        Me.SpinBox_12.Location = New System.Drawing.Point(8, 268)
        Me.DataPanel.Controls.Add(Me.SpinBox_12)
        Me.SpinBox_13.Name = "SpinBox_13"
        Me.SpinBox_13.Location = New System.Drawing.Point(8, 294)
        Me.DataPanel.Controls.Add(Me.SpinBox_13)
        Me.SpinBox_14.Name = "SpinBox_14"
        Me.SpinBox_14.Location = New System.Drawing.Point(8, 320)
        Me.DataPanel.Controls.Add(Me.SpinBox_14)
        Me.SpinBox_15.Name = "SpinBox_15"
        Me.SpinBox_15.Location = New System.Drawing.Point(8, 346)
        Me.DataPanel.Controls.Add(Me.SpinBox_15)
        Me.SpinBox_16.Name = "SpinBox_16"
        Me.SpinBox_16.Location = New System.Drawing.Point(8, 372)
        Me.DataPanel.Controls.Add(Me.SpinBox_16)
        Me.SpinBox_17.Name = "SpinBox_17"
        Me.SpinBox_17.Location = New System.Drawing.Point(8, 398)
        Me.DataPanel.Controls.Add(Me.SpinBox_17)
        Me.SpinBox_18.Name = "SpinBox_18"
        Me.SpinBox_18.Location = New System.Drawing.Point(8, 424)
        Me.DataPanel.Controls.Add(Me.SpinBox_18)
        Me.SpinBox_19.Name = "SpinBox_19"
        Me.SpinBox_19.Location = New System.Drawing.Point(8, 450)
        Me.DataPanel.Controls.Add(Me.SpinBox_19)
        Me.SpinBox_20.Name = "SpinBox_20"
        Me.SpinBox_20.Location = New System.Drawing.Point(8, 476)
        Me.DataPanel.Controls.Add(Me.SpinBox_20)
        Me.SpinBox_21.Name = "SpinBox_21"
        Me.SpinBox_21.Location = New System.Drawing.Point(8, 502)
        Me.DataPanel.Controls.Add(Me.SpinBox_21)
        Me.SpinBox_22.Name = "SpinBox_22"
        Me.SpinBox_22.Location = New System.Drawing.Point(8, 528)
        Me.DataPanel.Controls.Add(Me.SpinBox_22)
        Me.SpinBox_23.Name = "SpinBox_23"
        Me.SpinBox_23.Location = New System.Drawing.Point(8, 554)
        Me.DataPanel.Controls.Add(Me.SpinBox_23)
        Me.SpinBox_24.Name = "SpinBox_24"
        Me.SpinBox_24.Location = New System.Drawing.Point(8, 580)
        Me.DataPanel.Controls.Add(Me.SpinBox_24)
        Me.SpinBox_25.Name = "SpinBox_25"
        Me.SpinBox_25.Location = New System.Drawing.Point(8, 606)
        Me.DataPanel.Controls.Add(Me.SpinBox_25)
        Me.SpinBox_26.Name = "SpinBox_26"
        Me.SpinBox_26.Location = New System.Drawing.Point(8, 632)
        Me.DataPanel.Controls.Add(Me.SpinBox_26)
        Me.SpinBox_27.Name = "SpinBox_27"
        Me.SpinBox_27.Location = New System.Drawing.Point(8, 658)
        Me.DataPanel.Controls.Add(Me.SpinBox_27)
        Me.SpinBox_28.Name = "SpinBox_28"
        Me.SpinBox_28.Location = New System.Drawing.Point(8, 684)
        Me.DataPanel.Controls.Add(Me.SpinBox_28)
        Me.SpinBox_29.Name = "SpinBox_29"
        Me.SpinBox_29.Location = New System.Drawing.Point(8, 710)
        Me.DataPanel.Controls.Add(Me.SpinBox_29)
        Me.SpinBox_30.Name = "SpinBox_30"
        Me.SpinBox_30.Location = New System.Drawing.Point(8, 736)
        Me.DataPanel.Controls.Add(Me.SpinBox_30)
        Me.SpinBox_31.Name = "SpinBox_31"
        Me.SpinBox_31.Location = New System.Drawing.Point(8, 762)
        Me.DataPanel.Controls.Add(Me.SpinBox_31)
        Me.SpinBox_32.Name = "SpinBox_32"
        Me.SpinBox_32.Location = New System.Drawing.Point(8, 788)
        Me.DataPanel.Controls.Add(Me.SpinBox_32)
        Me.SpinBox_33.Name = "SpinBox_33"
        Me.SpinBox_33.Location = New System.Drawing.Point(8, 814)
        Me.DataPanel.Controls.Add(Me.SpinBox_33)
        Me.SpinBox_34.Name = "SpinBox_34"
        Me.SpinBox_34.Location = New System.Drawing.Point(8, 840)
        Me.DataPanel.Controls.Add(Me.SpinBox_34)
        Me.SpinBox_35.Name = "SpinBox_35"
        Me.SpinBox_35.Location = New System.Drawing.Point(8, 866)
        Me.DataPanel.Controls.Add(Me.SpinBox_35)
        Me.SpinBox_36.Name = "SpinBox_36"
        Me.SpinBox_36.Location = New System.Drawing.Point(8, 892)
        Me.DataPanel.Controls.Add(Me.SpinBox_36)
        Me.SpinBox_37.Name = "SpinBox_37"
        Me.SpinBox_37.Location = New System.Drawing.Point(8, 918)
        Me.DataPanel.Controls.Add(Me.SpinBox_37)
        Me.SpinBox_38.Name = "SpinBox_38"
        Me.SpinBox_38.Location = New System.Drawing.Point(8, 944)
        Me.DataPanel.Controls.Add(Me.SpinBox_38)
        Me.SpinBox_39.Name = "SpinBox_39"
        Me.SpinBox_39.Location = New System.Drawing.Point(8, 970)
        Me.DataPanel.Controls.Add(Me.SpinBox_39)
        Me.SpinBox_40.Name = "SpinBox_40"
        Me.SpinBox_40.Location = New System.Drawing.Point(8, 996)
        Me.DataPanel.Controls.Add(Me.SpinBox_40)
        Me.SpinBox_41.Name = "SpinBox_41"
        Me.SpinBox_41.Location = New System.Drawing.Point(8, 1022)
        Me.DataPanel.Controls.Add(Me.SpinBox_41)
        Me.SpinBox_42.Name = "SpinBox_42"
        Me.SpinBox_42.Location = New System.Drawing.Point(8, 1048)
        Me.DataPanel.Controls.Add(Me.SpinBox_42)
        Me.SpinBox_43.Name = "SpinBox_43"
        Me.SpinBox_43.Location = New System.Drawing.Point(8, 1074)
        Me.DataPanel.Controls.Add(Me.SpinBox_43)
        Me.SpinBox_44.Name = "SpinBox_44"
        Me.SpinBox_44.Location = New System.Drawing.Point(8, 1100)
        Me.DataPanel.Controls.Add(Me.SpinBox_44)
        Me.SpinBox_45.Name = "SpinBox_45"
        Me.SpinBox_45.Location = New System.Drawing.Point(8, 1126)
        Me.DataPanel.Controls.Add(Me.SpinBox_45)
        Me.SpinBox_46.Name = "SpinBox_46"
        Me.SpinBox_46.Location = New System.Drawing.Point(8, 1152)
        Me.DataPanel.Controls.Add(Me.SpinBox_46)
        Me.SpinBox_47.Name = "SpinBox_47"
        Me.SpinBox_47.Location = New System.Drawing.Point(8, 1178)
        Me.DataPanel.Controls.Add(Me.SpinBox_47)
        Me.SpinBox_48.Name = "SpinBox_48"
        Me.SpinBox_48.Location = New System.Drawing.Point(8, 1204)
        Me.DataPanel.Controls.Add(Me.SpinBox_48)
        Me.SpinBox_49.Name = "SpinBox_49"
        Me.SpinBox_49.Location = New System.Drawing.Point(8, 1230)
        Me.DataPanel.Controls.Add(Me.SpinBox_49)
        Me.SpinBox_50.Name = "SpinBox_50"
        Me.SpinBox_50.Location = New System.Drawing.Point(8, 1256)
        Me.DataPanel.Controls.Add(Me.SpinBox_50)
        Me.SpinBox_51.Name = "SpinBox_51"
        Me.SpinBox_51.Location = New System.Drawing.Point(8, 1282)
        Me.DataPanel.Controls.Add(Me.SpinBox_51)
        Me.SpinBox_52.Name = "SpinBox_52"
        Me.SpinBox_52.Location = New System.Drawing.Point(8, 1308)
        Me.DataPanel.Controls.Add(Me.SpinBox_52)
        Me.SpinBox_53.Name = "SpinBox_53"
        Me.SpinBox_53.Location = New System.Drawing.Point(8, 1334)
        Me.DataPanel.Controls.Add(Me.SpinBox_53)
        Me.SpinBox_54.Name = "SpinBox_54"
        Me.SpinBox_54.Location = New System.Drawing.Point(8, 1360)
        Me.DataPanel.Controls.Add(Me.SpinBox_54)
        Me.SpinBox_55.Name = "SpinBox_55"
        Me.SpinBox_55.Location = New System.Drawing.Point(8, 1386)
        Me.DataPanel.Controls.Add(Me.SpinBox_55)
        Me.SpinBox_56.Name = "SpinBox_56"
        Me.SpinBox_56.Location = New System.Drawing.Point(8, 1412)
        Me.DataPanel.Controls.Add(Me.SpinBox_56)
        Me.SpinBox_57.Name = "SpinBox_57"
        Me.SpinBox_57.Location = New System.Drawing.Point(8, 1438)
        Me.DataPanel.Controls.Add(Me.SpinBox_57)
        Me.SpinBox_58.Name = "SpinBox_58"
        Me.SpinBox_58.Location = New System.Drawing.Point(8, 1464)
        Me.DataPanel.Controls.Add(Me.SpinBox_58)
        Me.SpinBox_59.Name = "SpinBox_59"
        Me.SpinBox_59.Location = New System.Drawing.Point(8, 1490)
        Me.DataPanel.Controls.Add(Me.SpinBox_59)
        Me.SpinBox_60.Name = "SpinBox_60"
        Me.SpinBox_60.Location = New System.Drawing.Point(8, 1516)
        Me.DataPanel.Controls.Add(Me.SpinBox_60)
        Me.SpinBox_61.Name = "SpinBox_61"
        Me.SpinBox_61.Location = New System.Drawing.Point(8, 1542)
        Me.DataPanel.Controls.Add(Me.SpinBox_61)
        Me.SpinBox_62.Name = "SpinBox_62"
        Me.SpinBox_62.Location = New System.Drawing.Point(8, 1568)
        Me.DataPanel.Controls.Add(Me.SpinBox_62)
        Me.SpinBox_63.Name = "SpinBox_63"
        Me.SpinBox_63.Location = New System.Drawing.Point(8, 1594)
        Me.DataPanel.Controls.Add(Me.SpinBox_63)
        Me.SpinBox_64.Name = "SpinBox_64"
        Me.SpinBox_64.Location = New System.Drawing.Point(8, 1620)
        Me.DataPanel.Controls.Add(Me.SpinBox_64)
        Me.SpinBox_65.Name = "SpinBox_65"
        Me.SpinBox_65.Location = New System.Drawing.Point(8, 1646)
        Me.DataPanel.Controls.Add(Me.SpinBox_65)
        Me.SpinBox_66.Name = "SpinBox_66"
        Me.SpinBox_66.Location = New System.Drawing.Point(8, 1672)
        Me.DataPanel.Controls.Add(Me.SpinBox_66)
        Me.SpinBox_67.Name = "SpinBox_67"
        Me.SpinBox_67.Location = New System.Drawing.Point(8, 1698)
        Me.DataPanel.Controls.Add(Me.SpinBox_67)
        Me.SpinBox_68.Name = "SpinBox_68"
        Me.SpinBox_68.Location = New System.Drawing.Point(8, 1724)
        Me.DataPanel.Controls.Add(Me.SpinBox_68)
        Me.SpinBox_69.Name = "SpinBox_69"
        Me.SpinBox_69.Location = New System.Drawing.Point(8, 1750)
        Me.DataPanel.Controls.Add(Me.SpinBox_69)
        Me.SpinBox_70.Name = "SpinBox_70"
        Me.SpinBox_70.Location = New System.Drawing.Point(8, 1776)
        Me.DataPanel.Controls.Add(Me.SpinBox_70)
        Me.SpinBox_71.Name = "SpinBox_71"
        Me.SpinBox_71.Location = New System.Drawing.Point(8, 1802)
        Me.DataPanel.Controls.Add(Me.SpinBox_71)
        Me.SpinBox_72.Name = "SpinBox_72"
        Me.SpinBox_72.Location = New System.Drawing.Point(8, 1828)
        Me.DataPanel.Controls.Add(Me.SpinBox_72)
        Me.SpinBox_73.Name = "SpinBox_73"
        Me.SpinBox_73.Location = New System.Drawing.Point(8, 1854)
        Me.DataPanel.Controls.Add(Me.SpinBox_73)
        Me.SpinBox_74.Name = "SpinBox_74"
        Me.SpinBox_74.Location = New System.Drawing.Point(8, 1880)
        Me.DataPanel.Controls.Add(Me.SpinBox_74)
        Me.SpinBox_75.Name = "SpinBox_75"
        Me.SpinBox_75.Location = New System.Drawing.Point(8, 1906)
        Me.DataPanel.Controls.Add(Me.SpinBox_75)
        Me.SpinBox_76.Name = "SpinBox_76"
        Me.SpinBox_76.Location = New System.Drawing.Point(8, 1932)
        Me.DataPanel.Controls.Add(Me.SpinBox_76)
        Me.SpinBox_77.Name = "SpinBox_77"
        Me.SpinBox_77.Location = New System.Drawing.Point(8, 1958)
        Me.DataPanel.Controls.Add(Me.SpinBox_77)
        Me.SpinBox_78.Name = "SpinBox_78"
        Me.SpinBox_78.Location = New System.Drawing.Point(8, 1984)
        Me.DataPanel.Controls.Add(Me.SpinBox_78)
        Me.SpinBox_79.Name = "SpinBox_79"
        Me.SpinBox_79.Location = New System.Drawing.Point(8, 2010)
        Me.DataPanel.Controls.Add(Me.SpinBox_79)
        Me.SpinBox_80.Name = "SpinBox_80"
        Me.SpinBox_80.Location = New System.Drawing.Point(8, 2036)
        Me.DataPanel.Controls.Add(Me.SpinBox_80)
        Me.SpinBox_81.Name = "SpinBox_81"
        Me.SpinBox_81.Location = New System.Drawing.Point(8, 2062)
        Me.DataPanel.Controls.Add(Me.SpinBox_81)
        Me.SpinBox_82.Name = "SpinBox_82"
        Me.SpinBox_82.Location = New System.Drawing.Point(8, 2088)
        Me.DataPanel.Controls.Add(Me.SpinBox_82)
        Me.SpinBox_83.Name = "SpinBox_83"
        Me.SpinBox_83.Location = New System.Drawing.Point(8, 2114)
        Me.DataPanel.Controls.Add(Me.SpinBox_83)
        Me.SpinBox_84.Name = "SpinBox_84"
        Me.SpinBox_84.Location = New System.Drawing.Point(8, 2140)
        Me.DataPanel.Controls.Add(Me.SpinBox_84)
        Me.SpinBox_85.Name = "SpinBox_85"
        Me.SpinBox_85.Location = New System.Drawing.Point(8, 2166)
        Me.DataPanel.Controls.Add(Me.SpinBox_85)
        Me.SpinBox_86.Name = "SpinBox_86"
        Me.SpinBox_86.Location = New System.Drawing.Point(8, 2192)
        Me.DataPanel.Controls.Add(Me.SpinBox_86)
        Me.SpinBox_87.Name = "SpinBox_87"
        Me.SpinBox_87.Location = New System.Drawing.Point(8, 2218)
        Me.DataPanel.Controls.Add(Me.SpinBox_87)
        Me.SpinBox_88.Name = "SpinBox_88"
        Me.SpinBox_88.Location = New System.Drawing.Point(8, 2244)
        Me.DataPanel.Controls.Add(Me.SpinBox_88)
        Me.SpinBox_89.Name = "SpinBox_89"
        Me.SpinBox_89.Location = New System.Drawing.Point(8, 2270)
        Me.DataPanel.Controls.Add(Me.SpinBox_89)
        Me.SpinBox_90.Name = "SpinBox_90"
        Me.SpinBox_90.Location = New System.Drawing.Point(8, 2296)
        Me.DataPanel.Controls.Add(Me.SpinBox_90)
        Me.SpinBox_91.Name = "SpinBox_91"
        Me.SpinBox_91.Location = New System.Drawing.Point(8, 2322)
        Me.DataPanel.Controls.Add(Me.SpinBox_91)
        Me.SpinBox_92.Name = "SpinBox_92"
        Me.SpinBox_92.Location = New System.Drawing.Point(8, 2348)
        Me.DataPanel.Controls.Add(Me.SpinBox_92)
        Me.SpinBox_93.Name = "SpinBox_93"
        Me.SpinBox_93.Location = New System.Drawing.Point(8, 2374)
        Me.DataPanel.Controls.Add(Me.SpinBox_93)
        Me.SpinBox_94.Name = "SpinBox_94"
        Me.SpinBox_94.Location = New System.Drawing.Point(8, 2400)
        Me.DataPanel.Controls.Add(Me.SpinBox_94)
        Me.SpinBox_95.Name = "SpinBox_95"
        Me.SpinBox_95.Location = New System.Drawing.Point(8, 2426)
        Me.DataPanel.Controls.Add(Me.SpinBox_95)
        Me.SpinBox_96.Name = "SpinBox_96"
        Me.SpinBox_96.Location = New System.Drawing.Point(8, 2452)
        Me.DataPanel.Controls.Add(Me.SpinBox_96)
        Me.SpinBox_97.Name = "SpinBox_97"
        Me.SpinBox_97.Location = New System.Drawing.Point(8, 2478)
        Me.DataPanel.Controls.Add(Me.SpinBox_97)
        Me.SpinBox_98.Name = "SpinBox_98"
        Me.SpinBox_98.Location = New System.Drawing.Point(8, 2504)
        Me.DataPanel.Controls.Add(Me.SpinBox_98)
        Me.SpinBox_99.Name = "SpinBox_99"
        Me.SpinBox_99.Location = New System.Drawing.Point(8, 2530)
        Me.DataPanel.Controls.Add(Me.SpinBox_99)
        Me.SpinBox_100.Name = "SpinBox_100"
        Me.SpinBox_100.Location = New System.Drawing.Point(8, 2556)
        Me.DataPanel.Controls.Add(Me.SpinBox_100)
        Me.SpinBox_101.Name = "SpinBox_101"
        Me.SpinBox_101.Location = New System.Drawing.Point(8, 2582)
        Me.DataPanel.Controls.Add(Me.SpinBox_101)
        Me._btnOk.Name = "_btnOk"
        Me._btnCancel.Name = "_btnCancel"
        Me._btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._panel1 = New System.Windows.Forms.Panel()
        Me._panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._panel1.Height = 40
        Me._btnOk.Location = New System.Drawing.Point(8, 8)
        Me._btnCancel.Location = New System.Drawing.Point(96, 8)
        Me._panel1.Controls.Add(Me._btnOk)
        Me._panel1.Controls.Add(Me._btnCancel)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me._panel1)
        Me.AcceptButton = Me._btnOk
        Me.CancelButton = Me._btnCancel
        Me.ClientSize = New System.Drawing.Size(420, 480)
        Me.Name = "ValuesFrm"
        AddHandler Me.Load, AddressOf SetupForm
    End Sub

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>True unless the dialog was closed with OK; the caller keeps ValueGroups only when False.</summary>
    Friend Cancelled As Boolean = True

    ''' <summary>A value or the mode was changed: the groups differ from BackupValueGroups until saved.</summary>
    Private Sub SetSaveButton()
        HasChanges = True
    End Sub

    ''' <summary>
    ''' Shows one box per group in use: the constant box (group 0) always, the group boxes 1 to
    ''' ValueCount of the 100.
    ''' </summary>
    Private Sub RefreshControls()
        Dim j As Integer
        For j = 1 To 100
            _spinBoxes(j).Visible = (j <= ValueCount)
        Next j
    End Sub

    Protected Overrides Sub OnShown(ByVal e As System.EventArgs)
        Cancelled = True
        HasChanges = False
        MyBase.OnShown(e)
    End Sub

    Private Sub _btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _btnOk.Click
        Cancelled = False
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
End Namespace
