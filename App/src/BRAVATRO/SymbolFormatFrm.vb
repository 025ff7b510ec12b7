' Prepares the symbol-group format form each time it runs, using the SymbolGroups structure,
' title, button suffix and lock flag it is given. It sizes the form for the optional size panel
' and shows only the panel for the chosen format source. It starts the format timer and loads both
' radius spinners. On the first run only, it wires the tool-strip and radio handlers, restores the
' saved size and position, and DPI-scales the splitter.
Namespace BRAVATRO
Partial Public NotInheritable Class SymbolFormatFrm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The form reads this structure and may change it: an unlocked form turns a Group format
    ''' source into SingleBase.
    ''' </summary>
    Friend SymbolGroups As Charting.ChartStructures.SymbolGroupsStructure
    Friend FormTitle As String
    Friend ButtonTextSuffix As String
    ''' <summary>
    ''' False hides the group-properties option and removes Group as a format source.
    ''' </summary>
    Friend IsLocked As Boolean
    ''' <summary>
    ''' Set at the end of SetupForm, so later calls skip the one-time wiring and never attach a
    ''' handler twice.
    ''' </summary>
    Dim _handlersWired As Boolean
    Dim _groupCount As Integer
    Dim _splitterDistance As Integer

    Private Sub SetupForm(ByVal sender As System.Object, ByVal e As System.EventArgs)
        '
        Me.BackColor = Charting.ReportSettings.ThemeColors.GenFormColor
        Me.Text = FormTitle
        ' A nonzero ShowRadiusPct shows the size panel and sets the form height to 685 instead of
        ' 620, both scaled for DPI.
        If Me.SymbolGroups.ShowRadiusPct <> 0 Then
            Me.Panel_SymbolSize.Visible = True
            Me.Height = Charting.DpiScaler.ScaleHeight(685)
        Else
            Me.Panel_SymbolSize.Visible = False
            Me.Height = Charting.DpiScaler.ScaleHeight(620)
        End If
        '
        Me.GroupFormatPanel.Visible = False
        Me.SingleBasePanel.Visible = False
        Me.MultiplePanel.Visible = False
        '
        ' Hide the group formatting option.
        If Not Me.IsLocked Then
            ' This runs before the Select below, so the forced SingleBase panel is the one that
            ' gets shown.
            If Me.SymbolGroups.FormatSource = Enums._ObjectFormatSource.Group Then
                ' We cannot have grouping unless it is part of plot formatting.
                Me.SymbolGroups.FormatSource = Enums._ObjectFormatSource.SingleBase
            End If
            Me.UseGroupPropsRadio.Visible = False
            ' The two radios move up to fill the hidden radio's slot. After that
            ' SingleBaseRadio.Top matches, so later calls don't move them again.
            If Me.SingleBaseRadio.Top <> Me.UseGroupPropsRadio.Top Then
                Me.MutipleRadio.Top = Me.SingleBaseRadio.Top
                Me.SingleBaseRadio.Top = Me.UseGroupPropsRadio.Top
            End If
        End If
        ' Only the matching panel is made visible. Any other value leaves all three panels hidden
        ' and no radio checked.
        Select Case Me.SymbolGroups.FormatSource
            Case Enums._ObjectFormatSource.Group
                Me.GroupFormatPanel.Visible = True
                Me.UseGroupPropsRadio.Checked = True
            Case Enums._ObjectFormatSource.SingleBase
                Me.SingleBasePanel.Visible = True
                Me.SingleBaseRadio.Checked = True
            Case Enums._ObjectFormatSource.Multiple
                Me.MultiplePanel.Visible = True
                Me.MutipleRadio.Checked = True
        End Select
        ' Update the object name.
        Me.UseGroupPropsRadio.Text = Charting.StringTable2.GetText(365088) + Me.ButtonTextSuffix
        '
        Me.FormatTimer.Interval = 10
        Me.FormatTimer.Enabled = True
        '
        ' Setup radius max.
        Me.SetupNCSpinner(Me.XRadiusMaxNC, Me.SymbolGroups.RadiusPctMax)
        '
        Me.SetupNCSpinner(Me.XRadiusMinNC, Me.SymbolGroups.RadiusPctMin)
        '
        ' Add handlers. Add these only once.
        If Not Me._handlersWired Then
            AddHandler Me.btnInitializeAll.Click, AddressOf Me.HandleToolStripClick
            AddHandler Me.btnOpenExistingRenlevoScreen.Click, AddressOf Me.HandleToolStripClick
            AddHandler Me.btnSaveAsNewRenlevoFormatScreen.Click, AddressOf Me.HandleToolStripClick
            AddHandler Me.Menu_LoadFactory.Click, AddressOf Me.HandleToolStripClick
            AddHandler Me.btnOpenExistingRenlevoFillFormatScreen.Click, AddressOf Me.HandleToolStripClick
            AddHandler Me.btnSaveAsNewRenlevoFillFormatScreen.Click, AddressOf Me.HandleToolStripClick
            ' On the first run these are wired after the Checked assignments above, so that
            ' initial check does not raise HandleFormatSourceChanged.
            AddHandler Me.SingleBaseRadio.CheckedChanged, AddressOf Me.HandleFormatSourceChanged
            AddHandler Me.MutipleRadio.CheckedChanged, AddressOf Me.HandleFormatSourceChanged
            AddHandler Me.UseGroupPropsRadio.CheckedChanged, AddressOf Me.HandleFormatSourceChanged
            '
            ' The splitter
            Call Charting.RichTextHelper.LoadFormSizeAndPos(Me, Charting.RichTextHelper.AnchorMode.SizeAndPosition)
            ' The saved size and position are restored first, then the splitter distance is
            ' DPI-scaled once.
            Me._splitterDistance = Charting.DpiScaler.ScaleByDpi(Me.FormatSplitContainer.SplitterDistance)
            Me._groupCount = Me._splitterDistance
            Me.FormatSplitContainer.SplitterDistance = Me._splitterDistance
            ' Use the splitter or not.
            Me.FormatSplitContainer.IsSplitterFixed = False
        End If
        ' This sits outside the guard, so it runs on every call.
        Call CreateSplitButtons()
        '
        Me._handlersWired = True
    End Sub

End Class
End Namespace
