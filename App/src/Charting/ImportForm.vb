' Defines the import form: control fields for a spreadsheet preview grid, an encoding choice,
' delimiter options, a sheet list, a progress bar and Back, Next, Finish and Cancel buttons, plus
' private fields that hold the import state. The constructor works on its own copy of the incoming
' file settings and takes the first file name as the path. If that file does not exist, it shows a
' message, sets HasError and returns. The constructor still completes normally in that case, so
' callers have to check HasError before showing or using the form.
Imports FarPoint.Win.Spread
Imports RENLEVO1

Namespace Charting
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend NotInheritable Class ImportForm
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Every control field is declared WithEvents, so handlers can bind to it with Handles clauses,
    ''' and those handlers follow the field whenever it is reassigned.
    ''' </summary>
    Friend WithEvents btnNext As RENLEVO1.ButtonNC
    Friend WithEvents btnCancel As RENLEVO1.ButtonNC
    Friend WithEvents pnlFormBack As RENLEVO1.PanelFormBack
    Friend WithEvents PanelBlueBorder2 As RENLEVO1.PanelBlueBorder
    Friend WithEvents pnlInstructions As RENLEVO1.PanelLabelTop
    Friend WithEvents pnlFirstLine As RENLEVO1.PanelHeadingUnderlineTop
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents pnlEncoding As RENLEVO1.PanelNC
    Friend WithEvents LabelNC1 As RENLEVO1.LabelNC
    Friend WithEvents lblEncodingWarning As RENLEVO1.LabelNC
    Friend WithEvents EncodingComboBox As RENLEVO1.ComboBoxNC
    Friend WithEvents NoteFrame As RENLEVO1.LabelNC
    Friend WithEvents ImportSpreadPanel As RENLEVO1.PanelBlueBorder
    ''' <summary>
    ''' PreviewSpread is the grid control and PreviewSheet is one of its sheets; cell contents are
    ''' set through the sheet, not the control.
    ''' </summary>
    Friend WithEvents PreviewSpread As FarPoint.Win.Spread.FpSpread
    Friend WithEvents PreviewSheet As FarPoint.Win.Spread.SheetView
    Friend WithEvents pnlSelectColumns As RENLEVO1.PanelNC
    Friend WithEvents RowHeaderButton As RENLEVO1.ButtonNC
    Friend WithEvents Button_DoNotImportSelection As RENLEVO1.ButtonNC
    Friend WithEvents cbShowAllCol As RENLEVO1.CheckBoxNC
    Friend WithEvents pnlColumnNames As RENLEVO1.PanelHeadingUnderlineTop
    Friend WithEvents Label11 As RENLEVO1.LabelNC
    Friend WithEvents ButtonCopyOutputToOtherApp As RENLEVO1.ButtonNC
    Friend WithEvents PanelProgressBar As RENLEVO1.PanelNC
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents Label10 As RENLEVO1.LabelNC
    Friend WithEvents pnlPreview As RENLEVO1.PanelHeadingUnderlineTop
    Friend WithEvents PanelBlueBorder1 As RENLEVO1.PanelBlueBorder
    Friend WithEvents DataFileTextBox As System.Windows.Forms.RichTextBox
    Friend WithEvents LineNumberPanel As RENLEVO1.PanelNC
    Friend WithEvents LineNumberPicture As System.Windows.Forms.PictureBox
    Friend WithEvents pnlSheets As RENLEVO1.PanelNC
    Friend WithEvents TableListLabel As RENLEVO1.LabelNC
    Friend WithEvents lstSheets As RENLEVO1.ListBoxNC
    Friend WithEvents btnSelectAll As RENLEVO1.ButtonNC
    Friend WithEvents btnViewData As RENLEVO1.ButtonNC
    Friend WithEvents SheetCountBox As RENLEVO1.LabelNC
    Friend WithEvents pnlTextOptions As RENLEVO1.PanelHeadingUnderlineTop
    Friend WithEvents LinesPerObsBox As RENLEVO1.ComboBoxNC
    Friend WithEvents VarNamesRowBox As RENLEVO1.ComboBoxNC
    Friend WithEvents Label9 As RENLEVO1.LabelNC
    Friend WithEvents Label13 As RENLEVO1.LabelNC
    Friend WithEvents pnlFieldWidths As RENLEVO1.PanelNC
    Friend WithEvents FixedFormatNoteLabel As RENLEVO1.LabelNC
    Friend WithEvents Label3 As RENLEVO1.LabelNC
    Friend WithEvents btnRefresh As RENLEVO1.ButtonNC
    Friend WithEvents FixedFormatTextBox As RENLEVO1.TextBoxNC
    Friend WithEvents pnlDelimiter As RENLEVO1.PanelHeadingUnderlineTop
    Friend WithEvents Label1 As RENLEVO1.LabelNC
    Friend WithEvents Delim4 As RENLEVO1.RadioButtonNC
    Friend WithEvents Delim1 As RENLEVO1.RadioButtonNC
    Friend WithEvents Delim0 As RENLEVO1.RadioButtonNC
    Friend WithEvents Delim3 As RENLEVO1.RadioButtonNC
    Friend WithEvents DelimOtherText As RENLEVO1.TextBoxNC
    Friend WithEvents Delim2 As RENLEVO1.RadioButtonNC
    Friend WithEvents Delim5 As RENLEVO1.RadioButtonNC
    Friend WithEvents FileTypeFrame As RENLEVO1.PanelHeadingUnderlineTop
    Friend WithEvents Label5 As RENLEVO1.LabelNC
    Friend WithEvents RadioButtonDisplayData As RENLEVO1.RadioButtonNC
    Friend WithEvents RadioButton2 As RENLEVO1.RadioButtonNC
    Friend WithEvents Label6 As RENLEVO1.LabelNC
    Friend WithEvents Label7 As RENLEVO1.LabelNC
    Friend WithEvents pnlOptions As RENLEVO1.PanelNC
    Friend WithEvents btnBack As RENLEVO1.ButtonNC
    Friend WithEvents btnFinish As RENLEVO1.ButtonNC
    Friend WithEvents pnlDataTypes As RENLEVO1.PanelNC
    Friend WithEvents pnlMissingCodes As RENLEVO1.PanelNC
    Friend WithEvents pnlLabelOptions As RENLEVO1.PanelNC
    Friend WithEvents OptionsFrame As RENLEVO1.PanelNC
    Friend WithEvents BrowsePanel As RENLEVO1.PanelNC
    Friend WithEvents FixedByPositionFrame As RENLEVO1.PanelNC
    Friend WithEvents FileFormatFrame As RENLEVO1.PanelHeadingUnderlineTop
    Friend WithEvents OptionsPicture As System.Windows.Forms.PictureBox
    Friend WithEvents GraphsBox As RENLEVO1.LabelNC

#Region "Variable Declarations"

    ''' <summary>
    ''' Set only from a clone of the constructor argument, so changes made through the form do not
    ''' go through the caller's reference.
    ''' </summary>
    Friend ImportInfo As ImportSettings.FileInfoType
    Private _filePath As String
    Private _columnCount As Integer
    Private _variables As ImportSettings.ColumnDefinition()
    Private _rowCount As Integer
    Private _dataReader As New DataFile
    ''' <summary>
    ''' The only failure signal from the constructor, which cannot return a value; it stays False
    ''' unless the file check fails.
    ''' </summary>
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
    ''' <summary>
    ''' _hasPendingChanges and _isInitialized both start True, before the constructor body runs,
    ''' unlike the other Boolean fields, which default to False.
    ''' </summary>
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
    Private _tableCount As Integer
    Private _tableNames As String()
    Private _importColumnIndexes As Integer()
    Private _isInitialized As Boolean = True
    Private _blockCount As Integer
    ''' <summary>
    ''' VB array bounds are upper bounds, so _lines holds two elements, indices 0 and 1; likewise
    ''' _cellData below is a 2 by 2 array.
    ''' </summary>
    Private _lines(1) As String
    Private Sheet As MatrixModels.DatabaseFile
    Private _importState As New ImportSettings.ImportState(0)
    ''' <summary>
    ''' Field initializers like this one run after the implicit base Form constructor but before
    ''' InitializeComponent in the constructor body, so this cell type exists before any control is
    ''' created.
    ''' </summary>
    Private _cellType As New ValueModule.ComboCellType(StringTable2.GetText(267715), 0)
    Private _cellData(1, 1) As Object
    Private Const MaxPreviewRows As Integer = 50
    Private _linesRead As Integer
    Private _dataRows As Integer
    Private _lastLineIndex As Integer
    Private WidthPadding As Integer = 300
    Private _rowHeaderRenderer As FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer()

#End Region

    ''' <summary>
    ''' Builds the controls first, so they exist even when the file check below fails and the
    ''' constructor returns early.
    ''' </summary>
    Public Sub New(fileInfo As ImportSettings.FileInfoType)
        InitializeComponent()
        ' Clone returns Object, so CType is needed to get back a FileInfoType, which is then
        ' stored in ImportInfo.
        Me.ImportInfo = CType(fileInfo.Clone(), ImportSettings.FileInfoType)
        ' Only index 0 of Name is used as the path; any further entries are not checked here.
        _filePath = ImportInfo.Name(0)
        ' FileExists returns a number rather than a Boolean; zero is treated as "not found", and
        ' any nonzero value lets construction finish.
        If FileHelpers.FileExists(_filePath) = 0 Then
            ' Resets the cursor before the modal message box, so any busy cursor set by the caller
            ' is not shown while the user reads the message.
            System.Windows.Forms.Cursor.Current = Cursors.Default
            ' The message puts the same StringTable2 text on both sides of the path, between two
            ' entries of ReportSettings.Messages; OkOnly gives the user no choice to make.
            MsgBox(ReportSettings.Messages(476) & StringTable2.GetText(50052) & _filePath & StringTable2.GetText(50052) & ReportSettings.Messages(477), MsgBoxStyle.OkOnly)
            HasError = True
            ' An early return, not an exception: the form object still exists with its controls
            ' built, and only HasError tells the caller that the file was missing.
            Return
        End If
    End Sub

End Class
End Namespace
