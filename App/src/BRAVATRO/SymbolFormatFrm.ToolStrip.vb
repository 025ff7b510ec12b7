' Handles the symbol format form's menu commands, its format-source radio buttons and its
' per-group split buttons. Every handler edits SymbolGroups, the shared per-element symbol state,
' and then calls DoDraw to refresh the preview. Where a group index is no greater than
' ReportSettings.LastSymbolButtonIndex, that group's format button image is redrawn too.
' Definitions are saved by copying the current groups into a cloned template list, serializing it
' and passing the text through SymbolFileCodec.Compress. They are loaded the reverse way,
' Decompress and then parse. UseSingleBase picks which template or default set, dialog titles and
' default file names apply.
Imports System.IO
Imports RENLEVO1
Imports Charting
Imports Charting.ChartStructures

Namespace BRAVATRO
Partial Public NotInheritable Class SymbolFormatFrm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Dispatches a menu click by comparing the sender's Name with each known menu item; a name
    ''' that matches no case does nothing. The sender must be a ToolStripMenuItem, or the cast
    ''' throws.
    ''' </summary>
    Private Sub HandleToolStripClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim i As Integer
        Dim OpenFileDialog1 As OpenFileDialog
        Dim MyFileData As String
        Dim TempCurrentSymbol As SymbolList
        Dim saveFileDialog1 As SaveFileDialog
        Dim TempSymbolGroups As SymbolList
        Dim TempDefaultSymbols As SymbolList
        Dim OpenFileDialog2 As OpenFileDialog
        Dim TempFunctions As FillStyleList
        Dim SFD2 As SaveFileDialog
        Dim TempFills As FillStyleList

        ' Nothing runs while _handlersWired is false, so clicks raised before the handlers are
        ' wired are ignored.
        If _handlersWired Then

            Select Case CType(sender, ToolStripMenuItem).Name

                ' Resets every graph element from the template set chosen by UseSingleBase; each
                ' group receives a clone rather than the template entry itself.
                Case btnInitializeAll.Name
                    For i = 0 To ReportSettings.LastGraphElementIndex
                        ' Grp is set before the group is replaced because GetCurrentSymbol reads
                        ' the group through SymbolGroups, so the button image drawn below belongs
                        ' to element i.
                        SymbolGroups.Grp = i
                        If UseSingleBase Then
                            SymbolGroups.Group(i) = CType(Tolerances.GroupTemplates.Symbols2(i).Clone(), SymbolStructure)
                            ' Only the first LastSymbolButtonIndex + 1 elements have format
                            ' buttons, so higher indices update data but draw no image.
                            If i <= ReportSettings.LastSymbolButtonIndex Then AxisRangeCalculator.DrawSymbolImage(3, LineRenderer.GetCurrentSymbol(SymbolGroups), _formatButtons(i).Image)
                        Else
                            SymbolGroups.Group(i) = CType(Tolerances.AltGroupTemplates.Symbols2(i).Clone(), SymbolStructure)
                            If i <= ReportSettings.LastSymbolButtonIndex Then AxisRangeCalculator.DrawSymbolImage(3, LineRenderer.GetCurrentSymbol(SymbolGroups), _formatButtons(i).Image)
                        End If
                    Next i
                    ' A single redraw after the loop avoids refreshing the preview once per
                    ' element.
                    DoDraw()

                Case btnOpenExistingRenlevoScreen.Name
                    OpenFileDialog1 = New OpenFileDialog()
                    With OpenFileDialog1
                        If UseSingleBase Then
                            .Filter = "RENLEVO Fonts (*.ncfnt)|*.ncfnt"
                            .Title = "Open an Existing Symbol Definition"
                        Else
                            .Filter = "RENLEVO Fonts (*.ncfnt)|*.ncfnt"
                            .Title = "UnModified-Open an Existing Symbol Definition"
                        End If
                        .InitialDirectory = ReportSettings.GeneralDataDirectory
                        If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                            ' The chosen file's parent folder becomes the next dialog's starting
                            ' folder, and this happens before the file is read.
                            ReportSettings.GeneralDataDirectory = FileHelpers.GetParentPath(.FileName)
                            Using myTextReader As New StreamReader(.FileName)
                                MyFileData = myTextReader.ReadToEnd()
                                ' The file holds encoded text and must be decoded before parsing.
                                ' It is written by SymbolFileCodec.Compress in the save branch.
                                TempCurrentSymbol.ParseSymbol(SymbolFileCodec.Decompress(MyFileData))
                                ' Every element from 0 to LastGraphElementIndex takes the parsed
                                ' entry with the same index, so the file must hold at least that
                                ' many symbols.
                                For i = 0 To ReportSettings.LastGraphElementIndex
                                    SymbolGroups.Grp = i
                                    SymbolGroups.Group(i) = CType(TempCurrentSymbol.Symbols2(i).Clone(), SymbolStructure)
                                    If i <= ReportSettings.LastSymbolButtonIndex Then
                                        If UseSingleBase Then
                                            AxisRangeCalculator.DrawSymbolImage(3, LineRenderer.GetCurrentSymbol(SymbolGroups), _formatButtons(i).Image)
                                        Else
                                            AxisRangeCalculator.DrawSymbolImage(3, LineRenderer.GetCurrentSymbol(SymbolGroups), _formatButtons(i).Image)
                                        End If
                                    End If
                                Next i
                                DoDraw()
                            End Using
                        End If
                    End With

                Case btnSaveAsNewRenlevoFormatScreen.Name
                    saveFileDialog1 = New SaveFileDialog()
                    With saveFileDialog1
                        If UseSingleBase Then
                            .Filter = "RENLEVO Fonts (*.ncfnt)|*.ncfnt"
                            .Title = "Save Symbol Definition As"
                            ' The counter is appended to the fixed prefix, so a counter of 5
                            ' suggests "Sym-15".
                            .FileName = "Sym-1" & CStr(ReportSettings.SaveFileCounter)
                        Else
                            .Filter = "RENLEVO Fonts (*.ncfnt)|*.ncfnt"
                            .Title = "UnModified-Save Symbol Definition As"
                            .FileName = "Sym_UnM-1" & CStr(ReportSettings.SaveFileCounter)
                        End If
                        .InitialDirectory = ReportSettings.GeneralDataDirectory
                        If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                            ReportSettings.GeneralDataDirectory = FileHelpers.GetParentPath(.FileName)
                            ' The counter advances only when the user confirms the dialog, so
                            ' cancelling keeps the same suggested name next time.
                            ReportSettings.SaveFileCounter += 1
                            ' Passing False overwrites an existing file instead of appending to
                            ' it.
                            Using mySreamWriter As New StreamWriter(saveFileDialog1.FileName, False)
                                ' The alternate template list is cloned in both modes and serves
                                ' only as a container whose symbols are replaced below.
                                TempSymbolGroups = CType(Tolerances.AltGroupTemplates.Clone(), SymbolList)
                                ' Count2 is an inclusive upper bound, so the loop copies Count2 +
                                ' 1 groups; for example, Count2 = 9 copies groups 0 through 9.
                                For i = 0 To TempSymbolGroups.Count2
                                    TempSymbolGroups.Symbols2(i) = CType(SymbolGroups.Group(i).Clone(), SymbolStructure)
                                Next i
                                ' Serialize followed by Compress is the inverse of the Decompress
                                ' and ParseSymbol path used when opening a file.
                                mySreamWriter.Write(SymbolFileCodec.Compress(TempSymbolGroups.Serialize()))
                            End Using
                        End If
                    End With

                Case Menu_LoadFactory.Name
                    If UseSingleBase Then
                        ' The factory set depends on the mode: default shapes when UseSingleBase
                        ' is set, default colors otherwise.
                        TempDefaultSymbols.LoadDefaultShapes()
                    Else
                        TempDefaultSymbols.LoadDefaultColors()
                    End If
                    For i = 0 To ReportSettings.LastGraphElementIndex
                        SymbolGroups.Grp = i
                        SymbolGroups.Group(i) = CType(TempDefaultSymbols.Symbols2(i).Clone(), SymbolStructure)
                        If i <= ReportSettings.LastSymbolButtonIndex Then
                            If UseSingleBase Then
                                AxisRangeCalculator.DrawSymbolImage(3, LineRenderer.GetCurrentSymbol(SymbolGroups), _formatButtons(i).Image)
                            Else
                                AxisRangeCalculator.DrawSymbolImage(3, LineRenderer.GetCurrentSymbol(SymbolGroups), _formatButtons(i).Image)
                            End If
                        End If
                    Next i
                    DoDraw()

                ' Opening a fill definition replaces only each group's Fill and leaves the group's
                ' other symbol properties as they were.
                Case btnOpenExistingRenlevoFillFormatScreen.Name
                    OpenFileDialog2 = New OpenFileDialog()
                    With OpenFileDialog2
                        If UseSingleBase Then
                            .Filter = "RENLEVO Fonts (*.ncfnt)|*.ncfnt"
                            .Title = "Open an Existing Fill Definition"
                        Else
                            .Filter = "RENLEVO Fonts (*.ncfnt)|*.ncfnt"
                            .Title = "UnModified-Open an Existing Fill Definition"
                        End If
                        .InitialDirectory = ReportSettings.GeneralDataDirectory
                        If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                            ReportSettings.GeneralDataDirectory = FileHelpers.GetParentPath(.FileName)
                            Using reader As New StreamReader(.FileName)
                                MyFileData = reader.ReadToEnd()
                                ' The fill file goes through the same codec as symbol files, but
                                ' it is parsed into a FillStyleList.
                                TempFunctions.ParseText(SymbolFileCodec.Decompress(MyFileData))
                                For i = 0 To ReportSettings.LastGraphElementIndex
                                    SymbolGroups.Grp = i
                                    With SymbolGroups.Group(i)
                                        ' Fills are matched to groups by index, so entry i of the
                                        ' file becomes the fill of element i.
                                        .Fill = CType(TempFunctions.Fills(i).Clone(), FillStructure)
                                    End With
                                    If i <= ReportSettings.LastSymbolButtonIndex Then
                                        If UseSingleBase Then
                                            AxisRangeCalculator.DrawSymbolImage(3, LineRenderer.GetCurrentSymbol(SymbolGroups), _formatButtons(i).Image)
                                        Else
                                            AxisRangeCalculator.DrawSymbolImage(3, LineRenderer.GetCurrentSymbol(SymbolGroups), _formatButtons(i).Image)
                                        End If
                                    End If
                                Next i
                                DoDraw()
                            End Using
                        End If
                    End With

                Case btnSaveAsNewRenlevoFillFormatScreen.Name
                    SFD2 = New SaveFileDialog()
                    With SFD2
                        If UseSingleBase Then
                            .Filter = "RENLEVO Fonts (*.ncfnt)|*.ncfnt"
                            .Title = "Save Fill Definition As"
                            ' The suggested name follows the same prefix-plus-counter rule as
                            ' symbol saves, for example "Sym_Fill-15" when the counter is 5.
                            .FileName = "Sym_Fill-1" & CStr(ReportSettings.SaveFileCounter)
                        Else
                            .Filter = "RENLEVO Fonts (*.ncfnt)|*.ncfnt"
                            .Title = "UnModified-Save Fill Definition As"
                            .FileName = "Sym_Fill_UnM-1" & CStr(ReportSettings.SaveFileCounter)
                        End If
                        .InitialDirectory = ReportSettings.GeneralDataDirectory
                        If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                            ReportSettings.GeneralDataDirectory = FileHelpers.GetParentPath(.FileName)
                            ReportSettings.SaveFileCounter += 1
                            Using mySreamWriter As New StreamWriter(SFD2.FileName, False)
                                ' The shared fill list is cloned so that writing the current fills
                                ' into it leaves Tolerances.FillLists unchanged.
                                TempFills = CType(Tolerances.FillLists.Clone(), FillStyleList)
                                ' ItemCount is used as an inclusive bound, so group indices 0
                                ' through ItemCount must exist in SymbolGroups.
                                For i = 0 To TempFills.ItemCount
                                    TempFills.Fills(i) = CType(SymbolGroups.Group(i).Fill.Clone(), FillStructure)
                                Next i
                                mySreamWriter.Write(SymbolFileCodec.Compress(TempFills.Serialize()))
                            End Using
                        End If
                    End With

            End Select

        End If

    End Sub


    Private Sub HandleFormatSourceChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Events raised before the handlers are wired are ignored.
        If Not _handlersWired Then Exit Sub
        ' CheckedChanged fires on both the radio button being cleared and the one being set;
        ' acting only on the checked one makes each switch run once.
        If CType(sender, RadioButton).Checked Then
            ' All three panels are hidden first, so exactly one panel is visible when the selected
            ' button matches a case.
            SingleBasePanel.Visible = False
            MultiplePanel.Visible = False
            GroupFormatPanel.Visible = False
            Select Case CType(sender, RadioButton).Name
                Case SingleBaseRadio.Name
                    SingleBasePanel.Visible = True
                    ' FormatSource records which of the three panels governs formatting, and
                    ' DoDraw then redraws using it.
                    SymbolGroups.FormatSource = Enums._ObjectFormatSource.SingleBase
                Case MutipleRadio.Name
                    MultiplePanel.Visible = True
                    SymbolGroups.FormatSource = Enums._ObjectFormatSource.Multiple
                Case UseGroupPropsRadio.Name
                    GroupFormatPanel.Visible = True
                    SymbolGroups.FormatSource = Enums._ObjectFormatSource.Group
            End Select
            DoDraw()
        End If
    End Sub


    ''' <summary>
    ''' Applies the preset chosen in a group's split button to that group and refreshes its button
    ''' image and the preview.
    ''' </summary>
    Private Sub HandleSplitButtonClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim ComboBox1 As SplitButton = CType(sender, SplitButton)
        Dim CntrlNam As String = ""
        ' The group index is taken from the control's name, and the lines below read it from
        ' SymbolGroups.Grp, so each split button's name must encode its group.
        LineParser.SplitControlName(ComboBox1.Name, CntrlNam, SymbolGroups.Grp)
        If UseSingleBase Then
            ' SelectedIndex is zero-based and the preset number is one-based, so the first list
            ' entry, index 0, applies preset 1.
            LineRenderer.InitializeSymbolProperties(ComboBox1.SelectedIndex + 1, SymbolGroups.Group(SymbolGroups.Grp))
            AxisRangeCalculator.DrawSymbolImage(3, LineRenderer.GetCurrentSymbol(SymbolGroups), _formatButtons(SymbolGroups.Grp).Image)
        Else
            ' Outside single-base mode the same selection goes through ApplyPresetSymbol instead
            ' of InitializeSymbolProperties.
            LineRenderer.ApplyPresetSymbol(ComboBox1.SelectedIndex + 1, SymbolGroups.Group(SymbolGroups.Grp))
            AxisRangeCalculator.DrawSymbolImage(3, LineRenderer.GetCurrentSymbol(SymbolGroups), _formatButtons(SymbolGroups.Grp).Image)
        End If
        DoDraw()
    End Sub
End Class
End Namespace
