Namespace BRAVATRO
Partial Public NotInheritable Class SymbolFormatFrm
    Inherits System.Windows.Forms.Form

    Friend SymbolGroups As Charting.ChartStructures.SymbolGroupsStructure
    Friend FormTitle As String
    Friend ButtonTextSuffix As String
    Friend IsLocked As Boolean
    Dim _handlersWired As Boolean
    Dim _groupCount As Integer
    Dim _splitterDistance As Integer

    ''' <summary>
    ''' Sets the dialog from SymbolGroups on every run; only the handlers, the saved size and
    ''' position, and the splitter are limited to the first run.
    ''' </summary>
    Private Sub SetupForm(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '
        Me.BackColor = Charting.ReportSettings.ThemeColors.GenFormColor
        Me.Text = FormTitle
        ' Any nonzero ShowRadiusPct shows the radius combo and uses the taller height (685 rather
        ' than 620 before DPI scaling).
        If Me.SymbolGroups.ShowRadiusPct <> 0 Then
            Me.Panel_SymbolSize.Visible = True
            Me.Height = Charting.DpiScaler.ScaleHeight(685)
        Else
            Me.Panel_SymbolSize.Visible = False
            Me.Height = Charting.DpiScaler.ScaleHeight(620)
        End If
        '
        Me.Panel_SingleStyleWGroupFills.Visible = False
        Me.Panel_SingleSymbolFormat.Visible = False
        Me.Panel_MultipleSymbolFormat.Visible = False
        '
        ' Hide the group formatting option.
        If Not Me.IsLocked Then
            ' When unlocked, Group is never kept as the source, since its radio is hidden below.
            If Me.SymbolGroups.FormatSource = Enums._ObjectFormatSource.Group Then
                ' We cannot have grouping unless it is part of plot formatting.
                Me.SymbolGroups.FormatSource = Enums._ObjectFormatSource.SingleBase
            End If
            Me.Radio_SingleStyleWGroupFills.Visible = False
            ' Multiple must take SingleBase's old Top before SingleBase moves up, or both radios
            ' end at the same position.
            Me.Radio_MultipleSymbols.Top = Me.Radio_SingleSymbol.Top
            Me.Radio_SingleSymbol.Top = Me.Radio_SingleStyleWGroupFills.Top
        End If
        Select Case Me.SymbolGroups.FormatSource
            Case Enums._ObjectFormatSource.Group
                Me.Panel_SingleStyleWGroupFills.Visible = True
                Me.Radio_SingleStyleWGroupFills.Checked = True
            Case Enums._ObjectFormatSource.SingleBase
                Me.Panel_SingleSymbolFormat.Visible = True
                Me.Radio_SingleSymbol.Checked = True
            Case Enums._ObjectFormatSource.Multiple
                Me.Panel_MultipleSymbolFormat.Visible = True
                Me.Radio_MultipleSymbols.Checked = True
        End Select
        ' Update the object name.
        Me.Radio_SingleStyleWGroupFills.Text = Charting.StringTable2.GetText(365088) + Me.ButtonTextSuffix
        '
        Me.Timer1.Interval = 10
        Me.Timer1.Enabled = True
        '
        ' Setup radius max.
        Me.SetupNCSpinner(Me.Spin_MaxPctSize, Me.SymbolGroups.RadiusPctMax)
        '
        Me.SetupNCSpinner(Me.Spin_MinPctSize, Me.SymbolGroups.RadiusPctMin)
        '
        ' Add handlers. Add these only once.
        If Not Me._handlersWired Then
            AddHandler Me.Menu_ResetSymbolsDefaults.Click, AddressOf Me.HandleToolStripClick
            AddHandler Me.Menu_LoadSymbols.Click, AddressOf Me.HandleToolStripClick
            AddHandler Me.Menu_SaveSymbols.Click, AddressOf Me.HandleToolStripClick
            AddHandler Me.Menu_LoadFactory.Click, AddressOf Me.HandleToolStripClick
            AddHandler Me.Menu_LoadFills.Click, AddressOf Me.HandleToolStripClick
            AddHandler Me.Menu_SaveFills.Click, AddressOf Me.HandleToolStripClick
            AddHandler Me.Radio_SingleSymbol.CheckedChanged, AddressOf Me.HandleFormatSourceChanged
            AddHandler Me.Radio_MultipleSymbols.CheckedChanged, AddressOf Me.HandleFormatSourceChanged
            AddHandler Me.Radio_SingleStyleWGroupFills.CheckedChanged, AddressOf Me.HandleFormatSourceChanged
            '
            ' The splitter
            Call Charting.RichTextHelper.LoadFormSizeAndPos(Me, Charting.RichTextHelper.AnchorMode.SizeAndPosition)
            Me._splitterDistance = Charting.DpiScaler.ScaleByDpi(Me.SplitContainer1.SplitterDistance)
            Me._groupCount = Me._splitterDistance
            Me.SplitContainer1.SplitterDistance = Me._splitterDistance
            ' Use the splitter or not.
            Me.SplitContainer1.IsSplitterFixed = False
        End If
        Call CreateSplitButtons()
        '
        Me._handlersWired = True
    End Sub

End Class
End Namespace
