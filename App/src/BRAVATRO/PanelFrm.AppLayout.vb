Namespace BRAVATRO
''' <summary>
''' What AppLayout's panel code (LabelLayout) uses on a procedure panel besides the controls the
''' panel makes: the item record behind each field, the fill state, the results view, the two
''' multi-value buttons beside a value box, and the recent-file entries.
''' </summary>
Partial Public Class PanelFrm

    ''' <summary>The item record (AppLayout's SharedTypes.PanelObjType) of each field, 1 to NumFields.</summary>
    Public Field() As Object
    ''' <summary>True while LabelLayout.UpdatePanelControls writes the item values into the controls.</summary>
    Public IsFilling As Boolean
    ''' <summary>Set when an item of the panel shows results (type 48); OutputIndex is that item.</summary>
    Public ShowResults As Boolean
    Public OutputIndex As Integer
    ''' <summary>True while the row being set is disabled in the trial.</summary>
    Public TrialDisabled As Boolean
    ''' <summary>The two multi-value buttons beside the value box of each field, 1 to NumFields.</summary>
    Public ButtonMV1() As Button
    Public ButtonMV2() As Button

    Private _resultsView As ResultsViewer
    Private _fileItems() As ToolStripMenuItem
    Private _recentSeparator As ToolStripSeparator

    ''' <summary>The panel has been shown (its Shown event set IsInitialized).</summary>
    Public ReadOnly Property IsStarted As Boolean
        Get
            Return IsInitialized
        End Get
    End Property

    ''' <summary>The document view of the results that a results item names.</summary>
    Public ReadOnly Property ResultsView As ResultsViewer
        Get
            If _resultsView Is Nothing Then _resultsView = New ResultsViewer
            Return _resultsView
        End Get
    End Property

    ''' <summary>The recent-file entries 1 to 20 of the panel's recent list, made on first use.</summary>
    Public ReadOnly Property FileItems As ToolStripMenuItem()
        Get
            If _fileItems Is Nothing Then
                ReDim _fileItems(20)
                For i As Integer = 1 To 20
                    _fileItems(i) = New ToolStripMenuItem()
                    _fileItems(i).Visible = False
                    RecentList.Items.Add(_fileItems(i))
                Next
            End If
            Return _fileItems
        End Get
    End Property

    ''' <summary>The separator above the recent-file entries, shown while there are any.</summary>
    Public Function RecentSeparator() As ToolStripSeparator
        If _recentSeparator Is Nothing Then
            _recentSeparator = New ToolStripSeparator()
            RecentList.Items.Insert(0, _recentSeparator)
        End If
        Return _recentSeparator
    End Function

    ''' <summary>
    ''' Takes the panel's fields from AppLayout's item records (items 1 to count, Field) and its
    ''' tab captions (space-separated, as the layout gives them): each item in use becomes a record
    ''' of its control kind on its page (Page 0 is tab 1) at its Top and LeftEdge, and Panel_Init,
    ''' in Mode 1 (the records come from the caller), lays them out.
    ''' AppLayout's kinds 43 to 45, 80 and 83 are value boxes, 70 the solve-for list, 71 to 73 a
    ''' sub-heading, title label and spacer, 81 and 82 variable combo boxes.
    ''' </summary>
    Public Sub InitFromFields(ByVal items As Array, ByVal count As Integer, ByVal tabCaptions As String)
        ReportSettings.Mode = 1
        ' App's procedure table has no entries of AppLayout's procedures: one named by the panel's
        ' caption stands for each.
        If ReportSettings.Entries Is Nothing OrElse UBound(ReportSettings.Entries) < ProcIdNum Then ReDim Preserve ReportSettings.Entries(ProcIdNum)
        If ReportSettings.Entries(ProcIdNum) Is Nothing Then ReportSettings.Entries(ProcIdNum) = New ReportSettings.ProcEntry With {.ProcName = Text}
        NumFields = count
        ReDim Field(count)
        ReDim Records(count)
        ' A panel has at least its first tab, also when its layout gives no items.
        NumTabs = 1
        For k As Integer = 1 To count
            Field(k) = items.GetValue(k)
            With Records(k)
                .Command1 = Field(k).Type
                Select Case .Command1
                    Case 43, 44, 45, 80, 83 : .Command1 = Enums._ButtonType.TextBox_3
                    Case 70 : .Command1 = Enums._ButtonType.SolveForList_100
                    Case 71 : .Command1 = Enums._ButtonType.SubHeadingPanel_26
                    Case 72 : .Command1 = Enums._ButtonType.LabelTitle_27
                    Case 73 : .Command1 = Enums._ButtonType.VertSpacer_28
                    Case 81, 82 : .Command1 = Enums._ButtonType.ComboVarSel_43
                End Select
                If Field(k).Page < 0 Then .Command1 = -1
                .Ylocation = Field(k).Page
                .RefX = Field(k).LeftEdge
                .RefY = Field(k).Top
                .Notes = Field(k).LblCaption
                ' The record's values are the item's: what the panel's inputs store goes to the item.
                .Values = Field(k).V
                NumTabs = Math.Max(NumTabs, .Ylocation + 1)
            End With
        Next
        ITabCaption = tabCaptions
    End Sub

    ''' <summary>A document view that loads the rich-text file DocumentPath names.</summary>
    Public Class ResultsViewer
        Inherits TXTextControl.TextControl

        Public DocumentPath As String

        ''' <summary>Empties the view; with clearPath the document name is dropped too.</summary>
        Public Sub Reset(ByVal clearPath As Boolean)
            Clear()
            If clearPath Then DocumentPath = ""
        End Sub

        Public Sub LoadDocument()
            If DocumentPath <> "" AndAlso IO.File.Exists(DocumentPath) Then Load(DocumentPath, TXTextControl.StreamType.RichTextFormat)
        End Sub
    End Class

End Class
End Namespace
