Partial Module LabelLayout
    Partial Public Structure PageControlIds

        Public Sub ApplyDefaults()

            ' A field counts as unset only while it is 0. Any field explicitly set to 0 is
            ' overwritten here, and nonzero values are kept.
            If DefaultSetting01 = 0 Then DefaultSetting01 = 80
            If DefaultSetting02 = 0 Then DefaultSetting02 = 82
            If DefaultSetting03 = 0 Then DefaultSetting03 = 90
            If DefaultSetting04 = 0 Then DefaultSetting04 = 91

            If DefaultSetting05 = 0 Then DefaultSetting05 = 84
            If DefaultSetting06 = 0 Then DefaultSetting06 = 85
            If DefaultSetting07 = 0 Then DefaultSetting07 = 92
            If DefaultSetting08 = 0 Then DefaultSetting08 = 93

            If DefaultSetting09 = 0 Then DefaultSetting09 = 81
            If DefaultSetting10 = 0 Then DefaultSetting10 = 83
            If DefaultSetting11 = 0 Then DefaultSetting11 = 15
            If DefaultSetting13 = 0 Then DefaultSetting13 = 27

            If DefaultSetting12 = 0 Then DefaultSetting12 = 60
            If DefaultSetting14 = 0 Then DefaultSetting14 = 61
            If DefaultSetting15 = 0 Then DefaultSetting15 = 12
            If DefaultSetting16 = 0 Then DefaultSetting16 = 50

            If DefaultSetting17 = 0 Then DefaultSetting17 = 51
            If DefaultSetting18 = 0 Then DefaultSetting18 = 56
            If DefaultSetting19 = 0 Then DefaultSetting19 = 57
            If DefaultSetting20 = 0 Then DefaultSetting20 = 58

            If DefaultSetting21 = 0 Then DefaultSetting21 = 70
            If DefaultSetting22 = 0 Then DefaultSetting22 = 71
            If DefaultSetting23 = 0 Then DefaultSetting23 = 72
            If DefaultSetting24 = 0 Then DefaultSetting24 = 73

            If DefaultSetting25 = 0 Then DefaultSetting25 = 74
            If DefaultSetting26 = 0 Then DefaultSetting26 = 75
            If DefaultSetting27 = 0 Then DefaultSetting27 = 23
            If DefaultSetting28 = 0 Then DefaultSetting28 = 24

            If DefaultSetting29 = 0 Then DefaultSetting29 = 62
            If DefaultSetting30 = 0 Then DefaultSetting30 = 63
            If DefaultSetting31 = 0 Then DefaultSetting31 = 64
            If ApplyIndex = 0 Then ApplyIndex = 17

            If CancelIndex = 0 Then CancelIndex = 25
            If DefaultSetting34 = 0 Then DefaultSetting34 = 52
            If DefaultSetting35 = 0 Then DefaultSetting35 = 53
            If DefaultSetting36 = 0 Then DefaultSetting36 = 54

            If DefaultSetting37 = 0 Then DefaultSetting37 = 55
            If DefaultSetting38 = 0 Then DefaultSetting38 = 76
            If DefaultSetting39 = 0 Then DefaultSetting39 = 77
            If DefaultSetting40 = 0 Then DefaultSetting40 = 78

            If DefaultSetting41 = 0 Then DefaultSetting41 = 79
            If DefaultSetting42 = 0 Then DefaultSetting42 = 86
            If DefaultSetting43 = 0 Then DefaultSetting43 = 87

        End Sub

    End Structure
    Partial Public Structure PanelState
        ''' <summary>
        ''' As a structure, calls on a copy, for example one returned by a property, change only
        ''' that copy.
        ''' </summary>
        Public CurrentIndex As Integer
        Public HasHidden As Boolean
        Public CurrentLevel As Integer
        Public SavedLevel As Integer
        Public StoredLevel As Integer
        Public Indent As Integer
        Public ControlType As PASS_15.Enums._PanelControlType
        Public SavedControlType As PASS_15.Enums._PanelControlType
        Public StoredControlType As PASS_15.Enums._PanelControlType
        Public Items As PanelItem()
        Public Margin As Integer
        Public Anchor As Integer
        Public SavedStart As Integer
        Public SavedIndent As Integer
        Public DefaultWidth As Integer

        Public Sub Add(length As Integer, stepValue As Integer, start As Integer, selected As Boolean)

            ' The index is raised before the resize, so with a fresh state the first item goes to
            ' slot 1 and Items(0) stays at its default values.
            CurrentIndex = (CurrentIndex + 1)
            ' ReDim Preserve copies the whole array on every call, so Items grows by exactly one
            ' per Add.
            ReDim Preserve Items(CurrentIndex)
            With Items(CurrentIndex)
                .Length = length
                .Step = stepValue
                .Start = start
                .IsSelected = selected
            End With
            ' HasHidden is only ever set here, never cleared, so it stays True once any selected
            ' item has been added.
            If selected = True Then HasHidden = True
            CurrentLevel = 0
            ' SavedLevel is reset but SavedControlType is not, so a later PopState restores level
            ' 0 with the control type saved before this item.
            SavedLevel = 0
            Indent = 0
            Anchor = length
            FirstControlPending = False
            Activate()
            ' A length of 0 leaves Margin at its previous value, because SetStart ignores zero.
            SetStart(length)
            SetTextOffset(stepValue)
            ControlType = PASS_15.Enums._PanelControlType.NoSet
            ' SetMargins runs last, so the margin fields always reflect this item's start, and 0
            ' when an overload omits it.
            SetMargins(start)

        End Sub

        Public Sub Add(length As Integer, stepValue As Integer, start As Integer)

            Add(length, stepValue, start, False)

        End Sub

        Public Sub Add(length As Integer, stepValue As Integer, selected As Boolean)

            Add(length, stepValue, 0, selected)

        End Sub

        Public Sub Add(length As Integer, stepValue As Integer)

            Add(length, stepValue, 0, False)

        End Sub

        Public Sub SetRange(offset As Integer, start As Integer, textOffset As Integer)

            SetControlOffset(offset)
            SetStart(start)
            SetTextOffset(textOffset)

        End Sub

        Public Sub SetBounds(start As Integer, textOffset As Integer)

            SetStart(start)
            SetTextOffset(textOffset)

        End Sub

        Public Sub SetStart(value As Integer)

            ' Zero means "keep the current margin", so Margin can never be reset to 0 through this
            ' method.
            Margin = If(value <> 0, value, Margin)

        End Sub

        Public Sub SetMargins(level As Integer)

            ' Negating the absolute value folds positive and negative levels together, so 2 and -2
            ' give the same margins. Math.Abs throws OverflowException for Integer.MinValue.
            level = -Math.Abs(level)

            ' Example: start 3 becomes -3, giving PlotOffset -4, Bottom -5 and Direction -1.
            Select Case level
                Case -1, 0
                    PlotOffset = level
                    Bottom = level
                    Direction = 0
                Case -3, -2
                    PlotOffset = level - 1
                    Bottom = level - 2
                    Direction = -1
                Case -4
                    PlotOffset = level - 2
                    Bottom = level - 2
                    Direction = -2
                Case -5
                    PlotOffset = level - 2
                    Bottom = level - 2
                    Direction = -3
                Case -7, -6
                    PlotOffset = level - 3
                    Bottom = level - 3
                    Direction = -4
                ' Every level of -8 or below lands here, so deeper levels all step down by 4.
                Case Else
                    PlotOffset = level - 4
                    Bottom = level - 4
                    Direction = -5
            End Select

            Pivot = level
            Center = level
            Left = level
            LabelOffset = level
            Extent = level

        End Sub

        Public IsActive As Boolean
        Public FirstControlPending As Boolean
        Public PlotOffset As Integer
        Public Bottom As Integer
        Public Pivot As Integer
        Public Center As Integer
        Public Left As Integer
        Public LabelOffset As Integer
        Public Extent As Integer
        Public Direction As Integer
        Public IsOpen As Boolean

        Public Sub Activate()

            IsActive = True

        End Sub

        Public Sub Deactivate()

            IsActive = False
            FirstControlPending = False

        End Sub

        ''' <summary>
        ''' There is one save slot, so a second PushState before PopState overwrites the first saved
        ''' state.
        ''' </summary>
        Public Sub PushState()

            SavedLevel = CurrentLevel
            SavedControlType = ControlType

        End Sub

        Public Sub PopState()

            CurrentLevel = SavedLevel
            ControlType = SavedControlType

        End Sub

        ''' <summary>
        ''' This slot is separate from PushState's, and it also saves Margin and Indent, so both can
        ''' be in use at the same time.
        ''' </summary>
        Public Sub StoreState()

            StoredLevel = CurrentLevel

            StoredControlType = ControlType

            SaveStart()

        End Sub

        Public Sub RestoreStored()

            CurrentLevel = StoredLevel

            ControlType = StoredControlType

            RestoreStart()

        End Sub

        Public Sub SaveStart()

            SavedStart = Margin

            SavedIndent = Indent

        End Sub

        Public Sub RestoreStart()

            Margin = SavedStart

            Indent = SavedIndent

        End Sub

        Public RowCount As Integer
        Public Rows As IndexBuffer()
        Public Sub AddRow(ParamArray indices As Integer())

            RowCount = (RowCount + 1)
            ' Rows uses the same scheme as Items: slot 0 is left empty and RowCount is the upper
            ' bound.
            ReDim Preserve Rows(RowCount)
            ' The array reference is stored, not a copy, so later changes the caller makes to
            ' indices show up in this row.
            Rows(RowCount).Indices = indices

        End Sub

    End Structure
End Module
