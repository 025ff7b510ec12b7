' Sets up and saves the state of the variable selection dialog. When the form is shown, it paints
' itself, parses the expression, applies the saved list view settings and places the preview for
' the active list mode. When the form closes, it rebuilds the expression if the dialog was
' accepted. It then copies the current page, sort order and option flags into ReportSettings and
' writes them, with the splitter position and form layout, through DpiScaler.WriteSetting.
' UseItemListBox and _hasFilter decide which settings keys are written.
Imports FarPoint.Win.Spread
Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class VarSelFrm
    Inherits System.Windows.Forms.Form

    Private WithEvents VarsListBox As RENLEVO1.ListBoxNC
    Private WithEvents SelectedVarsListBox As RENLEVO1.ListBoxNC
    Private WithEvents OpenPreviewButton As RENLEVO1.ButtonNC
    Private WithEvents ClosedPreviewButton As RENLEVO1.ButtonNC

    ''' <summary>
    ''' Runs on Shown, after the form is first displayed, so the list boxes already exist when
    ''' preview columns are placed.
    ''' </summary>
    Private Sub RefreshVarLists(ByVal sender As Object, _
                                ByVal e As System.EventArgs) Handles MyBase.Shown
        ' Refresh and DoEvents paint the form before the parsing and list work below, so the
        ' window appears before that work finishes.
        Me.Refresh()
        Application.DoEvents()
        ParseExpression()
        ' Applies the saved sort order, selection, hidden-item and preview flags to the list view.
        SetVarListBoxViewState(ReportSettings.IsAscending, KeepSelection, ShowHidden, IsPreviewEnabled)
        If Not UseItemListBox Then
            ParseExpression()
            ' Find Next is enabled only when _searchText is not empty, and Find Previous always
            ' matches Find Next.
            FindNextButton.Enabled = Not (_searchText = "")
            FindPreviousButton.Enabled = FindNextButton.Enabled
        End If
        If UseItemListBox Then
            If SelectedVarsListBox.Items.Count > 0 Then
                ' The item preview loads only below 1000 selected items: at 999 items it loads, at
                ' 1000 it is skipped.
                If SelectedVarsListBox.Items.Count < 1000 Then
                    LoadItemPreview()
                End If
                If Not _hasFilter Then
                    ' With two or more selected items the preview column is placed on the left;
                    ' with exactly one, it is centred.
                    If SelectedVarsListBox.Items.Count > 1 Then
                        Me.ShowPreviewColumn(Me.GetPreviewColumn(SelectedVarsListBox), HorizontalPosition.Left)
                    Else
                        Me.ShowPreviewColumn(Me.GetPreviewColumn(SelectedVarsListBox), HorizontalPosition.Center)
                    End If
                End If
            End If
            UpdateButtonStates()
            UpdateButtonState()
        ElseIf Not _hasFilter Then
            If VarsListBox.SelectedItems.Count > 0 Then
                ' The column is the index of _searchText in ColumnNames minus one, so a match at
                ' index 3 centres column 2.
                Dim column As Integer = Array.IndexOf(ColumnNames, _searchText) - 1
                ShowPreviewColumn(column, HorizontalPosition.Center)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs on FormClosing. The expression is rebuilt only when DialogResult is OK, but the
    ''' settings below are written however the form closes.
    ''' </summary>
    Private Sub SaveFormState(ByVal sender As Object, _
                              ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If DialogResult = System.Windows.Forms.DialogResult.OK Then
            RebuildExpression()
        End If
        ' The current page is stored under a separate key for each list mode, so each mode
        ' remembers its own page.
        If UseItemListBox Then
            ReportSettings.ItemListPage = _currentPage
            DpiScaler.WriteSetting(DpiScaler.ConfigScope.General, StringTable2.GetText(327543), StringTable2.GetText(327564), Trim(CStr(ReportSettings.ItemListPage)), True)
        Else
            ReportSettings.VarListPage = _currentPage
            DpiScaler.WriteSetting(DpiScaler.ConfigScope.General, StringTable2.GetText(327543), StringTable2.GetText(327593), Trim(CStr(ReportSettings.VarListPage)), True)
        End If
        DpiScaler.WriteSetting(DpiScaler.ConfigScope.General, StringTable2.GetText(327543), StringTable2.GetText(327626), Trim(CStr(ReportSettings.IsAscending)), True)
        ' IncludeAll, ShowLabels and IsClosing are saved only when the secondary menu is not
        ' hidden.
        If Not _hideSecondaryMenu Then
            ReportSettings.IncludeAll = IncludeAll
            ReportSettings.IsClosing = _isClosing
            DpiScaler.WriteSetting(DpiScaler.ConfigScope.General, StringTable2.GetText(327543), StringTable2.GetText(327639), Trim(CStr(ReportSettings.IncludeAll)), True)
            DpiScaler.WriteSetting(DpiScaler.ConfigScope.General, StringTable2.GetText(327543), StringTable2.GetText(327664), Trim(CStr(ReportSettings.ShowLabels)), True)
            DpiScaler.WriteSetting(DpiScaler.ConfigScope.General, StringTable2.GetText(327543), StringTable2.GetText(327691), Trim(CStr(ReportSettings.IsClosing)), True)
        End If
        DpiScaler.WriteSetting(DpiScaler.ConfigScope.General, StringTable2.GetText(327543), StringTable2.GetText(327716), Trim(CStr(ReportSettings.ShowNotes)), True)
        If Not _hasFilter Then
            ' ShowHidden is saved only when both multi and single selection are allowed; otherwise
            ' KeepSelection is saved.
            If _allowMulti And _allowSingle Then
                ReportSettings.ShowHidden = ShowHidden
                DpiScaler.WriteSetting(DpiScaler.ConfigScope.General, StringTable2.GetText(327543), StringTable2.GetText(327743), Trim(CStr(ReportSettings.ShowHidden)), True)
            Else
                ReportSettings.KeepSelection = KeepSelection
                DpiScaler.WriteSetting(DpiScaler.ConfigScope.General, StringTable2.GetText(327543), StringTable2.GetText(327760), Trim(CStr(ReportSettings.KeepSelection)), True)
            End If
        End If
        If UseItemListBox Then
            ReportSettings.IsPreviewEnabled = IsPreviewEnabled
            DpiScaler.WriteSetting(DpiScaler.ConfigScope.General, StringTable2.GetText(327543), StringTable2.GetText(327779), Trim(CStr(ReportSettings.IsPreviewEnabled)), True)
        End If
        ' Form state and layout are saved only without a filter, and each list mode has its own
        ' splitter key, so the two layouts do not overwrite each other.
        If Not _hasFilter Then
            DpiScaler.WriteSetting(DpiScaler.ConfigScope.FormState, Me.Name, StringTable2.GetText(327804), _isLoadingData.ToString(), True)
            If UseItemListBox Then
                DpiScaler.WriteSetting(DpiScaler.ConfigScope.FormLayout, Me.Name, StringTable2.GetText(327827), splVarSelTopMid.SplitterDistance.ToString(), True)
                DpiScaler.SaveFormLayout(Me, StringTable2.GetText(327878))
            Else
                DpiScaler.WriteSetting(DpiScaler.ConfigScope.FormLayout, Me.Name, StringTable2.GetText(327907), splVarSelTopMid.SplitterDistance.ToString(), True)
                DpiScaler.SaveFormLayout(Me, StringTable2.GetText(327954))
            End If
        End If
    End Sub
End Class
End Namespace
