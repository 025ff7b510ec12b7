Imports FarPoint.Win.Spread
Imports RENLEVO1

Namespace Charting
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend NotInheritable Class ImportForm
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Friend WithEvents TableList As RENLEVO1.ListBoxNC
    Friend WithEvents Label5 As RENLEVO1.LabelNC
    Friend WithEvents tbAscText As RENLEVO1.TextBoxNC
    Friend WithEvents RB_Other As RENLEVO1.RadioButtonNC
    Friend WithEvents RB_Space As RENLEVO1.RadioButtonNC
    Friend WithEvents RB_Tab As RENLEVO1.RadioButtonNC
    Friend WithEvents RB_Semicolon As RENLEVO1.RadioButtonNC
    Friend WithEvents RB_Comma As RENLEVO1.RadioButtonNC
    Friend WithEvents RB_SpaceTab As RENLEVO1.RadioButtonNC
    Friend WithEvents OtherDelimiterBox As RENLEVO1.TextBoxNC
    Friend WithEvents Label4 As RENLEVO1.LabelNC
    Friend WithEvents Label_FixedFormat As RENLEVO1.LabelNC
    Friend WithEvents Label6 As RENLEVO1.LabelNC
    Friend WithEvents Label9 As RENLEVO1.LabelNC
    Friend WithEvents SelectAllBtn As RENLEVO1.ButtonNC
    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
    Friend WithEvents MyPictureBox As Windows.Forms.PictureBox
    Friend WithEvents PanelFormBack1 As RENLEVO1.PanelFormBack
    Friend WithEvents FinishBtn As RENLEVO1.ButtonNC
    Friend WithEvents NextBtn As RENLEVO1.ButtonNC
    Friend WithEvents BackBtn As RENLEVO1.ButtonNC
    Friend WithEvents CancelBtn As RENLEVO1.ButtonNC
    Friend WithEvents Panel_Buttons As RENLEVO1.PanelNC
    Friend WithEvents PanelBlueBorder1 As RENLEVO1.PanelBlueBorder
    Friend WithEvents PanelLabelTop1 As RENLEVO1.PanelLabelTop
    Friend WithEvents GB_Delimiters As RENLEVO1.PanelNC
    Friend WithEvents GB_FixedFormat As RENLEVO1.PanelNC
    Friend WithEvents PanelBlueBorder2 As RENLEVO1.PanelBlueBorder
    Friend WithEvents GB_TextPrev As RENLEVO1.PanelHeadingUnderlineTop
    Friend WithEvents GB_Table As RENLEVO1.PanelNC
    Friend WithEvents GB_AddOptions As RENLEVO1.PanelHeadingUnderlineTop
    Friend WithEvents Label1 As RENLEVO1.LabelNC
    Friend WithEvents Label2 As RENLEVO1.LabelNC
    Friend WithEvents LinesPerObsBox As RENLEVO1.ComboBoxNC
    Friend WithEvents VarNamesRowBox As RENLEVO1.ComboBoxNC
    Friend WithEvents GB_TextType As RENLEVO1.PanelNC
    Friend WithEvents RB_Delimited As RENLEVO1.RadioButtonNC
    Friend WithEvents Label8 As RENLEVO1.LabelNC
    Friend WithEvents Label7 As RENLEVO1.LabelNC
    Friend WithEvents Label3 As RENLEVO1.LabelNC
    Friend WithEvents RB_FixedWidth As RENLEVO1.RadioButtonNC
    Friend WithEvents GB_DataPreview As RENLEVO1.PanelHeadingUnderlineTop
    Friend WithEvents PanelBlueBorder3 As RENLEVO1.PanelBlueBorder
    Friend WithEvents FPSPreview As FarPoint.Win.Spread.FpSpread
    Friend WithEvents FPSPreview_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents PanelNC2 As RENLEVO1.PanelNC
    Friend WithEvents FixedUpdateBtn As RENLEVO1.ButtonNC
    Friend WithEvents TablesUpdateBtn As RENLEVO1.ButtonNC
    Friend WithEvents Label_DataPreviewHeading As RENLEVO1.LabelNC
    Friend WithEvents TableLayoutPanel1 As Windows.Forms.TableLayoutPanel
    Friend WithEvents GB_ImportInfo As RENLEVO1.PanelNC
    Friend WithEvents GB_Progress As RENLEVO1.PanelNC
    Friend WithEvents Label_ImportProgress As RENLEVO1.LabelNC
    Friend WithEvents ProgressBar2 As System.Windows.Forms.ProgressBar
    Friend WithEvents CheckBox_HideNonImportCols As RENLEVO1.CheckBoxNC
    Friend WithEvents Button_DoNotImportSelection As RENLEVO1.ButtonNC
    Friend WithEvents Button_SelectAllCols As RENLEVO1.ButtonNC
    Friend WithEvents Button_ImportSelection As RENLEVO1.ButtonNC
    Friend WithEvents Label_DataPreviewNotes As RENLEVO1.LabelNC
    Friend WithEvents Panel_DataPreviewHeading As RENLEVO1.PanelNC
    Friend WithEvents GB_Encoding As RENLEVO1.PanelNC
    Friend WithEvents Combo_Encoding As RENLEVO1.ComboBoxNC
    Friend WithEvents Label_EncodingErrors As RENLEVO1.LabelNC
    Friend WithEvents LabelNC1 As RENLEVO1.LabelNC

#Region "Variable Declarations"

    Friend ImportInfo As ImportSettings.FileInfoType
    Private _filePath As String
    Private _columnCount As Integer
    Private _variables As ImportSettings.ColumnDefinition()
    Private _rowCount As Integer
    Private _dataReader As New DataFile
    Friend HasError As Boolean
    Private _isGridEditable As Boolean
    Private _isFixedWidth As Boolean
    Private _isLoading As Boolean
    Private _delimiterText As String
    Private _firstDataRow As Integer
    Private _activePane As Integer
    Private _columnCount2 As Integer
    Private _isUpdating As Boolean
    Private _statusPrefix As String
    Private _columnWidths As Integer()
    Private _hasDuplicate As Boolean
    Private _hasPendingChanges As Boolean = True
    Private _encodingName As String
    Private _selectedEncodingIndex As Integer
    Private _fieldLengths As Integer(,)
    Private _columnBreaks As Integer(,)
    Private _maxPreviewRows As Integer
    Private _rowCounter As Integer
    Private _columnOffset As Integer
    Private _dataStartRow As Integer
    Private _lookupCount As Integer
    Private _selectedColumnIndex As Integer
    Private _pageIndex As Integer
    Private _tableNames As String()
    Private _importColumnIndexes As Integer()
    Private _isInitialized As Boolean = True
    Private _blockCount As Integer
    ''' <summary>
    ''' The bound is an upper index, so this holds two lines, at indexes 0 and 1.
    ''' </summary>
    Private _lines(1) As String
    Private Sheet As MatrixModels.DatabaseFile
    Private _importState As New ImportSettings.ImportState(0)
    ''' <summary>
    ''' Field initializers run before the constructor body, so this text lookup happens before
    ''' InitializeComponent and before the file check.
    ''' </summary>
    Private _cellType As New ValueModule.ComboCellType(StringTable2.GetText(267715), 0)
    ''' <summary>
    ''' Upper bounds of 1 give a 2 by 2 array.
    ''' </summary>
    Private _cellData(1, 1) As Object
    Private Const MaxPreviewRows As Integer = 50
    Private _caretIndex As Integer
    Private _dataRows As Integer
    Private _lastLineIndex As Integer
    Private WidthPadding As Integer = 300
    Private _rowHeaderRenderer As FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer()

#End Region

    ''' <summary>
    ''' Builds the wizard for one file. If the file is missing, the form still exists but is left
    ''' unprepared, so callers must check HasError before showing it.
    ''' </summary>
    Public Sub New(fileInfo As ImportSettings.FileInfoType)
        InitializeComponent()
        ' Settings are changed on the object returned by Clone, not on the caller's instance.
        ' CType throws InvalidCastException if Clone returns any other type.
        Me.ImportInfo = CType(fileInfo.Clone(), ImportSettings.FileInfoType)
        ' Only the first entry of Name is used as the path, so Name must hold at least one
        ' element.
        _filePath = ImportInfo.Name(0)
        ' A result of 0 from FileExists is treated as a missing file.
        If FileHelpers.FileExists(_filePath) = 0 Then
            ' Restores the default cursor so the modal message box is not shown under whatever
            ' cursor was set before.
            System.Windows.Forms.Cursor.Current = Cursors.Default
            MsgBox(ReportSettings.Messages(476) & StringTable2.GetText(50052) & _filePath & StringTable2.GetText(50052) & ReportSettings.Messages(477), MsgBoxStyle.OkOnly)
            ' The form is not closed here; HasError is the only signal to the caller that
            ' construction stopped early.
            HasError = True
            ' InitializeComponent has already run, so the controls exist even on this early
            ' return.
            Return
        End If
    End Sub

End Class
End Namespace
