' Dialog for editing a name and, optionally, a description. One constructor shows both fields with
' caller-given captions and picks a taller height for a multiline description. The other hides the
' description controls and makes Enter press OK. Both lay out the name box beside its label, size
' the form width to fit, and register the same Shown handler.
Option Strict On
Option Explicit On

Imports Charting

Namespace BRAVATRO
Public NotInheritable Class EditNameDescFrm

    Private _initialized As Boolean

    'Constructor 1: Caption and MultilineDesc specified
    Public Sub New(ByVal Name As String, ByVal Description As String, ByVal NameCaption As String, _
            ByVal DescCaption As String, ByVal FormCaption As String, ByVal MultilineDesc As Boolean)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        TB_Name.Text = Name
        TB_Description.Text = Description

        Label_Name.Text = NameCaption
        Label_Description.Text = DescCaption

        Me.Text = FormCaption  'form Caption
        TB_Description.Multiline = MultilineDesc

        'for multiline description make the form taller to accomative more lines
        If MultilineDesc Then
            Me.Height = DpiScaler.ScaleHeight(250)
        Else
            Me.Height = DpiScaler.ScaleHeight(217)
        End If

        ' Placing the box after the wider of the two labels lets both text boxes line up in one
        ' column whatever the caption lengths.
        TB_Name.Left = CInt(Label_Name.Left + MathHelper.Max(Label_Name.Width, Label_Description.Width) + TB_Name.Margin.Right)
        If ReportSettings.PlatformFlags.IsMac Then
            TB_Name.Left += DpiScaler.ScaleByDpi(15)
        End If
        TB_Description.Left = TB_Name.Left

        ' Width mirrors the label's left offset on the right side, e.g. padding 5+5, box left 100,
        ' width 200, label left 10 gives 5+100+200+20+5 = 330.
        Me.Width = PanelFormBack1.Padding.Left + TB_Name.Left + TB_Name.Width + 2 * Label_Name.Left + PanelFormBack1.Padding.Right

        ' With Manual, the form opens at its Location property instead of a position chosen by
        ' Windows Forms.
        Me.StartPosition = FormStartPosition.Manual

        BackColor = ReportSettings.ThemeColors.FormBackColor

        AddHandler Me.Shown, AddressOf EditNameDescFrm_Shown

    End Sub

    'Constructor 2: No caption for description
    Public Sub New(ByVal Name As String, ByVal NameCaption As String, ByVal FormCaption As String)

        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        TB_Name.Text = Name

        Label_Name.Text = NameCaption

        Me.Text = FormCaption

        Me.Height = DpiScaler.ScaleHeight(170)

        Me.AcceptButton = Btn_OK

        BackColor = ReportSettings.ThemeColors.FormBackColor

        Label_Description.Visible = False
        TB_Description.Visible = False

        ' Only the name label is visible here, so the box simply follows it rather than the wider
        ' of two labels.
        TB_Name.Left = Label_Name.Right + TB_Name.Margin.Left
        If ReportSettings.PlatformFlags.IsMac Then
            TB_Name.Left += DpiScaler.ScaleByDpi(15)
        End If
        Me.Width = PanelFormBack1.Padding.Left + TB_Name.Left + TB_Name.Width + 2 * Label_Name.Left + PanelFormBack1.Padding.Right

        Me.StartPosition = FormStartPosition.Manual

        AddHandler Me.Shown, AddressOf EditNameDescFrm_Shown

    End Sub

End Class
End Namespace
