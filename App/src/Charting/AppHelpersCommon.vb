Namespace Charting
Partial Module AppHelpers

    ''' <summary>
    ''' Where PositionForm puts a child form. The callers name the same four placements in several
    ''' ways; the second names are the same values.
    ''' </summary>
    Public Enum FormPosition
        AlignToParent
        CenterOnParent
        CenterOnScreen
        CascadeFromParent
        CenterParent = CenterOnParent
        CenterOwner = CenterOnParent
        CenterOnOwner = CenterOnParent
        CenterOnGrid = CenterOnParent
        NextToGrid = CascadeFromParent
    End Enum

    Private _lastTick As Integer = Environment.TickCount

    ''' <summary>
    ''' Called inside long calculations: lets the windows repaint and take clicks while the work
    ''' goes on. Messages are let through at most every 50 ms, so a tight loop is not slowed down.
    ''' </summary>
    Public Sub Tick()
        Dim now As Integer = Environment.TickCount
        If now - _lastTick >= 50 OrElse now < _lastTick Then
            _lastTick = now
            System.Windows.Forms.Application.DoEvents()
        End If
    End Sub

    ''' <summary>Lets all waiting window messages through at once.</summary>
    Public Sub DoEvents()
        _lastTick = Environment.TickCount
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>Shows form in the middle of the screen it is on, in front of the others.</summary>
    Public Sub CenterForm(ByVal form As Form)
        If form Is Nothing Then Exit Sub
        If form.WindowState = FormWindowState.Minimized Then form.WindowState = FormWindowState.Normal
        Dim area As Rectangle = Screen.FromControl(form).WorkingArea
        form.StartPosition = FormStartPosition.Manual
        form.Left = area.Left + Math.Max((area.Width - form.Width) \ 2, 0)
        form.Top = area.Top + Math.Max((area.Height - form.Height) \ 2, 0)
        If Not form.Visible Then form.Show()
        form.BringToFront()
        form.Activate()
    End Sub

    ''' <summary>Shows form (restored if it was minimized) and brings it to the front.</summary>
    Public Sub ShowForm(ByRef form As Form)
        If form Is Nothing Then Exit Sub
        If form.WindowState = FormWindowState.Minimized Then form.WindowState = FormWindowState.Normal
        If Not form.Visible Then form.Show()
        form.BringToFront()
        form.Activate()
    End Sub

    Public Sub UpdateForm(ByRef form As Form)
        ShowForm(form)
    End Sub

    ''' <summary>Shows form as a dialog, after its fields are set, and waits until it closes.</summary>
    Public Function InitializeForm(ByVal form As Form) As DialogResult
        Return form.ShowDialog()
    End Function

#Region "Text for labels"

    ''' <summary>The first maxLength characters of text (all of it when shorter); Nothing gives "".</summary>
    Public Function Truncate(ByVal text As String, ByVal maxLength As Integer) As String
        If text Is Nothing Then Return ""
        If maxLength < 0 Then maxLength = 0
        Return If(text.Length > maxLength, text.Substring(0, maxLength), text)
    End Function

    Public Function TruncateText(ByVal text As String, ByVal maxLength As Integer) As String
        Return Truncate(text, maxLength)
    End Function

    Public Function TruncateName(ByVal text As String, ByVal maxLength As Integer) As String
        Return Truncate(text, maxLength)
    End Function

    Public Function TruncateString(ByVal text As String, ByVal maxLength As Integer) As String
        Return Truncate(text, maxLength)
    End Function

    Public Function TrimStr(ByVal text As String, ByVal maxLength As Integer) As String
        Return Truncate(text, maxLength)
    End Function

    Public Function LimitLength(ByVal text As String, ByVal maxLength As Integer) As String
        Return Truncate(text, maxLength)
    End Function

    Public Function ShortenName(ByVal text As String, ByVal maxLength As Integer) As String
        Return Truncate(text, maxLength)
    End Function

    Public Function FitText(ByVal text As String, ByVal maxLength As Integer) As String
        Return Truncate(text, maxLength)
    End Function

    Public Function SplitName(ByVal text As String, ByVal maxLength As Integer) As String
        Return Truncate(text, maxLength)
    End Function

    ''' <summary>text cut to maxLength characters, the last three of them "..." when it is cut.</summary>
    Public Function Ellipsis(ByVal text As String, ByVal maxLength As Integer) As String
        If text Is Nothing Then Return ""
        If text.Length <= maxLength Then Return text
        If maxLength <= 3 Then Return Truncate(text, maxLength)
        Return text.Substring(0, maxLength - 3) & "..."
    End Function

    ''' <summary>
    ''' text cut to maxLength characters by taking out its middle, which becomes "...": the start
    ''' and the end of a column name both stay readable.
    ''' </summary>
    Public Function Column_MiddleEllipses(ByVal text As String, ByVal maxLength As Integer) As String
        If text Is Nothing Then Return ""
        If text.Length <= maxLength Then Return text
        If maxLength <= 3 Then Return Truncate(text, maxLength)
        Dim keep As Integer = maxLength - 3
        Dim head As Integer = (keep + 1) \ 2
        Return text.Substring(0, head) & "..." & text.Substring(text.Length - (keep - head))
    End Function

    ''' <summary>text padded with spaces on the right to width characters; longer text stays whole.</summary>
    Public Function PadRight(ByVal text As String, ByVal width As Integer) As String
        Return If(text, "").PadRight(Math.Max(width, 0))
    End Function

    ''' <summary>text made exactly width characters long: cut, or padded with spaces.</summary>
    Public Function FixedLength(ByVal text As String, ByVal width As Integer) As String
        Return PadRight(Truncate(text, width), width)
    End Function

    ''' <summary>
    ''' A result for a label: a number rounded to decimals places and written without trailing
    ''' zeros (so rounding noise in the last digits does not show); other values as their text.
    ''' </summary>
    Public Function FillZeros(ByVal value As Object, ByVal decimals As Integer) As String
        If value Is Nothing OrElse IsDBNull(value) Then Return ""
        If Not IsNumeric(value) Then Return CStr(value)
        Dim d As Double = CDbl(value)
        If Double.IsNaN(d) OrElse Double.IsInfinity(d) Then Return d.ToString()
        Return Math.Round(d, Math.Min(Math.Max(decimals, 0), 15)).ToString()
    End Function

    Public Function FormatNumber2(ByVal value As Object, ByVal decimals As Integer) As String
        Return FillZeros(value, decimals)
    End Function

#End Region

#Region "Lists"

    ''' <summary>Adds items(first) to items(last) to list, after what it holds.</summary>
    Public Sub AddDataToDataVarListBoxReal(ByVal list As ListBox, ByVal items() As String, ByVal first As Integer, ByVal last As Integer)
        If items Is Nothing Then Exit Sub
        For i As Integer = Math.Max(first, 0) To Math.Min(last, UBound(items))
            list.Items.Add(items(i))
        Next i
    End Sub

    ''' <summary>Fills list with items(first) to items(last) only.</summary>
    Public Sub MakeList(ByVal list As ListBox, ByVal items() As String, ByVal first As Integer, ByVal last As Integer)
        list.BeginUpdate()
        list.Items.Clear()
        AddDataToDataVarListBoxReal(list, items, first, last)
        list.EndUpdate()
    End Sub

    Public Sub LoadSortedValues(ByVal list As ListBox, ByVal items() As String, ByVal first As Integer, ByVal last As Integer)
        MakeList(list, items, first, last)
    End Sub

    ''' <summary>Adds count texts to combo, texts(first) onwards.</summary>
    Public Sub MakeCombo(ByVal combo As ComboBox, ByVal texts() As String, ByVal first As Integer, ByVal count As Integer)
        If texts Is Nothing Then Exit Sub
        For i As Integer = first To Math.Min(first + count - 1, UBound(texts))
            combo.Items.Add(texts(i))
        Next i
    End Sub

    ''' <summary>The index of the last item that can be seen whole in list.</summary>
    Public Function LastVisibleIndex(ByVal list As ListBox) As Integer
        Dim rows As Integer = Math.Max(list.ClientSize.Height \ Math.Max(list.ItemHeight, 1), 1)
        Return Math.Min(list.TopIndex + rows - 1, list.Items.Count - 1)
    End Function

    ''' <summary>Shows list's items in columns columns that share its width.</summary>
    Public Sub SetListBoxColumns(ByVal list As ListBox, ByVal columns As Integer)
        If columns < 1 Then columns = 1
        list.MultiColumn = True
        list.ColumnWidth = Math.Max(list.ClientSize.Width \ columns, 1)
    End Sub

    ''' <summary>Scrolls view so that item index, just selected, can be seen.</summary>
    Public Sub ListViewSelected(ByVal index As Integer, ByVal view As ListView)
        If index >= 0 AndAlso index < view.Items.Count Then view.EnsureVisible(index)
    End Sub

    ''' <summary>
    ''' Makes the values in list distinct at decimals decimal places: each number is rounded to them
    ''' and a value already listed is dropped (the first one stays where it was). Text stays as it is.
    ''' </summary>
    Public Sub CreateUniqueNumericArray(ByVal list As ListBox, ByVal decimals As Integer)
        Dim seen As New HashSet(Of String)
        Dim kept As New List(Of Object)
        For Each item As Object In list.Items
            Dim value As Object = item
            If IsNumeric(item) Then value = Math.Round(CDbl(item), Math.Min(Math.Max(decimals, 0), 15))
            If seen.Add(CStr(value)) Then kept.Add(value)
        Next
        list.BeginUpdate()
        list.Items.Clear()
        list.Items.AddRange(kept.ToArray())
        list.EndUpdate()
    End Sub

#End Region

#Region "Bootstrap samples"

    ''' <summary>
    ''' Draws a bootstrap sample: indexes(1) to indexes(n) get row numbers 1 to n picked at random
    ''' with replacement. indexes is sized 0 to n; slot 0 is not used.
    ''' </summary>
    Public Sub ResampleIndexes(ByVal n As Integer, ByRef indexes() As Integer)
        If indexes Is Nothing OrElse UBound(indexes) < n Then ReDim indexes(Math.Max(n, 0))
        For i As Integer = 1 To n
            indexes(i) = Math.Min(CInt(Int(Rnd() * n)) + 1, n)
        Next i
    End Sub

    Public Sub ResampleIndices(ByVal n As Integer, ByRef indexes() As Integer)
        ResampleIndexes(n, indexes)
    End Sub

    Public Sub SampleWithReplacement(ByVal n As Integer, ByRef indexes() As Integer)
        ResampleIndexes(n, indexes)
    End Sub

    Public Sub ResampleRows(ByVal n As Integer, ByRef indexes() As Integer)
        ResampleIndexes(n, indexes)
    End Sub

    Public Sub DrawResampleIndices(ByVal n As Integer, ByRef indexes() As Integer)
        ResampleIndexes(n, indexes)
    End Sub

    Public Sub DrawSample(ByVal n As Integer, ByRef indexes() As Integer)
        ResampleIndexes(n, indexes)
    End Sub

#End Region

#Region "Copies"

    ''' <summary>
    ''' A copy of source that shares nothing changeable with it: arrays, structures and objects
    ''' inside it are copied as well (an object met twice is copied once). Controls, fonts, images
    ''' and streams inside are not copied.
    ''' </summary>
    Public Function DeepCopy(ByVal source As Object) As Object
        Return CopyValue(source, New Dictionary(Of Object, Object)(New ReferenceComparer()))
    End Function

    Public Function CloneObject(ByVal source As Object) As Object
        Return DeepCopy(source)
    End Function

    Private Function CopyValue(ByVal source As Object, ByVal copies As Dictionary(Of Object, Object)) As Object
        If source Is Nothing Then Return Nothing
        Dim t As Type = source.GetType()
        If t.IsPrimitive OrElse t.IsEnum OrElse TypeOf source Is String OrElse TypeOf source Is Decimal OrElse
           TypeOf source Is Date OrElse TypeOf source Is Type OrElse TypeOf source Is [Delegate] Then Return source
        ' Controls, fonts, images and streams stand for shared resources: the copy refers to the same one.
        If TypeOf source Is MarshalByRefObject Then Return source
        If Not t.IsValueType Then
            Dim done As Object = Nothing
            If copies.TryGetValue(source, done) Then Return done
        End If
        If t.IsArray Then
            Dim arr As Array = CType(source, Array)
            Dim copy As Array = CType(arr.Clone(), Array)
            copies(source) = copy
            Dim idx(arr.Rank - 1) As Integer
            For flat As Integer = 0 To arr.Length - 1
                Dim rest As Integer = flat
                For d As Integer = arr.Rank - 1 To 0 Step -1
                    Dim len As Integer = arr.GetLength(d)
                    idx(d) = arr.GetLowerBound(d) + rest Mod len
                    rest \= len
                Next d
                copy.SetValue(CopyValue(arr.GetValue(idx), copies), idx)
            Next flat
            Return copy
        End If
        Dim result As Object = GetType(Object).GetMethod("MemberwiseClone", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(source, Nothing)
        If Not t.IsValueType Then copies(source) = result
        Dim tt As Type = t
        While tt IsNot Nothing
            For Each f As Reflection.FieldInfo In tt.GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.DeclaredOnly)
                f.SetValue(result, CopyValue(f.GetValue(source), copies))
            Next
            tt = tt.BaseType
        End While
        Return result
    End Function

    Private NotInheritable Class ReferenceComparer
        Implements IEqualityComparer(Of Object)
        Public Overloads Function Equals(ByVal x As Object, ByVal y As Object) As Boolean Implements IEqualityComparer(Of Object).Equals
            Return x Is y
        End Function
        Public Overloads Function GetHashCode(ByVal obj As Object) As Integer Implements IEqualityComparer(Of Object).GetHashCode
            Return Runtime.CompilerServices.RuntimeHelpers.GetHashCode(obj)
        End Function
    End Class

#End Region

#Region "Screen units"

    Private Function ScreenDpi(ByVal vertical As Boolean) As Single
        Using g As Graphics = Graphics.FromHwnd(IntPtr.Zero)
            Return If(vertical, g.DpiY, g.DpiX)
        End Using
    End Function

    ''' <summary>inches as screen pixels across.</summary>
    Public Function ConvertWidth(ByVal inches As Double) As Integer
        Return CInt(Math.Round(inches * ScreenDpi(False)))
    End Function

    ''' <summary>inches as screen pixels down.</summary>
    Public Function ConvertHeight(ByVal inches As Double) As Integer
        Return CInt(Math.Round(inches * ScreenDpi(True)))
    End Function

    ''' <summary>Screen pixels as points (1/72 inch).</summary>
    Public Function ConvertPixelToPoint(ByVal pixels As Double) As Double
        Return pixels * 72.0 / ScreenDpi(False)
    End Function

    ''' <summary>Screen pixels as twips (1/1440 inch).</summary>
    Public Function ToTwips(ByVal pixels As Integer) As Double
        Return pixels * 1440.0 / ScreenDpi(False)
    End Function

    ''' <summary>A height in screen pixels (a font's line height) in inches of the page.</summary>
    Public Function ToPageUnits(ByVal pixels As Double) As Double
        Return pixels / ScreenDpi(True)
    End Function

#End Region

End Module
End Namespace
