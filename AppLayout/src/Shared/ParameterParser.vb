Module ParameterParser

    ''' <summary>
    ''' One step of the startup done: lets the waiting window messages run, so the splash screen
    ''' keeps painting between the slower steps.
    ''' </summary>
    Public Sub Advance()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Links item i of a panel to the items its options switch on. text lists them per option:
    ''' the options' groups are parted by the group separator, the items of a group by blanks,
    ''' each item number may carry the item marker (as NormalizeSelection writes them). Option o
    ''' of item i gets each listed item as a child, and each child records i and o as a parent
    ''' (at most MParent parents).
    ''' </summary>
    Public Sub StoreReps(ByVal text As String, ByVal i As Integer, ByRef items() As SharedTypes.PanelObjType)
        Dim groups() As String = Nothing
        Dim groupCount As Integer = ColumnParser.SplitFields(Trim(text), StringTable.Lookup(34324), groups)
        Dim marker As String = StringTable.Lookup(220665)
        If groupCount = 0 Then Exit Sub
        items(i).NChild = groupCount
        ReDim items(i).ChildIndex(groupCount)
        For o As Integer = 1 To groupCount
            Dim values() As String = Nothing
            Dim valueCount As Integer = ColumnParser.SplitValues(groups(o), values)
            ReDim items(i).ChildIndex(o).Item(valueCount)
            For k As Integer = 1 To valueCount
                Dim item As String = values(k)
                If marker <> "" AndAlso item.StartsWith(marker) Then item = item.Substring(marker.Length)
                If Not IsNumeric(item) Then Continue For
                Dim c As Integer = CInt(item)
                If c < 1 OrElse c > UBound(items) Then Continue For
                With items(i).ChildIndex(o)
                    .NItem += 1
                    .Item(.NItem).Index = CShort(c)
                    .Item(.NItem).Enabled = 1
                End With
                With items(c)
                    If .Parent Is Nothing Then ReDim .Parent(.MParent)
                    If .NParent < UBound(.Parent) Then
                        .NParent += 1
                        .Parent(.NParent).Index = CShort(i)
                        .Parent(.NParent).Enabled = o
                    End If
                End With
            Next
        Next
    End Sub

    ''' <summary>
    ''' The range type of an item, given by its number in the field, and the range its entries are
    ''' checked against (TryParseEntry): the bounds that the type's name states (Alpha and Power lie
    ''' strictly between 0 and 1, Prop01 from 0 to 1, AtLeastOne and N_GEk from 1 and k up), the
    ''' whole number line for the others, as the layout line gives it.
    ''' </summary>
    Public Sub StoreTaggedReps(ByVal text As String, ByRef item As SharedTypes.PanelObjType)
        item.RangeType = CType(CInt(NumericConverter.ParseNumber(text)), PASS_15.Enums._RangeType)
        item.RangeMin = Double.MinValue
        item.RangeMax = Double.MaxValue
        Select Case item.RangeType
            Case PASS_15.Enums._RangeType.Alpha, PASS_15.Enums._RangeType.Power
                item.RangeMin = Double.Epsilon
                item.RangeMax = 1.0# - 0.000000000000001
            Case PASS_15.Enums._RangeType.Alpha_LTE1
                item.RangeMin = Double.Epsilon
                item.RangeMax = 1.0#
            Case PASS_15.Enums._RangeType.Prop01
                item.RangeMin = 0.0#
                item.RangeMax = 1.0#
            Case PASS_15.Enums._RangeType.AtLeastOne
                item.RangeMin = 1.0#
            Case PASS_15.Enums._RangeType.N_GE0
                item.RangeMin = 0.0#
            Case PASS_15.Enums._RangeType.N_GE2
                item.RangeMin = 2.0#
            Case PASS_15.Enums._RangeType.N_GE3
                item.RangeMin = 3.0#
            Case PASS_15.Enums._RangeType.N_GE4
                item.RangeMin = 4.0#
        End Select
    End Sub

    ''' <summary>
    ''' The option a loaded text combo (types 4, 41, 81 and 82) stands at: 1 while its text is
    ''' blank, 2 once a value is entered.
    ''' </summary>
    Public Sub ResolveDependence(ByRef item As SharedTypes.PanelObjType)
        If item.V Is Nothing OrElse Len(Trim(CStr(item.V(0)))) = 0 Then
            item.CurrentOption = 1
        Else
            item.CurrentOption = 2
        End If
    End Sub


    ''' <summary>RangeParser's reading of a number entry, returning the count of values.</summary>
    Public Function VerifyAndConvertToValues(ByVal text As String, ByVal maximum As Double, ByVal minimum As Double, ByRef values() As Double, ByVal mode1 As Integer, ByVal mode2 As Integer, ByRef errorMsg As String, ByVal unit As String, ByVal integersOnly As Boolean) As Integer
        Return RangeParser.ConvertEntry(text, maximum, minimum, values, errorMsg, integersOnly)
    End Function

End Module
