' Helper routines for a charting UI. Some place forms relative to a parent form or the screen, and
' some toggle a collapsible panel and remember its state. Others reorder, fill and reselect
' ListBox and CheckedListBox items. The rest collapse numeric or axis values into sorted unique
' groups, match records against group tables, and convert date strings in many layouts to Julian
' day numbers and back. Data is passed through 1-based arrays whose slot 0 is left unused. Shared
' state is read from and written to ReportSettings, and display text is fetched from StringTable2
' by numeric key.
Imports Microsoft.VisualBasic.CompilerServices
Imports BRAVATRO.Enums


Namespace Charting
Partial Module AppHelpers
#Region "Form Utility"


    ''' <summary>
    ''' Win32 ShowWindow imported from user32: it applies the show command nCmdShow to the window
    ''' handle, and its result is nonzero when the window was visible before the call.
    ''' </summary>
    Public Declare Function ShowWindow Lib "user32" Alias "ShowWindow" (ByVal hWnd As Integer, ByVal nCmdShow As Integer) As Integer


    ''' <summary>
    ''' Moves childForm only when it is in the Normal state, a Minimized child is restored instead,
    ''' and a Maximized child is left untouched.
    ''' </summary>
    Public Sub PositionForm(ByVal position As FormPosition, ByRef parentForm As Form, ByRef childForm As Form)
        With childForm
            If .WindowState = FormWindowState.Normal Then
                Select Case position
                    Case FormPosition.AlignToParent
                        .Left = parentForm.Left
                        .Top = parentForm.Top
                    Case FormPosition.CenterOnParent
                        ' Centers the child on the parent. For example, a parent at Left 100 that
                        ' is 400 wide and a child 600 wide gives Left = (400 - 600) / 2 + 100 = 0,
                        ' which the check below raises to 100.
                        .Top = CInt(((parentForm.Height - .Height) / 2) + parentForm.Top)
                        .Left = CInt(((parentForm.Width - .Width) / 2) + parentForm.Left)
                        ' Clamps the centered position so the child's top-left corner never sits
                        ' above or left of the parent's, which happens when the child is larger
                        ' than the parent.
                        If .Top < parentForm.Top Then
                            .Top = parentForm.Top
                        End If
                        If .Left < parentForm.Left Then
                            .Left = parentForm.Left
                        End If

                    Case FormPosition.CenterOnScreen
                        .Top = CInt((Screen.PrimaryScreen.Bounds.Height - .Height) / 2)
                        .Left = CInt((Screen.PrimaryScreen.Bounds.Width - .Width) / 2)
                    Case FormPosition.CascadeFromParent
                        ' Offsets the child 40 pixels down and right of the parent, scaled for the
                        ' display DPI, so stacked windows stay visible.
                        .Top = parentForm.Top + DpiScaler.ScaleByDpi(40)
                        .Left = parentForm.Left + DpiScaler.ScaleByDpi(40)
                End Select
            ' A minimized child is restored and not repositioned, so a later call is needed to
            ' place it.
            ElseIf .WindowState = FormWindowState.Minimized Then
                RestoreForm(childForm)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Switches the panel between expanded and collapsed. It sets ReportSettings.PanelState to 1 or
    ''' 0, picks the matching button icon and header height, shows or hides the splitter's Panel1,
    ''' and persists the state.
    ''' </summary>
    Friend Sub SetPanelCollapsed(ByVal expanded As Boolean, ByRef toggleButton As Button _
    , ByRef headerPanel As Panel, ByRef contentPanel As Panel, ByRef splitter As SplitContainer)
        If expanded Then
            ReportSettings.PanelState = 1
            toggleButton.Image = DpiScaler.ResizeImage(ImageResources.Panel_Collapse_Light, 1, True)
            headerPanel.Height = DpiScaler.ScaleHeight(32)
            ' The content height follows the header height: 6 scaled pixels less when expanded, 5
            ' more when collapsed.
            contentPanel.Height = headerPanel.Height - DpiScaler.ScaleHeight(6)
            splitter.Panel1Collapsed = False
        Else
            ReportSettings.PanelState = 0
            toggleButton.Image = DpiScaler.ResizeImage(ImageResources.Panel_Expand_Light, 1, True)
            headerPanel.Height = DpiScaler.ScaleHeight(27)
            contentPanel.Height = headerPanel.Height + DpiScaler.ScaleHeight(5)
            splitter.Panel1Collapsed = True
        End If
        ' Saves PanelState as text through DpiScaler.WriteSetting, under a section and key taken
        ' from StringTable2, so the setting survives between sessions.
        DpiScaler.WriteSetting(DpiScaler.ConfigScope.Default2, StringTable2.GetText(46964), StringTable2.GetText(505624), CStr(ReportSettings.PanelState), True)
    End Sub
    ''' <summary>
    ''' Restyles the toggle button on hover. A highlighted button gets the lighter blue text and the
    ''' light icon, otherwise it gets the darker blue and the dark icon. The icon shape comes from
    ''' the current ReportSettings.PanelState, so SetPanelCollapsed must run first for the icon to
    ''' match the panel.
    ''' </summary>
    Friend Sub SetCollapseButtonStyle(ByVal highlighted As Boolean, ByRef toggleButton As Button)
        With toggleButton
            If highlighted Then
                .ForeColor = Color.FromArgb(82, 129, 188)
                ' PanelState is tested as a Boolean, so any nonzero value selects the collapse
                ' icon.
                If ReportSettings.PanelState Then
                    .Image = DpiScaler.ResizeImage(ImageResources.Panel_Collapse_Light, 1, True)
                Else
                    .Image = DpiScaler.ResizeImage(ImageResources.Panel_Expand_Light, 1, True)
                End If
            Else
                .ForeColor = Color.FromArgb(48, 82, 124)
                If ReportSettings.PanelState Then
                    .Image = DpiScaler.ResizeImage(ImageResources.Panel_Collapse_Dark, 1, True)
                Else
                    .Image = DpiScaler.ResizeImage(ImageResources.Panel_Expand_Dark, 1, True)
                End If
            End If
        End With

    End Sub

#End Region

#Region "Value Utility"
    ''' <summary>
    ''' Copies values(1..count) without entries equal to -1.7E+308, orders them with
    ''' RankUtilities.SortIndices2, and keeps one copy of each run of equal values. For example {4,
    ''' -1.7E+308, 2, 4} gives uniqueValues {2, 4} and uniqueCount 2.
    ''' </summary>
    Public Sub RankUniqueValues(ByRef count As Integer _
       , ByRef values() As Double, ByRef uniqueCount As Integer, ByRef uniqueValues() As Double)
        'Methods:Sort data and save only unique data values
        Dim idx As Integer, pos As Integer, lastValue As Double, validCount As Integer
        Dim validValues() As Double, value As Double, order() As Integer
        ' With no input, uniqueCount is 0 and uniqueValues is not touched, so callers must check
        ' the count before reading the array.
        If count < 1 Then
            uniqueCount = 0
            Return
        End If
        ' Sized to count so every value fits, with slot 0 unused to keep the 1-based layout.
        ReDim validValues(count)
        validCount = 0
        For idx = 1 To count
            ' Entries equal to -1.7E+308 are excluded from the result.
            If values(idx) <> -1.7E+308 Then
                validCount = validCount + 1
                validValues(validCount) = values(idx)
            End If
        Next idx
        If validCount = 0 Then
            uniqueCount = 0
            Return
        End If
        ' order(k) receives the position in validValues of the k-th value in sorted order, and the
        ' loop below reads values through it.
        RankUtilities.SortIndices2(validCount, validValues, order)
        ReDim uniqueValues(validCount)
        pos = order(1)
        lastValue = validValues(pos)
        uniqueCount = 1
        uniqueValues(uniqueCount) = validValues(pos)
        ' A value is added only when it differs from the previous one in sort order, so duplicates
        ' merge only if SortIndices2 puts equal values next to each other.
        For idx = 2 To validCount
            pos = order(idx)
            value = validValues(pos)
            If value <> lastValue Then
                uniqueCount = uniqueCount + 1
                lastValue = value
                uniqueValues(uniqueCount) = value
            End If
        Next idx
        ' Trims the array to uniqueCount + 1 slots, so its upper bound equals the number of unique
        ' values.
        If uniqueCount > 0 Then
            ReDim Preserve uniqueValues(uniqueCount)
        End If
        Erase validValues
    End Sub

    ''' <summary>
    ''' Collects the X (axis 1), Y (axis 2) or Z (any other axis) values of points(1..count), orders
    ''' them by a key built according to kind, and stores each distinct value in
    ''' groupValues(1..groupCount). When mode is -1 it also overwrites each point's axis value with
    ''' its group number. For example, X values 5, 3, 5 give groups {3, 5} and, with mode -1, X
    ''' values become 2, 1, 2.
    ''' </summary>
    Public Sub BuildValueGroups(ByRef axis As Integer, ByRef mode As Integer _
       , ByRef kind As Integer, ByRef count As Integer, ByRef points() As ChartStructures.PlotArrayType, ByRef groupCount As Integer, ByRef groupValues() As Object)
        'Methods:copies the X, Y or Z values, sorts them, removes duplicates
        Dim value As Object, idx As Integer, order() As Integer, capacity As Integer, keys() As Object
        Dim lastValue As Object
        If count < 1 Then
            groupCount = 0
            Return
        End If
        ReDim order(count)
        ' Kinds 0 and 1 build the sort key from the axis value passed through a Strings function
        ' whose name is read from StringTable2. Kind 2 first turns date text into OLE Automation
        ' date numbers so dates sort chronologically.
        Select Case kind
        Case 0, 1
            ReDim keys(count)
            Select Case axis
            Case 1
                For idx = 1 To count
                    keys(idx) = points(idx).X
                    ' The key is first set to the raw value and then replaced by the result of the
                    ' late-bound Strings call on it.
                    keys(idx) = NewLateBinding.LateGet(Nothing, GetType(Strings), StringTable2.GetText(291663), New Object() {keys(idx)}, Nothing, Nothing, Nothing)
                Next idx
            Case 2
                For idx = 1 To count
                    keys(idx) = points(idx).Y
                    keys(idx) = NewLateBinding.LateGet(Nothing, GetType(Strings), StringTable2.GetText(291663), New Object() {keys(idx)}, Nothing, Nothing, Nothing)
                Next idx
            Case Else
                For idx = 1 To count
                    keys(idx) = points(idx).Z
                    keys(idx) = NewLateBinding.LateGet(Nothing, GetType(Strings), StringTable2.GetText(291663), New Object() {keys(idx)}, Nothing, Nothing, Nothing)
                Next idx
            End Select
            Call RankUtilities.OrderObjectValues(1, count, keys, order, CType(kind, ValueModule.DataKind))
        Case 2
            ReDim keys(count)
            Select Case axis
            Case 1
                For idx = 1 To count
                    ' Only values that ExportHelpers.IsDateText accepts are converted with CDate.
                    ' Other values fall back to the same late-bound key as kinds 0 and 1.
                    If ExportHelpers.IsDateText(points(idx).X) Then
                        keys(idx) = CDate(points(idx).X).ToOADate
                    Else
                        keys(idx) = points(idx).X
                        keys(idx) = NewLateBinding.LateGet(Nothing, GetType(Strings), StringTable2.GetText(291663), New Object() {keys(idx)}, Nothing, Nothing, Nothing)
                    End If
                Next idx
            Case 2
                For idx = 1 To count
                    If ExportHelpers.IsDateText(points(idx).Y) Then
                        keys(idx) = CDate(points(idx).Y).ToOADate
                    Else
                        keys(idx) = points(idx).Y
                        keys(idx) = NewLateBinding.LateGet(Nothing, GetType(Strings), StringTable2.GetText(291663), New Object() {keys(idx)}, Nothing, Nothing, Nothing)
                    End If
                Next idx
            Case Else
                For idx = 1 To count
                    If ExportHelpers.IsDateText(points(idx).Z) Then
                        keys(idx) = CDate(points(idx).Z).ToOADate
                    Else
                        keys(idx) = points(idx).Z
                        keys(idx) = NewLateBinding.LateGet(Nothing, GetType(Strings), StringTable2.GetText(291663), New Object() {keys(idx)}, Nothing, Nothing, Nothing)
                    End If
                Next idx
            End Select
            Call RankUtilities.OrderObjectValues(1, count, keys, order, CType(kind, ValueModule.DataKind))
        ' Any other kind returns at once, leaving groupCount and groupValues as they were on
        ' entry.
        Case Else
            Return
        End Select
        ' The walk below compares the raw axis values, not the keys. A new group starts whenever
        ' AreVariantsEqual with DataKind.Text2 reports a difference from the previous value in
        ' sorted order.
        lastValue = ""
        groupCount = 0
        capacity = 0
        For idx = 1 To count
            Select Case axis
            Case 1
                value = points(order(idx)).X
            Case 2
                value = points(order(idx)).Y
            Case Else
                value = points(order(idx)).Z
            End Select
            If Not StatisticsFunctions.AreVariantsEqual(ValueModule.DataKind.Text2, value, lastValue) Then
                groupCount = groupCount + 1
                ' groupValues grows 10 slots at a time so ReDim Preserve is not run for every new
                ' group.
                If groupCount > capacity Then
                    capacity = capacity + 10
                    ReDim Preserve groupValues(capacity)
                End If
                lastValue = value
                groupValues(groupCount) = lastValue
            End If
            'Replace values with their group numbers when requested
            If mode = -1 Then 'Repoint the value
                Select Case axis
                Case 1
                    points(order(idx)).X = groupCount
                Case 2
                    points(order(idx)).Y = groupCount
                Case Else
                    points(order(idx)).Z = groupCount
                End Select
            End If
        Next idx
        ' Trims groupValues to groupCount + 1 slots once all groups are known.
        If groupCount > 0 Then
            ReDim Preserve groupValues(groupCount)
        End If
    End Sub

    ''' <summary>
    ''' Works like RankUniqueValues and also sums the weights that belong to each unique value. For
    ''' example values {3, 1, 3} with weights {2, 5, 4} give uniqueValues {1, 3}, totals {5, 6} and
    ''' totalWeight 11.
    ''' </summary>
    Public Sub SumByUniqueValue(ByRef count As Integer, ByRef values() As Double _
        , ByRef weights() As Double, ByRef uniqueCount As Integer, ByRef uniqueValues() As Double, ByRef totals() As Double _
         , ByRef totalWeight As Double)
        Dim validWeights() As Double, idx As Integer, pos As Integer _
        , lastValue As Double, validCount As Integer, order() As Integer, validValues() As Double
        'Methods:Sort data, save only unique data values and sum their weights
        If count < 1 Then
            uniqueCount = 0
            Return
        End If
        ReDim validValues(count), validWeights(count)
        validCount = 0
        ' totalWeight adds the weight of every value not equal to -1.7E+308, including repeated
        ' ones. When count is below 1 it is not reset.
        totalWeight = 0
        For idx = 1 To count
            If values(idx) <> -1.7E+308 Then
                validCount = validCount + 1
                validValues(validCount) = values(idx)
                validWeights(validCount) = weights(idx)
                totalWeight = totalWeight + weights(idx)
            End If
        Next idx
        If validCount = 0 Then
            uniqueCount = 0
            Return
        End If
        RankUtilities.SortIndices2(validCount, validValues, order)
        ReDim uniqueValues(validCount), totals(validCount)
        pos = order(1)
        lastValue = validValues(pos)
        uniqueCount = 1
        uniqueValues(uniqueCount) = validValues(pos)
        totals(uniqueCount) = validWeights(pos)
        ' Equal neighbours in sorted order add their weight to the current total, and a new value
        ' starts a new total with its own weight.
        For idx = 2 To validCount
            pos = order(idx)
            If validValues(pos) <> lastValue Then
                uniqueCount = uniqueCount + 1
                lastValue = validValues(pos)
                uniqueValues(uniqueCount) = validValues(pos)
                totals(uniqueCount) = validWeights(pos)
            Else
                totals(uniqueCount) = totals(uniqueCount) + validWeights(pos)
            End If
        Next idx
        If uniqueCount > 0 Then
            ReDim Preserve uniqueValues(uniqueCount)
            ReDim Preserve totals(uniqueCount)
        End If
        Erase validValues, validWeights
    End Sub
#End Region

#Region "System.Windows.Forms.ListBox Utility"
    ''' <summary>
    ''' Moves the item at index one step down (direction 0), one step up (1), to the top (2) or to
    ''' the bottom (3), then selects it. Any other direction leaves the target at 0, which moves the
    ''' item to the top. An index of -1 does nothing.
    ''' </summary>
    Public Function MoveListItem(ByRef list As ListBox, ByVal index As Integer, ByVal direction As Integer) As Object
        Dim newIndex As Integer
        If index <> -1 Then
            Select Case direction
                Case 0
                    newIndex = index + 1
                Case 1
                    newIndex = index - 1
                Case 2 'TOP
                    newIndex = 0
                Case 3 'BOTTOM
                    newIndex = list.Items.Count - 1
            End Select
            ' A target one past the end or below zero leaves the list unchanged, so moving the
            ' last item down or the first item up is a no-op.
            If list.Items.Count = newIndex Or newIndex < 0 Then
                Exit Function
            End If
            Dim item As String
            ' The item is removed by value, so when the list holds duplicate text the first equal
            ' entry is removed, then the saved text is inserted at the new index.
            item = CStr(list.Items(index)) 'Save it
            list.Items.Remove(item) 'Remove it
            list.Items.Insert(newIndex, item)
            list.SelectedIndex = newIndex
        End If
    End Function

    ''' <summary>
    ''' Moves every selected item down (mode 0), up (1), to the top (2) or to the bottom (3), and
    ''' keeps them selected afterwards. Items are handled by their text, so equal strings in the
    ''' list are treated as one.
    ''' </summary>
    Public Sub MoveSelectedItems(ByRef list As ListBox, ByVal mode As Integer)
        Dim itemIndex As Integer, count As Integer, newIndex As Integer, items() As String, item As String
        Dim back As Integer, idx As Integer
        With list
            If .SelectedItems.Count > 0 Then
                ' The selected texts are copied into items(1..count) first, because clearing and
                ' changing the list below would change SelectedItems while it was being read.
                ReDim items(.SelectedItems.Count)
                For Each item In .SelectedItems
                    count = count + 1
                    items(count) = item
                Next item
                ' The selection is cleared so that Remove and Insert do not disturb it. Each item
                ' is selected again once it has been handled.
                .SelectedItems.Clear()
                Select Case mode
                    Case 0
                        ' Moving down starts from the last selected item, so adjacent selected
                        ' items keep their order. For example, items at 2 and 3 go to 4 and 3 in
                        ' turn instead of swapping with each other.
                        For back = count To 1 Step -1
                            itemIndex = .Items.IndexOf(items(back))
                            newIndex = itemIndex + 1
                            If Not (.Items.Count = newIndex Or newIndex < 0) Then
                                .Items.Remove(items(back))
                                .Items.Insert(newIndex, items(back))
                            End If
                            .SelectedItems.Add(items(back))
                        Next back
                    Case Else
                        For idx = 1 To count
                            itemIndex = .Items.IndexOf(items(idx))
                            Select Case mode
                                Case 1
                                    newIndex = itemIndex - 1
                                Case 2
                                    ' For the top, the k-th selected item goes to index k - 1,
                                    ' which stacks the selection at the top in the order it was
                                    ' read.
                                    newIndex = idx - 1
                                Case 3
                                    ' For the bottom, each item goes to the last index in turn, so
                                    ' the selection ends at the bottom in the order it was read.
                                    newIndex = .Items.Count - 1
                            End Select
                            If Not (.Items.Count = newIndex Or newIndex < 0) Then
                                .Items.Remove(items(idx))
                                .Items.Insert(newIndex, items(idx))
                            End If
                            ' An item that could not move, because it is already at the edge, is
                            ' still selected again.
                            .SelectedItems.Add(items(idx))
                        Next idx
                End Select
            End If
        End With

    End Sub
#End Region

#Region "Date Utility"
    ''' <summary>
    ''' Converts text to a Julian day number according to format, and returns 0 when the text cannot
    ''' be read. Formats that read two-digit years use 19yy when the year is at or above
    ''' ReportSettings.TwoDigitYearCutoff and 20yy below it.
    ''' </summary>
    Public Function ParseDateString(ByRef text As String, ByRef format As Integer) As Double
        Dim julianDay As Double, dayPart As Double, serial As Double
        Dim digits As Integer
        Dim monthPart As Double
        Dim wholeDays As Integer
        Dim yearPart As Double
        Dim dateValue As Date
        Select Case format
            Case 0
                ' Format 0 takes any date text or an OLE Automation serial. Adding 2415019 turns
                ' the serial into a Julian day, for example 1 January 2000 has serial 36526, which
                ' gives 2451545.
                If ExportHelpers.IsDateText(text) Then
                    dateValue = CDate(text)
                    wholeDays = CInt(dateValue.ToOADate)
                    julianDay = wholeDays + 2415019
                ElseIf IsNumeric(text) Then
                    MathHelper.ReadNumberAndStatus(text, serial, digits)
                    ' Numeric text counts as a serial only when it is above 0 and below 1234325,
                    ' and anything else gives 0.
                    If serial < 1234325 And serial > 0 Then
                        dateValue = DateTime.FromOADate(serial)
                        wholeDays = CInt(dateValue.ToOADate)
                        julianDay = wholeDays + 2415019
                    Else
                        julianDay = 0
                    End If
                Else
                    julianDay = 0
                End If
            ' Format 1 reads a two-digit year and format 2 a full year, and both return 1 January
            ' of that year.
            Case 1
                yearPart = MathHelper.ParseIntegerPart(text)
                If yearPart >= ReportSettings.TwoDigitYearCutoff Then
                    julianDay = GregorianToJulianDay(1, 1, 1900 + yearPart)
                Else
                    julianDay = GregorianToJulianDay(1, 1, 2000 + yearPart)
                End If
            Case 2
                yearPart = MathHelper.ParseIntegerPart(text)
                julianDay = GregorianToJulianDay(1, 1, yearPart)
            Case 3
                ' Format 3 reads month-day-year with a two-digit year: "12599" has 5 characters
                ' and gives month 1, day 25, year 99, while "122599" has 6 characters and gives
                ' 12/25/99. Other lengths give zeros, which GregorianToJulianDay turns into 0.
                Select Case Len(text)
                    Case 5
                        yearPart = MathHelper.ParseIntegerPart(Mid(text, 4, 2))
                        monthPart = MathHelper.ParseIntegerPart(Mid(text, 1, 1))
                        dayPart = MathHelper.ParseIntegerPart(Mid(text, 2, 2))
                    Case 6
                        yearPart = MathHelper.ParseIntegerPart(Mid(text, 5, 2))
                        monthPart = MathHelper.ParseIntegerPart(Mid(text, 1, 2))
                        dayPart = MathHelper.ParseIntegerPart(Mid(text, 3, 2))
                    Case Else
                        yearPart = 0
                        dayPart = 0
                        monthPart = 0
                End Select
                If yearPart >= ReportSettings.TwoDigitYearCutoff Then
                    julianDay = GregorianToJulianDay(monthPart, dayPart, 1900 + yearPart)
                Else
                    julianDay = GregorianToJulianDay(monthPart, dayPart, 2000 + yearPart)
                End If
            Case 4
                Select Case Len(text)
                    Case 7
                        yearPart = MathHelper.ParseIntegerPart(Mid(text, 4, 4))
                        monthPart = MathHelper.ParseIntegerPart(Mid(text, 1, 1))
                        dayPart = MathHelper.ParseIntegerPart(Mid(text, 2, 2))
                    Case 8
                        yearPart = MathHelper.ParseIntegerPart(Mid(text, 5, 4))
                        monthPart = MathHelper.ParseIntegerPart(Mid(text, 1, 2))
                        dayPart = MathHelper.ParseIntegerPart(Mid(text, 3, 2))
                    Case Else
                        yearPart = 0
                End Select
                ' Format 4 is month-day-year with a four-digit year, in 7 or 8 characters. For any
                ' other length the year is 0, so the result is 0.
                julianDay = GregorianToJulianDay(monthPart, dayPart, yearPart)
            Case 5
                Select Case Len(text)
                    Case 5
                        yearPart = MathHelper.ParseIntegerPart(Mid(text, 4, 2))
                        monthPart = MathHelper.ParseIntegerPart(Mid(text, 2, 2))
                        dayPart = MathHelper.ParseIntegerPart(Mid(text, 1, 1))
                    Case 6
                        yearPart = MathHelper.ParseIntegerPart(Mid(text, 5, 2))
                        monthPart = MathHelper.ParseIntegerPart(Mid(text, 3, 2))
                        dayPart = MathHelper.ParseIntegerPart(Mid(text, 1, 2))
                    Case Else
                        yearPart = 0
                        dayPart = 0
                        monthPart = 0
                End Select
                If yearPart >= ReportSettings.TwoDigitYearCutoff Then
                    julianDay = GregorianToJulianDay(monthPart, dayPart, 1900 + yearPart)
                Else
                    julianDay = GregorianToJulianDay(monthPart, dayPart, 2000 + yearPart)
                End If
            Case 6
                Select Case Len(text)
                    Case 7
                        yearPart = MathHelper.ParseIntegerPart(Mid(text, 4, 4))
                        monthPart = MathHelper.ParseIntegerPart(Mid(text, 2, 2))
                        dayPart = MathHelper.ParseIntegerPart(Mid(text, 1, 1))
                    Case 8
                        yearPart = MathHelper.ParseIntegerPart(Mid(text, 5, 4))
                        monthPart = MathHelper.ParseIntegerPart(Mid(text, 3, 2))
                        dayPart = MathHelper.ParseIntegerPart(Mid(text, 1, 2))
                    Case Else
                        yearPart = 0
                        dayPart = 0
                        monthPart = 0
                End Select
                julianDay = GregorianToJulianDay(monthPart, dayPart, yearPart)
            ' Format 7 takes the year from the first two characters and the month from the last
            ' two, and uses day 1. Formats 5 and 6 are day-month-year versions of formats 3 and 4,
            ' and formats 8 and 9 are yymmdd and yyyymmdd.
            Case 7
                yearPart = MathHelper.ParseIntegerPart(Left(text, 2))
                monthPart = MathHelper.ParseIntegerPart(Right(text, 2))
                If yearPart >= ReportSettings.TwoDigitYearCutoff Then
                    julianDay = GregorianToJulianDay(monthPart, 1, 1900 + yearPart)
                Else
                    julianDay = GregorianToJulianDay(monthPart, 1, 2000 + yearPart)
                End If
            Case 8
                yearPart = MathHelper.ParseIntegerPart(Mid(text, 1, 2))
                monthPart = MathHelper.ParseIntegerPart(Mid(text, 3, 2))
                dayPart = MathHelper.ParseIntegerPart(Mid(text, 5, 2))
                If yearPart >= ReportSettings.TwoDigitYearCutoff Then
                    julianDay = GregorianToJulianDay(monthPart, dayPart, 1900 + yearPart)
                Else
                    julianDay = GregorianToJulianDay(monthPart, dayPart, 2000 + yearPart)
                End If
            Case 9
                yearPart = MathHelper.ParseIntegerPart(Mid(text, 1, 4))
                monthPart = MathHelper.ParseIntegerPart(Mid(text, 5, 2))
                dayPart = MathHelper.ParseIntegerPart(Mid(text, 7, 2))
                julianDay = GregorianToJulianDay(monthPart, dayPart, yearPart)
            ' Formats 10 and 11 take the whole-number part of the text as the Julian day itself.
            Case 10
                julianDay = MathHelper.ParseIntegerPart(text)
            Case 11
                julianDay = MathHelper.ParseIntegerPart(text)
            ' Format 12, like any other unlisted format, reads a four-digit year on the left and a
            ' two-digit month on the right, and uses day 1.
            Case 12
                yearPart = MathHelper.ParseIntegerPart(Left(text, 4))
                monthPart = MathHelper.ParseIntegerPart(Right(text, 2))
                julianDay = GregorianToJulianDay(monthPart, 1, yearPart)
            Case Else
                yearPart = MathHelper.ParseIntegerPart(Left(text, 4))
                monthPart = MathHelper.ParseIntegerPart(Right(text, 2))
                julianDay = GregorianToJulianDay(monthPart, 1, yearPart)
        End Select
        Return julianDay
    End Function

    ''' <summary>
    ''' Returns the Julian day number of a Gregorian date, or 0 when the year is below 1, the month
    ''' is outside 1 to 12, or the day is outside 1 to 31. Days past the end of a month are not
    ''' rejected. In arithmetic a VB True comparison counts as -1, which the month tests rely on.
    ''' </summary>
    Public Function GregorianToJulianDay(ByRef month As Double, ByRef day As Double, ByRef year As Double) As Double
        Dim dayCount As Double, shiftedMonth As Double, temp As Double, century As Double, result As Double
        If year >= 1 And month >= 1 And month <= 12 And day <= 31 And day >= 1 Then
            ' Approximate day count built from the mean year and month lengths. It can be off by a
            ' few days, and the weekday snap below corrects it.
            dayCount = Int(365.2422 * year + 30.44 * (month - 1) + day + 1)
            ' Zeller-style shift: January and February count as months 11 and 12 of the previous
            ' year, because (month < 3) adds 12 and subtracts one year.
            shiftedMonth = month - 2 - 12 * (month < 3)
            temp = year + (month < 3)
            century = Int(temp / 100)
            temp = temp - 100 * century
            ' Weekday of the date, from 1 for Sunday to 7 for Saturday. For 1 January 2000:
            ' shiftedMonth 11, year-in-century 99, century 19, so (152 + 4 - 38 + 77) Mod 7 + 1 =
            ' 7, a Saturday.
            Dim dayOfWeek As Double = Int(2.61 * shiftedMonth - 0.2) + day + temp + Int(temp / 4)
            dayOfWeek = (dayOfWeek + Int(century / 4) - century - century + 77) Mod 7 + 1
            ' Snaps the approximate count to the day with the correct weekday. For 1 January 2000
            ' the approximate count is 730486, whose remainder mod 7 is 1, so 730485 + 7 - 7 +
            ' 1721060 = 2451545.
            temp = dayCount - 7 * Int(dayCount / 7)
            result = dayCount - temp + dayOfWeek + 7 * (temp < dayOfWeek - 1) + 1721060
        Else
            result = 0
        End If
        Return result
    End Function

    ''' <summary>
    ''' Splits a Julian day into month, day and year by searching with GregorianToJulianDay. On
    ''' return julianDay holds the day number of the first of the month that was found, not the
    ''' value passed in.
    ''' </summary>
    Public Sub JulianDayToDate(ByRef julianDay As Double, ByRef month As Double, ByRef day As Double, ByRef year As Double)
        Dim target As Double = julianDay
        ' Starts from an estimated year and steps back until 1 January is not after the target.
        ' For 2451545 the estimate is Int(1999.96 + 1) = 2000, which already fits.
        year = Int((julianDay - 1721061) / 365.25 + 1)
        month = 1
        day = 1
        julianDay = GregorianToJulianDay(month, day, year)
        Do While julianDay > target
            year = year - 1
            julianDay = GregorianToJulianDay(month, day, year)
        Loop
        ' Dividing by 29 days per month gives a month at or above the true one, capped at 12, and
        ' the loop then steps back until the first of that month is not after the target.
        month = Int((target - julianDay) / 29 + 1)
        If month > 12 Then
            month = 12
        End If
        julianDay = GregorianToJulianDay(month, day, year)
        Do While julianDay > target
            month = month - 1
            julianDay = GregorianToJulianDay(month, day, year)
        Loop
        ' The day is the distance from the first of the month plus one, so the target 2451545
        ' gives 1/1/2000.
        day = target - julianDay + 1
    End Sub
#End Region

#Region "Group Utility"
    ''' <summary>
    ''' Turns value into a whole number within minValue to maxValue, and uses defaultValue for
    ''' empty, null or object values. Numeric text is truncated toward negative infinity first, so
    ''' "7.9" with a range of 1 to 10 gives 7 and "12" gives the default.
    ''' </summary>
    Public Function ToBoundedShort(ByRef value As Object, ByRef minValue As Integer, ByRef maxValue As Integer, ByRef defaultValue As Integer) As Integer
        Dim numericValue As Object
        Dim wholeValue As Double
        Dim result As Integer
        Select Case VarType(value)
            Case VariantType.Empty, VariantType.Null, VariantType.Object
                result = defaultValue
            Case VariantType.String
                If IsNumeric(value) Then
                    wholeValue = Int(MathHelper.ReadDouble(value))
                    If wholeValue < minValue Then
                        result = defaultValue
                    ElseIf wholeValue > maxValue Then
                        result = defaultValue
                    Else
                        result = CShort(wholeValue)
                    End If
                End If
            Case Else
                ' Values that are neither strings nor empty are compared with the range directly
                ' and converted with CShort without truncating first.
                If IsNumeric(value) Then numericValue = value
                If minValue <= numericValue And numericValue <= maxValue Then
                    result = CShort(numericValue)
                Else
                    result = defaultValue
                End If
        End Select
        Return result
    End Function

    ''' <summary>
    ''' Finds which entry of groups matches record on the columns whose columnFlags are positive,
    ''' adds a new group when none matches, and returns that group's index. It returns 0 without
    ''' changing groups when a flagged string value is not greater than a StringTable2 text, or a
    ''' flagged numeric value equals -1.7E+308.
    ''' </summary>
    Public Function ClassifyColumns(ByRef groupCount As Integer, ByRef columnCount As Integer, ByRef columnFlags() As Integer _
        , ByRef matchTarget As Integer, ByRef groups() As PlotData.GroupRecord, ByRef record As PlotData.GroupRecord) As Integer
        Dim candidate As PlotData.GroupRecord
        Dim col As Integer, grp As Integer
        Dim found As Integer = 0
        Dim matches As Integer
        InitGroupRecord(candidate)
        ' candidate is a copy of the flagged columns of record, with empty, null or object values
        ' stored as "".
        For col = 1 To columnCount
            If columnFlags(col) > 0 Then
                Select Case VarType(record.Values(col))
                    Case VariantType.Empty, VariantType.Null, VariantType.Object
                        candidate.Values(col) = ""
                    Case VariantType.String
                        If record.Values(col) > StringTable2.GetText(50052) Then
                            candidate.Values(col) = record.Values(col)
                        Else
                            Return found
                        End If
                    Case Else
                        candidate.Values(col) = record.Values(col)
                        If record.Values(col) = -1.7E+308 Then
                            Return found
                        End If
                End Select
            End If
        Next col
        ' The first record creates group 1 directly, and its flagged columns get code 1.
        If groupCount = 0 Then
            groupCount = 1
            For col = 1 To columnCount
                If columnFlags(col) > 0 Then
                    groups(groupCount).Values(col) = candidate.Values(col)
                    groups(groupCount).Codes(col) = 1
                End If
            Next col
            found = 1
        Else
            found = 0
            ' Columns are counted until the first mismatch, so a group matches only when matches
            ' reaches matchTarget. Callers should pass the number of flagged columns.
            For grp = 1 To groupCount
                matches = 0
                For col = 1 To columnCount
                    If columnFlags(col) > 0 Then
                        If VarType(record.Values(col)) = VariantType.String Then
                            ' String columns are compared after passing both sides through the
                            ' same late-bound Strings function used as a key in BuildValueGroups.
                            ' Other columns are compared with AreVariantsEqual.
                            If Not (NewLateBinding.LateGet(Nothing, GetType(Strings), StringTable2.GetText(291663), New Object() {candidate.Values(col)}, Nothing, Nothing, Nothing) = NewLateBinding.LateGet(Nothing, GetType(Strings), StringTable2.GetText(291663), New Object() {groups(grp).Values(col)}, Nothing, Nothing, Nothing)) Then
                                Exit For
                            End If
                            matches = matches + 1
                        Else
                            If Not StatisticsFunctions.AreVariantsEqual(ValueModule.DataKind.Text2, candidate.Values(col), groups(grp).Values(col)) Then
                                Exit For
                            End If
                            matches = matches + 1
                        End If
                    End If
                Next col
                If matches = matchTarget Then
                    found = grp
                    Exit For
                End If
            Next grp
            ' A new group is appended with Codes and Values sized to slots 0 to 5, so this path
            ' supports at most 5 flagged columns. Codes for it are left to AssignGroupCodes.
            If found = 0 Then
                groupCount = groupCount + 1
                found = groupCount
                ReDim Preserve groups(groupCount)
                ReDim Preserve groups(groupCount).Codes(5)
                ReDim Preserve groups(groupCount).Values(5)
                For col = 1 To columnCount
                    If columnFlags(col) > 0 Then
                        groups(found).Values(col) = candidate.Values(col)
                    End If
                Next col
            End If
        End If
        Return found
    End Function

    ''' <summary>
    ''' For each flagged column, numbers the distinct values across groups(1..groupCount) in
    ''' ascending order and stores the rank in Codes(col). For example, values "B", "A", "B" give
    ''' codes 2, 1, 2.
    ''' </summary>
    Public Sub AssignGroupCodes(ByRef groupCount As Integer, ByRef columnCount As Integer, ByRef columnFlags() As Integer _
        , ByRef matchTarget As Integer, ByRef groups() As PlotData.GroupRecord)
        Dim col As Integer, idx As Integer, code As Integer
        Dim lastText As String
        Dim order() As Integer
        Dim keys() As Object
        For col = 1 To columnCount
            If columnFlags(col) > 0 Then
                ReDim keys(groupCount)
                ReDim order(groupCount)
                For idx = 1 To groupCount
                    keys(idx) = groups(idx).Values(col)
                Next idx
                ' Orders the groups by their value in this column. order(k) is the group with the
                ' k-th smallest value.
                RankUtilities.OrderObjectValues(0, groupCount, keys, order, ValueModule.DataKind.Ascending2)
                lastText = ""
                code = 0
                ' The code goes up by one each time the text changes, so equal values share a
                ' code. Because lastText starts as "", empty values that sort first get code 0.
                For idx = 1 To groupCount
                    If CStr(keys(order(idx))) <> lastText Then
                        lastText = CStr(keys(order(idx)))
                        code = code + 1
                    End If
                    groups(order(idx)).Codes(col) = code
                Next idx
                Array.Clear(keys, 0, keys.Length)
                Array.Clear(order, 0, order.Length)
            End If
        Next col
    End Sub
#End Region

#Region "System.Windows.Forms.CheckedListBox Utility"
    ''' <summary>
    ''' Splits the header text stored for column by a separator read from StringTable2 into
    ''' items(1..count), lists them, and sets ColumnWidth to the widest item plus 25 DPI-scaled
    ''' pixels for the check box.
    ''' </summary>
    Public Sub FillCheckedListBox(ByRef list As CheckedListBox, ByVal column As Integer)
        Dim width As Integer, graphics As System.Drawing.Graphics, count As Integer _
        , items(1) As String
        count = LineParser.GetColumnCount(ReportSettings.ColumnHeaders(column), StringTable2.GetText(76844), items)
        list.Items.Clear()
        width = 0
        graphics = list.CreateGraphics
        Dim idx As Integer
        For idx = 1 To count
            list.Items.Add(items(idx))
            ' MeasureString returns a width in pixels for the list's font, and the largest value
            ' measured is kept.
            width = CInt(MathHelper.Larger(width, graphics.MeasureString(items(idx), list.Font).Width + DpiScaler.ScaleByDpi(25)))
        Next idx
        list.ColumnWidth = width
    End Sub

    ''' <summary>
    ''' Like FillCheckedListBox, but items are added in the order given by sorting sortKeys, and an
    ''' item is checked when its checkValues entry is 1. The item at position idx in the list is
    ''' items(order(idx)), which is why SetItemChecked uses the 0-based idx - 1.
    ''' </summary>
    Public Sub FillCheckedListBoxWithChecks(ByRef list As CheckedListBox, ByVal column As Integer _
        , ByVal checkValues() As Integer, ByVal sortKeys() As Integer)
        Dim width As Integer, graphics As System.Drawing.Graphics, count As Integer, columns As Integer
        Dim order() As Integer, items(1) As String
        count = LineParser.GetColumnCount(ReportSettings.ColumnHeaders(column), StringTable2.GetText(76844), items)
        list.Items.Clear()
        width = 0
        graphics = list.CreateGraphics
        ReDim order(0)
        ' order receives the indices of sortKeys in sorted order over the whole array, including
        ' slot 0.
        RankUtilities.SortIndices(0, sortKeys.GetUpperBound(0), sortKeys, order)
        Dim idx As Integer
        For idx = 1 To count
            'MAKE A NEW ITEM
            list.Items.Add(items(order(idx)))
            'CHECK THE ITEM IF THE DATA VALUE IS "1".
            list.SetItemChecked(idx - 1, checkValues(order(idx)) = 1)
            width = CInt(MathHelper.Larger(width, graphics.MeasureString(items(order(idx)), list.Font).Width + DpiScaler.ScaleByDpi(19)))
        Next idx
        ' Fits as many columns as the widest item allows, then spreads them over the list width
        ' minus a small DPI-scaled margin. For example, a list 300 wide with items up to 90 gives
        ' 3 columns of Ceiling(100) - 2 = 98.
        columns = CInt(Math.Floor(list.Width / width))
        Select Case columns
            Case 1
                list.ColumnWidth = CInt(Math.Ceiling(list.Width / columns) - DpiScaler.ScaleByDpi(2))
            Case 2
                list.ColumnWidth = CInt(Math.Ceiling(list.Width / columns) - DpiScaler.ScaleByDpi(3))
            Case 3
                list.ColumnWidth = CInt(Math.Ceiling(list.Width / columns) - DpiScaler.ScaleByDpi(2))
            Case 4
                list.ColumnWidth = CInt(Math.Ceiling(list.Width / columns) - DpiScaler.ScaleByDpi(3))
            Case Else
                list.ColumnWidth = CInt(Math.Ceiling(list.Width / columns) - DpiScaler.ScaleByDpi(3))
        End Select
    End Sub
#End Region

#Region "ChangeList And ChangeCheckList Subs"
    ''' <summary>
    ''' Reloads the list from either the sorted or the default item array through LoadSortedValues,
    ''' records the choice in ReportSettings.IsAscending, and selects again the items that were
    ''' selected before.
    ''' </summary>
    Public Sub RebuildListBoxSelection(ByRef list As ListBox _
        , ByRef defaultItems() As String, ByRef sortedItems() As String _
        , ByVal sorted As Boolean)
        Dim pos As Integer, item As Object, selected As Object
        Dim selection(0) As Object
        ' Selected items go into slots 1 onwards before the list is cleared, because clearing also
        ' empties SelectedItems.
        ReDim selection(list.SelectedItems.Count)
        pos = 1
        For Each item In list.SelectedItems
            selection(pos) = item
            pos = pos + 1
        Next item
        list.Items.Clear()
        If sorted Then
            Call LoadSortedValues(list, sortedItems, 1, ReportSettings.SortColumnIndex)
            ReportSettings.IsAscending = True
        Else
            Call LoadSortedValues(list, defaultItems, 1, ReportSettings.SortColumnIndex)
            ReportSettings.IsAscending = False
        End If
        ' Items are selected again by value, so a saved item that is not in the reloaded list
        ' cannot be restored.
        For Each selected In selection
            list.SelectedItems.Add(selected)
        Next selected

    End Sub
#End Region


    ''' <summary>
    ''' Returns False when nothing is selected, or when any selected item is already at the edge it
    ''' would move past: index 0 for Up, the last index for Down. Otherwise it returns True.
    ''' </summary>
    Public Function CanMoveSelection(ByVal direction As _UpDown, ByRef list As ListBox) As Boolean
        Dim downIdx As Integer _
            , upIdx As Integer
        With list
            If .SelectedItems.Count > 0 Then
                Select Case direction
                    Case BRAVATRO.Enums._UpDown.Up
                        For upIdx = 1 To .SelectedItems.Count
                            If .SelectedIndices(upIdx - 1) = 0 Then
                                Return False
                            End If
                        Next upIdx
                        Return True
                    Case BRAVATRO.Enums._UpDown.Down
                        For downIdx = .SelectedItems.Count To 1 Step -1
                            If .SelectedIndices(downIdx - 1) = (.Items.Count - 1) Then
                                Return False
                            End If
                        Next
                        Return True
                End Select
            Else
                Return False
            End If
        End With
    End Function

    ''' <summary>
    ''' Picks the text to show for a factor: mode 0 gives the variable name, mode 1 gives the label
    ''' and falls back to the name when the label is empty. Any other mode gives the label with the
    ''' name as secondary text, or the name alone when there is no label.
    ''' </summary>
    Public Sub GetFactorLabels(ByRef displayMode As Integer _
        , ByRef factor As StatisticalTypes.FactorType, ByRef label As Object, ByRef secondaryLabel As Object)
        'Given the display mode and the factor, this routine returns the factor's
        'variable name, its label, or its label together with its variable name.
        Select Case displayMode
            Case 0
                secondaryLabel = ""
                label = factor.VarName
            Case 1
                secondaryLabel = ""
                label = factor.VarLabel
                If label = "" Then label = factor.VarName
            Case Else
                If factor.VarLabel > "" Then
                    secondaryLabel = factor.VarName
                    label = factor.VarLabel
                Else
                    secondaryLabel = ""
                    label = factor.VarName
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Maps periods 1 to 12 to their display names in StringTable2, and any other value to a
    ''' separate default entry.
    ''' </summary>
    Public Function GetPeriodName(ByRef period As Integer) As String
        Select Case period
            Case 1 : GetPeriodName = StringTable2.GetText(505711)
            Case 2 : GetPeriodName = StringTable2.GetText(505726)
            Case 3 : GetPeriodName = StringTable2.GetText(505743)
            Case 4 : GetPeriodName = StringTable2.GetText(505754)
            Case 5 : GetPeriodName = StringTable2.GetText(505765)
            Case 6 : GetPeriodName = StringTable2.GetText(505772)
            Case 7 : GetPeriodName = StringTable2.GetText(505781)
            Case 8 : GetPeriodName = StringTable2.GetText(505790)
            Case 9 : GetPeriodName = StringTable2.GetText(505803)
            Case 10 : GetPeriodName = StringTable2.GetText(505822)
            Case 11 : GetPeriodName = StringTable2.GetText(505837)
            Case 12 : GetPeriodName = StringTable2.GetText(505854)
            Case Else : GetPeriodName = StringTable2.GetText(505871)
        End Select

    End Function


    ''' <summary>
    ''' A column width (twips) made a whole number of spaces of the report's font
    ''' (Tolerances.DefaultFont), rounded up, so the columns line up with the text.
    ''' </summary>
    Public Function RoundToSpaceWidth(ByVal width As Double) As Double
        ' Measures one space in the report's font without padding and converts it with ToTwips.
        ' The Using block disposes the font made only for this measurement.
        Dim space As Double
        Using font As New System.Drawing.Font(Tolerances.DefaultFont.Font.FontName, CSng(Tolerances.DefaultFont.Font.Size))
            space = ToTwips(TextRenderer.MeasureText(" ", font, System.Drawing.Size.Empty, TextFormatFlags.NoPadding).Width)
        End Using
        ' A zero or negative space width would break the division, so the width is returned
        ' unchanged.
        If space <= 0 Then Return width
        ' Rounds up to whole spaces. For example, a width of 1000 with a 60-twip space gives
        ' Ceiling(16.67) = 17 spaces, or 1020.
        Return Math.Ceiling(width / space) * space
    End Function

End Module


End Namespace
