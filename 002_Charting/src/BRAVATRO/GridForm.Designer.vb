Namespace BRAVATRO
Partial Public NotInheritable Class GridForm
    Inherits System.Windows.Forms.Form

    Friend IsRefreshing As Boolean = True
    Public ECRHR2 As New FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer
    Public ECHR_Filter As New FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer
    Public ECHR_Trans As New FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer
    Public ECHR_TransFilter As New FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer
    Friend FocusIndicatorEnhanced As New FarPoint.Win.Spread.EnhancedFocusIndicatorRenderer
    Friend FocusIndicatorSolid As New FarPoint.Win.Spread.SolidFocusIndicatorRenderer(System.Drawing.Color.LightGray, 1)
    Friend ViewMode As Charting.ImportSettings.ViewMode2 = Charting.ImportSettings.ViewMode2.Primary
    Friend BaseWidth As Integer = Charting.DpiScaler.ScaleHeight(CType(92, Short)), BaseHeight As Integer = Charting.DpiScaler.ScaleHeight(CType(246, Short))
    Friend PanelMinSize As Integer = BaseWidth, SavedLastRow As Integer = BaseHeight
    Friend NextRow As Integer = BaseWidth + 1, CurrentLastRow As Integer = SavedLastRow
    Friend MaxRow As Integer = Charting.DpiScaler.ScaleHeight(CType(335, Short))

    Private DefaultScale As Single = 1.0!, HighlightColor As System.Drawing.Color = System.Drawing.Color.FromArgb(64, 122, 189)
    Private BorderColor As System.Drawing.Color = System.Drawing.Color.FromArgb(54, 112, 179)

    Friend ColumnCell As New Charting.ValueModule.ComboCellType((Charting.StringTable2.GetText(CType(24269S, Short))), 0S)
    Friend ColumnEditor As New Charting.ValueModule.SearchState
    Friend ColumnFilter As New Charting.ImportSettings.CheckCellType((Charting.StringTable2.GetText(CType(24269S, Short))), 0S)
    Friend RowFilterState As New Charting.ImportSettings.FormatSettings
    Friend PrintOptions As New Charting.ImportSettings.ImportState(0S)
    Friend ExportOptions As New Charting.ImportSettings.ExportSettings
    Friend RowCell As New Charting.ImportSettings.ValidationRules

    Public Menu_Window_Favorites_Spacer As New System.Windows.Forms.ToolStripSeparator
    Public Menu_Window_Favorites_Customize As New System.Windows.Forms.ToolStripMenuItem

    Friend HoldTimer As New System.Diagnostics.Stopwatch
    Friend _printInfo As New FarPoint.Win.Spread.PrintInfo

    Public Sub New()
        RecentList = New System.Windows.Forms.ContextMenuStrip()
        FavoritesList = New System.Windows.Forms.ContextMenuStrip()
        CurrentsList = New System.Windows.Forms.ContextMenuStrip()
        InitializeComponent()
    End Sub

End Class
End Namespace
