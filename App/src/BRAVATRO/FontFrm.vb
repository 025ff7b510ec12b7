Namespace BRAVATRO
''' <summary>
''' The font dialog of the data window: the caller puts the font and colour of the selected column into
''' TextLine, shows the dialog and, when Cancelled is False, applies TextLine's font and colour.
''' </summary>
Public Class FontFrm
    Inherits ChartFormatDialog

    Friend TextLine As ChartStructures.TextLineStructure
    ''' <summary>What the font is for: 0 the data sheet's cells (the one caller).</summary>
    Friend Mode As Integer

    Private ReadOnly FontNameBox As New ComboBox
    Private ReadOnly FontSizeBox As New NumericUpDown
    Private ReadOnly BoldBox As New CheckBox
    Private ReadOnly ItalicBox As New CheckBox
    Private ReadOnly UnderlineBox As New CheckBox
    Private WithEvents ColorButton As New Button

    Public Sub New()
        FontNameBox.DropDownStyle = ComboBoxStyle.DropDown
        For Each family As FontFamily In FontFamily.Families
            FontNameBox.Items.Add(family.Name)
        Next
        FontNameBox.SetBounds(12, 12, 220, 24)
        FontSizeBox.Minimum = 1
        FontSizeBox.Maximum = 400
        FontSizeBox.SetBounds(244, 12, 60, 24)
        BoldBox.Text = "B"
        BoldBox.Font = New Font(Me.Font, FontStyle.Bold)
        BoldBox.SetBounds(12, 48, 60, 24)
        ItalicBox.Text = "I"
        ItalicBox.Font = New Font(Me.Font, FontStyle.Italic)
        ItalicBox.SetBounds(80, 48, 60, 24)
        UnderlineBox.Text = "U"
        UnderlineBox.Font = New Font(Me.Font, FontStyle.Underline)
        UnderlineBox.SetBounds(148, 48, 60, 24)
        ColorButton.SetBounds(12, 84, 90, 24)
        Me.Controls.AddRange(New Control() {FontNameBox, FontSizeBox, BoldBox, ItalicBox, UnderlineBox, ColorButton})
    End Sub

    ''' <summary>The title of the dialog.</summary>
    Friend Property Title As String
        Get
            Return Me.Text
        End Get
        Set(ByVal value As String)
            Me.Text = value
        End Set
    End Property

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        FontNameBox.Text = TextLine.Font.FontName
        FontSizeBox.Value = Math.Min(FontSizeBox.Maximum, Math.Max(FontSizeBox.Minimum, TextLine.Font.Size))
        BoldBox.Checked = TextLine.Font.Bold <> 0
        ItalicBox.Checked = TextLine.Font.Italics <> 0
        UnderlineBox.Checked = TextLine.Font.Underline <> 0
        ColorButton.BackColor = Color.FromArgb(255, Color.FromArgb(TextLine.Color))
        MyBase.OnLoad(e)
    End Sub

    Private Sub ColorButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ColorButton.Click
        Using dialog As New ColorDialog
            dialog.Color = ColorButton.BackColor
            If dialog.ShowDialog(Me) = DialogResult.OK Then ColorButton.BackColor = dialog.Color
        End Using
    End Sub

    ''' <summary>OK writes the chosen font and colour into TextLine; Cancel leaves it as the caller set it.</summary>
    Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
        If Not Cancelled Then
            If Trim(FontNameBox.Text) <> "" Then TextLine.Font.FontName = Trim(FontNameBox.Text)
            TextLine.Font.Size = CInt(FontSizeBox.Value)
            TextLine.Font.Bold = If(BoldBox.Checked, 1, 0)
            TextLine.Font.Italics = If(ItalicBox.Checked, 1, 0)
            TextLine.Font.Underline = If(UnderlineBox.Checked, 1, 0)
            TextLine.Color = ColorButton.BackColor.ToArgb()
        End If
        MyBase.OnFormClosing(e)
    End Sub

End Class
End Namespace
