Namespace BRAVATRO
''' <summary>
''' The output window: the report document that ReportPrinter writes into, the outline of its
''' titles (each title a root node, the section bookmarks under the last title) and the page label.
''' </summary>
Partial Class OutputFrm

    ''' <summary>The slot of this window in ReportSettings.OutputForms.</summary>
    Public FormIndex As Integer
    ''' <summary>False while a procedure writes into the window.</summary>
    Public ProcNotRunning As Boolean = True
    ''' <summary>The names of the document targets written so far, in order.</summary>
    Public PreviousTargets() As String
    Private _sizeMode As DpiScaler.SizeMode
    ''' <summary>The view the page factors are taken for (0 the page view).</summary>
    Public ViewMode As Integer
    ''' <summary>Zoom percent per pixel of width and of height (ReportPrinter.GetDivideFactors).</summary>
    Public WidthDivide As Double
    Public HeightDivide As Double
    ''' <summary>How the page is fitted to the window: 0 not, 1 to its width, 2 whole page.</summary>
    Public PageFit As Integer
    ''' <summary>Set when the page format changed, so the fit is taken again.</summary>
    Public PageFormatChanged As Boolean
    ''' <summary>Set when the document changed since it was started, loaded or saved.</summary>
    Public DocumentChanged As Boolean

    Public Sub New(ByVal mode As DpiScaler.SizeMode, ByVal index As Integer)
        InitializeComponent()
        _sizeMode = mode
        FormIndex = index
    End Sub

    ''' <summary>Starts the window with an empty document and outline.</summary>
    Public Sub StartOutputFrm()
        textControl1.Clear()
        outlineTree1.Nodes.Clear()
        PreviousTargets = Nothing
        ApplySizeMode(_sizeMode)
        DocumentChanged = False
    End Sub

    Public Sub ShowOutputFrm()
        If WindowState = FormWindowState.Minimized Then WindowState = FormWindowState.Normal
        Show()
        BringToFront()
    End Sub

    ''' <summary>Normal keeps the designed size; Fitted fills the working area of the screen.</summary>
    Public Sub ApplySizeMode(ByVal mode As DpiScaler.SizeMode)
        _sizeMode = mode
        If mode = DpiScaler.SizeMode.Fitted Then
            Bounds = Screen.FromControl(Me).WorkingArea
        End If
    End Sub

    ''' <summary>
    ''' Loads a document into the window; an empty name asks for the file. Returns False when
    ''' nothing was loaded.
    ''' </summary>
    Public Function FileOpen(ByVal fileName As String, ByVal asText As Boolean) As Boolean
        If fileName = "" Then
            Using dlg As New OpenFileDialog
                If dlg.ShowDialog() <> DialogResult.OK Then Return False
                fileName = dlg.FileName
            End Using
        End If
        If Not IO.File.Exists(fileName) Then Return False
        Try
            If asText Then
                textControl1.Load(fileName, TXTextControl.StreamType.PlainText)
            Else
                textControl1.Load(fileName, TXTextControl.StreamType.RichTextFormat)
            End If
        Catch ex As Exception
            Return False
        End Try
        Text = IO.Path.GetFileName(fileName)
        DocumentChanged = False
        Return True
    End Function

    ''' <summary>
    ''' Before the window closes: a document that changed asks whether to save it. Yes saves it as
    ''' rich text under the name asked for (Cancel there is Cancel); the answer is returned, and
    ''' Cancel stops the closing. An unchanged document returns No without asking.
    ''' </summary>
    Public Function PromptForSave() As DialogResult
        If Not DocumentChanged Then Return DialogResult.No
        Dim answer As DialogResult = MessageBox.Show(StringTable2.GetText(271783) & Text & StringTable2.GetText(269294), StringTable2.GetText(271882), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation)
        If answer = DialogResult.Yes Then
            Using dlg As New SaveFileDialog
                If dlg.ShowDialog() <> DialogResult.OK Then Return DialogResult.Cancel
                textControl1.Save(dlg.FileName, TXTextControl.StreamType.RichTextFormat)
            End Using
            DocumentChanged = False
        End If
        Return answer
    End Function

    Private Sub textControl1_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles textControl1.TextChanged
        DocumentChanged = True
    End Sub

    ''' <summary>Writes text at the input position in the given color and weight.</summary>
    Public Sub WriteNewLineColor(ByVal code As Integer, ByVal text As String, ByVal color As System.Drawing.Color, ByVal bold As Integer)
        With textControl1.Selection
            .Bold = (bold <> 0)
            .ForeColor = color
            .Text = text
        End With
    End Sub

    ''' <summary>Keeps the fit and, when apply is set, zooms the document to it.</summary>
    Public Sub SetPageFitState(ByVal fit As Integer, ByVal apply As Boolean)
        PageFit = fit
        If Not apply Then Exit Sub
        Select Case fit
            Case 1
                If WidthDivide > 0 Then textControl1.ZoomFactor = CInt(textControl1.Width * WidthDivide)
            Case 2
                If WidthDivide > 0 And HeightDivide > 0 Then
                    textControl1.ZoomFactor = CInt(Math.Min(textControl1.Width * WidthDivide, textControl1.Height * HeightDivide))
                End If
        End Select
    End Sub

    Public Function GetBookmarksTree() As TreeView
        Return outlineTree1
    End Function

    Public Function GetTargetTree() As TreeView
        Return outlineTree1
    End Function

    Public Function OutlineTree() As TreeView
        Return outlineTree1
    End Function

    Public Function PageLabel() As ToolStripStatusLabel
        Return pageLabel1
    End Function

    Public Function DocumentPanel() As Panel
        Return documentPanel1
    End Function

    ' A click on an outline node moves the document to the target it names (its start is in Tag).
    Private Sub outlineTree1_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles outlineTree1.AfterSelect
        If e.Node IsNot Nothing AndAlso TypeOf e.Node.Tag Is Integer Then
            textControl1.InputPosition = New TXTextControl.InputPosition(CInt(e.Node.Tag))
            textControl1.Focus()
        End If
    End Sub

End Class
End Namespace
