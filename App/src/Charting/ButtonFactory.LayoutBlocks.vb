Namespace Charting
Partial Module ButtonFactory
    ''' <summary>
    ''' The column, panel and margin steps of the layout modules. Each module names them in its
    ''' own way; they all move the cursor (Position the top, Adjustment the left of the next
    ''' control, DefaultSpacing the width each control takes by default). A block (columns,
    ''' spine, table, section, corner, side box, tool-bar row) keeps its top, left and the lowest
    ''' point its columns reached: a new column goes back to the block's top, and closing the
    ''' block puts the cursor under its lowest column at the block's left.
    ''' </summary>
    Partial Public Structure LayoutState
        Private BlockTop As Integer
        Private BlockLeft As Integer
        Private BlockBottom As Integer
        Private SavedTop As Integer
        Private SavedLeft As Integer
        Private OriginTop As Integer
        Private OriginLeft As Integer
        ''' <summary>The height the lists that follow take when their own height is 0 (SetListHeight sets it, SetListLayout clears it).</summary>
        Private ListHeight As Integer

        ''' <summary>The left of the current level (as Push set it), 0 before any Push.</summary>
        Private Function LevelLeft() As Integer
            If Counters Is Nothing OrElse Index > UBound(Counters) Then Return 0
            Return Counters(Index).Adjustment
        End Function

        ''' <summary>The width of the current level (as Push set it), the current one before any Push.</summary>
        Private Function LevelSpacing() As Integer
            If Counters Is Nothing OrElse Index > UBound(Counters) Then Return DefaultSpacing
            Return Counters(Index).DefaultSpacing
        End Function

        Private Sub OpenBlock()
            BlockTop = Position
            BlockLeft = Adjustment
            BlockBottom = Position
        End Sub

        Private Sub NoteBottom()
            If Position > BlockBottom Then BlockBottom = Position
        End Sub

        Private Sub NextBlockColumn()
            NoteBottom()
            Position = BlockTop
        End Sub

        Private Sub CloseBlock()
            NoteBottom()
            Position = BlockBottom
            Adjustment = BlockLeft
        End Sub

        ' Opening a block: the columns that follow start at the cursor.
        Sub BeginColumns(Optional top As Integer = 0)
            If top <> 0 Then Position = top
            OpenBlock()
        End Sub
        Sub StartColumns()
            OpenBlock()
        End Sub
        Sub BeginColumn()
            OpenBlock()
        End Sub
        Sub StartColumn()
            OpenBlock()
        End Sub
        Sub NewColumnBlock()
            OpenBlock()
        End Sub
        Sub NewSpine()
            OpenBlock()
        End Sub
        Sub NewTable()
            OpenBlock()
        End Sub
        Sub StartSection()
            OpenBlock()
        End Sub
        Sub NewSection()
            OpenBlock()
        End Sub
        Sub NewRow()
            OpenBlock()
        End Sub
        Sub StartLineGroup()
            OpenBlock()
        End Sub
        Sub StartToolBarRow()
            OpenBlock()
        End Sub
        Sub initializeCorner()
            OpenBlock()
        End Sub
        Sub initializeSideBox()
            OpenBlock()
        End Sub

        ' The next column of the block: back to its top, its lowest point kept.
        Sub NewColumn()
            NextBlockColumn()
        End Sub
        Sub StartNewColumn()
            NextBlockColumn()
        End Sub
        Sub NewPage()
            NextBlockColumn()
        End Sub
        Sub NewCell()
            NextBlockColumn()
        End Sub
        Sub HtmlCellGoRight()
            NextBlockColumn()
        End Sub
        Sub MarkColumnTop()
            NextBlockColumn()
        End Sub
        Sub EndColumn()
            NextBlockColumn()
        End Sub
        Sub EndColumnGroup()
            NextBlockColumn()
        End Sub

        ''' <summary>Ends a column where it stands: its lowest point is kept for closing the block.</summary>
        Sub MarkTop()
            NoteBottom()
        End Sub

        ' Closing a block: under its lowest column, at its left.
        Sub EndColumns()
            CloseBlock()
        End Sub
        Sub EndSpine()
            CloseBlock()
        End Sub
        Sub EndSection()
            CloseBlock()
        End Sub
        Sub CloseSection()
            CloseBlock()
        End Sub
        Sub HtmlCellNextLine()
            CloseBlock()
        End Sub
        Sub finalizeCorner()
            CloseBlock()
        End Sub
        Sub finalizeOptionWindow()
            CloseBlock()
        End Sub
        Sub resetSideBox()
            CloseBlock()
        End Sub
        Sub ResetToolMargin()
            CloseBlock()
        End Sub
        Sub EndToolBarGroup()
            CloseBlock()
        End Sub
        Sub EndPickButtonGroup()
            CloseBlock()
        End Sub

        ''' <summary>A panel inside the block: its controls start at the given left (the current one when
        ''' none is given) and take the given width.</summary>
        Sub BeginPanel(Optional left As Integer = 0, Optional width As Integer = 0)
            If left <> 0 Then Adjustment = left
            If width <> 0 Then DefaultSpacing = width
        End Sub
        Sub EndPanel()
            Adjustment = BlockLeft
        End Sub

        ' The top of the controls that follow.
        Sub SetNextPosition(top As Integer)
            Position = top
        End Sub
        Sub ExtendToolBar(top As Integer)
            Position = top
        End Sub
        Sub setSideBoxColumn(top As Integer)
            Position = top
        End Sub

        ' The left of the controls that follow (and their width, when given).
        Sub SetIndent(left As Integer, Optional width As Integer = 0)
            Adjustment = left
            If width <> 0 Then DefaultSpacing = width
        End Sub
        Sub Indent(left As Integer)
            Adjustment = left
        End Sub
        Sub SetColumnOffset(left As Integer)
            Adjustment = left
        End Sub
        Sub SetColumn(left As Integer, width As Integer)
            Adjustment = left
            DefaultSpacing = width
        End Sub
        Sub SetSize(left As Integer, width As Integer)
            Adjustment = left
            DefaultSpacing = width
        End Sub
        ''' <summary>The left and width of the controls that follow; a field width is the control's own.</summary>
        Sub SetMargins(left As Integer, width As Integer, Optional fieldWidth As Integer = 0)
            Adjustment = left
            DefaultSpacing = width
        End Sub

        ' Back to the level's left (and width), as Push set them.
        Sub ResetIndent()
            Adjustment = LevelLeft()
        End Sub
        Sub ResetColumn()
            Adjustment = LevelLeft()
            DefaultSpacing = LevelSpacing()
        End Sub
        Sub ResetColumns()
            Adjustment = LevelLeft()
            DefaultSpacing = LevelSpacing()
        End Sub

        ''' <summary>The next line at the level's left, one width down.</summary>
        Sub LineBreak()
            Adjustment = LevelLeft()
            Position += DefaultSpacing
        End Sub

        ' The width each control takes by default (the records carry one width; a second,
        ' field width is the control's own).
        Sub SetColumnWidth(width As Integer)
            DefaultSpacing = width
        End Sub
        Sub SetLabelWidth(width As Integer)
            DefaultSpacing = width
        End Sub
        Sub SetWidth(width As Integer)
            DefaultSpacing = width
        End Sub
        Sub SetColumnWidths(width As Integer, fieldWidth As Integer)
            DefaultSpacing = width
        End Sub
        Sub SetWidths(width As Integer, fieldWidth As Integer)
            DefaultSpacing = width
        End Sub

        ' A column at the given left with the given width (the third value is the field width).
        Sub SetColumnWidths(left As Integer, width As Integer, fieldWidth As Integer)
            Adjustment = left
            DefaultSpacing = width
        End Sub
        Sub SetColumnLayout(left As Integer, width As Integer, fieldWidth As Integer)
            Adjustment = left
            DefaultSpacing = width
        End Sub
        Sub SetColumnOffsets(left As Integer, width As Integer, fieldWidth As Integer)
            Adjustment = left
            DefaultSpacing = width
        End Sub
        Sub SetListLayout(left As Integer, width As Integer, fieldWidth As Integer)
            Adjustment = left
            DefaultSpacing = width
            ListHeight = 0
        End Sub
        Sub SetGroupSize(left As Integer, width As Integer, fieldWidth As Integer)
            Adjustment = left
            DefaultSpacing = width
        End Sub

        ' Controls placed between these two keep one top, as between BeginRow and EndRow.
        Sub HoldTop()
            TopHeld = True
        End Sub
        Sub ReleaseTop()
            TopHeld = False
        End Sub

        Sub SavePosition()
            SavedTop = Position
            SavedLeft = Adjustment
        End Sub
        Sub RestorePosition()
            Position = SavedTop
            Adjustment = SavedLeft
        End Sub
        Sub SaveOrigin()
            OriginTop = Position
            OriginLeft = Adjustment
        End Sub
        Sub RestoreOrigin()
            Position = OriginTop
            Adjustment = OriginLeft
        End Sub
    End Structure
End Module
End Namespace
