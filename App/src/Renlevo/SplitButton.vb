Namespace RENLEVO1

''' <summary>
''' The drop-down window with text (DDWT) of a SplitButton: a label line, a separator, a grid of
''' ButtonCount picture buttons in ColumnCount columns and an optional custom button below them.
''' The buttons are B(1) to B(ButtonCount); slot 0 is not shown.
''' </summary>
Public Class DropDownWithText

    Public Structure DropDownItem
        Public Image As Image
        Public Text As String
    End Structure

    Public B() As DropDownItem = New DropDownItem(0) {}
    Public ButtonCount As Integer
    Public ColumnCount As Integer = 1
    ' A width or height of 0 takes the size of the button's image (or 24 without one).
    Public ButtonWidth As Integer
    Public ButtonHeight As Integer
    Public ButtonWidthInc As Integer
    Public ButtonHeightInc As Integer
    Public ButtonTextColor As Color = SystemColors.ControlText
    Public ButtonTextFont As Font
    ' Texts of buttons that have none in B, one per button, separated by "|" or line breaks.
    Public ButtonTextString As String = ""
    Public ButtonImageAlignment As ContentAlignment = ContentAlignment.MiddleCenter
    Public BorderWidth As Integer
    Public CustomButtonShow As Boolean = True
    Public CustomButtonText As String = ""
    Public CustomButtonHeight As Integer = 24
    Public CustomButtonImageAlign As ContentAlignment = ContentAlignment.MiddleCenter
    Public CustomButtonPadding As Padding
    Public LabelBackgroundColor As Color = SystemColors.Control
    Public LabelFont As Font
    Public LabelForeColor As Color = SystemColors.ControlText
    ' Shown at the right end of the label line.
    Public LabelLayoutString As String = ""
    Public LabelTextString As String = ""
    Public SeparatorColor As Color = SystemColors.ControlDark
    Public SeparatorHeight As Integer = 1

    ''' <summary>Grows or shrinks B to ButtonCount, keeping the buttons already set.</summary>
    Friend Sub FitButtons()
        If B Is Nothing OrElse B.Length <> ButtonCount + 1 Then ReDim Preserve B(Math.Max(ButtonCount, 0))
    End Sub

    ''' <summary>
    ''' Lays the window out on a panel. pick is called with the one-based number of the button
    ''' chosen, custom when the custom button is chosen.
    ''' </summary>
    Friend Function BuildPanel(ByVal pick As Action(Of Integer), ByVal custom As Action) As Panel
        FitButtons()
        Dim panel As New Panel With {.BackColor = SystemColors.Window}
        Dim y As Integer = 0
        Dim cols As Integer = Math.Max(ColumnCount, 1)
        Dim texts() As String = If(ButtonTextString, "").Split(New String() {"|", vbCrLf, vbLf}, StringSplitOptions.None)
        Dim cellW As Integer = 0, cellH As Integer = 0
        Dim i As Integer
        For i = 1 To ButtonCount
            Dim img As Image = B(i).Image
            cellW = Math.Max(cellW, If(ButtonWidth > 0, ButtonWidth, If(img Is Nothing, 24, img.Width)))
            cellH = Math.Max(cellH, If(ButtonHeight > 0, ButtonHeight, If(img Is Nothing, 24, img.Height)))
        Next
        cellW += ButtonWidthInc : cellH += ButtonHeightInc
        Dim totalW As Integer = Math.Max(cols * cellW, 60)

        If LabelTextString <> "" OrElse LabelLayoutString <> "" Then
            Dim lbl As New Label With {.AutoSize = False, .Text = LabelTextString, .BackColor = LabelBackgroundColor,
                                       .ForeColor = LabelForeColor, .TextAlign = ContentAlignment.MiddleLeft,
                                       .Location = New Point(0, y), .Size = New Size(totalW, 20)}
            If LabelFont IsNot Nothing Then lbl.Font = LabelFont
            panel.Controls.Add(lbl)
            If LabelLayoutString <> "" Then
                Dim layout As New Label With {.AutoSize = False, .Text = LabelLayoutString, .BackColor = LabelBackgroundColor,
                                              .ForeColor = LabelForeColor, .TextAlign = ContentAlignment.MiddleRight,
                                              .Dock = DockStyle.Right, .Width = totalW \ 2}
                lbl.Controls.Add(layout)
            End If
            y += lbl.Height
            If SeparatorHeight > 0 Then
                panel.Controls.Add(New Panel With {.BackColor = SeparatorColor, .Location = New Point(0, y), .Size = New Size(totalW, SeparatorHeight)})
                y += SeparatorHeight
            End If
        End If

        For i = 1 To ButtonCount
            Dim number As Integer = i
            Dim text As String = If(B(i).Text, If(i - 1 < texts.Length, texts(i - 1), ""))
            Dim btn As New Button With {.Name = "DDWT_B" & i, .Image = B(i).Image, .Text = text, .ImageAlign = ButtonImageAlignment,
                                        .ForeColor = ButtonTextColor, .FlatStyle = FlatStyle.Flat, .Size = New Size(cellW, cellH),
                                        .Location = New Point(((i - 1) Mod cols) * cellW, y + ((i - 1) \ cols) * cellH)}
            btn.FlatAppearance.BorderSize = BorderWidth
            If ButtonTextFont IsNot Nothing Then btn.Font = ButtonTextFont
            If text <> "" AndAlso btn.Image IsNot Nothing Then btn.TextImageRelation = TextImageRelation.ImageBeforeText
            AddHandler btn.Click, Sub() pick(number)
            panel.Controls.Add(btn)
        Next
        If ButtonCount > 0 Then y += ((ButtonCount + cols - 1) \ cols) * cellH

        If CustomButtonShow Then
            Dim cbtn As New Button With {.Name = "DDWT_Custom", .Text = CustomButtonText, .TextAlign = CustomButtonImageAlign,
                                         .Padding = CustomButtonPadding, .FlatStyle = FlatStyle.Flat,
                                         .Location = New Point(0, y), .Size = New Size(totalW, CustomButtonHeight)}
            AddHandler cbtn.Click, Sub() custom()
            panel.Controls.Add(cbtn)
            y += cbtn.Height
        End If
        panel.Size = New Size(totalW, Math.Max(y, 1))
        Return panel
    End Function
End Class

''' <summary>
''' A button with a drop-down part at its right edge. A click on the face raises Click; a click on
''' the arrow raises GetWindowReady (so the owner can fill DDWT), then opens the drop-down window.
''' Choosing a button there sets SelectedIndex (zero-based: B(1) is 0) and raises ButtonClicked;
''' the custom button raises CustomButtonClicked.
''' </summary>
Public Class SplitButton
    Inherits Button

    Private Const ArrowWidth As Integer = 14

    Public Event GetWindowReady As EventHandler
    Public Event ButtonClicked As EventHandler
    Public Event CustomButtonClicked As EventHandler

    Private ReadOnly _ddwt As New DropDownWithText()

    Public ReadOnly Property DDWT As DropDownWithText
        Get
            Return _ddwt
        End Get
    End Property

    ''' <summary>The window the drop-down is shown in; Nothing until it is first opened.</summary>
    Public Property popupHelper As ToolStripDropDown

    Public Property SelectedIndex As Integer = -1

    Public Property ButtonCount As Integer
        Get
            Return _ddwt.ButtonCount
        End Get
        Set(ByVal value As Integer)
            _ddwt.ButtonCount = value
            _ddwt.FitButtons()
        End Set
    End Property

    Public Property ColumnCount As Integer
        Get
            Return _ddwt.ColumnCount
        End Get
        Set(ByVal value As Integer)
            _ddwt.ColumnCount = value
        End Set
    End Property

    Public Property ButtonWidth As Integer
        Get
            Return _ddwt.ButtonWidth
        End Get
        Set(ByVal value As Integer)
            _ddwt.ButtonWidth = value
        End Set
    End Property

    Public Property ButtonHeight As Integer
        Get
            Return _ddwt.ButtonHeight
        End Get
        Set(ByVal value As Integer)
            _ddwt.ButtonHeight = value
        End Set
    End Property

    Public Property ButtonTextColor As Color
        Get
            Return _ddwt.ButtonTextColor
        End Get
        Set(ByVal value As Color)
            _ddwt.ButtonTextColor = value
        End Set
    End Property

    Public Property ButtonImageAlignment As ContentAlignment
        Get
            Return _ddwt.ButtonImageAlignment
        End Get
        Set(ByVal value As ContentAlignment)
            _ddwt.ButtonImageAlignment = value
        End Set
    End Property

    Public Property BorderWidth As Integer
        Get
            Return _ddwt.BorderWidth
        End Get
        Set(ByVal value As Integer)
            _ddwt.BorderWidth = value
        End Set
    End Property

    Public Property CustomButtonShow As Boolean
        Get
            Return _ddwt.CustomButtonShow
        End Get
        Set(ByVal value As Boolean)
            _ddwt.CustomButtonShow = value
        End Set
    End Property

    Public Property CustomButtonText As String
        Get
            Return _ddwt.CustomButtonText
        End Get
        Set(ByVal value As String)
            _ddwt.CustomButtonText = value
        End Set
    End Property

    Public Property LabelBackgroundColor As Color
        Get
            Return _ddwt.LabelBackgroundColor
        End Get
        Set(ByVal value As Color)
            _ddwt.LabelBackgroundColor = value
        End Set
    End Property

    Public Property LabelForeColor As Color
        Get
            Return _ddwt.LabelForeColor
        End Get
        Set(ByVal value As Color)
            _ddwt.LabelForeColor = value
        End Set
    End Property

    Public Property LabelLayoutString As String
        Get
            Return _ddwt.LabelLayoutString
        End Get
        Set(ByVal value As String)
            _ddwt.LabelLayoutString = value
        End Set
    End Property

    Public Property LabelTextString As String
        Get
            Return _ddwt.LabelTextString
        End Get
        Set(ByVal value As String)
            _ddwt.LabelTextString = value
        End Set
    End Property

    Public Property SeparatorColor As Color
        Get
            Return _ddwt.SeparatorColor
        End Get
        Set(ByVal value As Color)
            _ddwt.SeparatorColor = value
        End Set
    End Property

    Public Property SeparatorHeight As Integer
        Get
            Return _ddwt.SeparatorHeight
        End Get
        Set(ByVal value As Integer)
            _ddwt.SeparatorHeight = value
        End Set
    End Property

    ''' <summary>True where any click opens the drop-down, not only one on the arrow.</summary>
    Protected Overridable ReadOnly Property WholeFaceOpens As Boolean
        Get
            Return False
        End Get
    End Property

    Private _clickOpensDropDown As Boolean

    Protected Overrides Sub OnMouseDown(ByVal mevent As MouseEventArgs)
        _clickOpensDropDown = WholeFaceOpens OrElse mevent.X >= Width - ArrowWidth
        MyBase.OnMouseDown(mevent)
    End Sub

    Protected Overrides Sub OnClick(ByVal e As EventArgs)
        If _clickOpensDropDown OrElse WholeFaceOpens Then
            _clickOpensDropDown = False
            ShowDropDown()
        Else
            MyBase.OnClick(e)
        End If
    End Sub

    ''' <summary>Raises GetWindowReady, lays out DDWT and opens it below the button.</summary>
    Friend Sub ShowDropDown()
        RaiseEvent GetWindowReady(Me, EventArgs.Empty)
        If popupHelper Is Nothing Then popupHelper = New ToolStripDropDown With {.Padding = Padding.Empty}
        popupHelper.Items.Clear()
        Dim content As Panel = _ddwt.BuildPanel(AddressOf PickButton, AddressOf PickCustom)
        popupHelper.Items.Add(New ToolStripControlHost(content) With {.Margin = Padding.Empty, .Padding = Padding.Empty, .AutoSize = False, .Size = content.Size})
        popupHelper.Show(Me, New Point(0, Height))
    End Sub

    Private Sub PickButton(ByVal number As Integer)
        If popupHelper IsNot Nothing Then popupHelper.Close()
        SelectedIndex = number - 1
        RaiseEvent ButtonClicked(Me, EventArgs.Empty)
    End Sub

    Private Sub PickCustom()
        If popupHelper IsNot Nothing Then popupHelper.Close()
        RaiseEvent CustomButtonClicked(Me, EventArgs.Empty)
    End Sub

    Protected Overrides Sub OnPaint(ByVal pevent As PaintEventArgs)
        MyBase.OnPaint(pevent)
        ' The drop-down arrow at the right edge.
        Dim cx As Integer = Width - ArrowWidth \ 2 - 2
        Dim cy As Integer = Height \ 2
        Using br As New SolidBrush(If(Enabled, ForeColor, SystemColors.GrayText))
            pevent.Graphics.FillPolygon(br, New Point() {New Point(cx - 3, cy - 1), New Point(cx + 4, cy - 1), New Point(cx, cy + 3)})
        End Using
    End Sub
End Class

''' <summary>A SplitButton whose whole face opens the drop-down.</summary>
Public Class DropDownButton
    Inherits SplitButton

    Protected Overrides ReadOnly Property WholeFaceOpens As Boolean
        Get
            Return True
        End Get
    End Property
End Class

End Namespace
