' Turns chart title and value-group settings into delimited text and back, and makes deep copies
' of value groups. A ValueGroupsStructure holds a version, a count and an array of ValueStructure
' entries. In its text form, each entry's ValueSeparator-joined text sits in one
' ValueGroupsSeparator field, so loading hands each such field whole to the entry's
' LoadFromString. Serialize and LoadFromString must keep the same field order. Group arrays run
' from 0 to NumGroups inclusive, so they hold NumGroups + 1 entries, and ValueGroupDefaults
' rebuilds one to that shape.
Namespace Charting
Partial Module ChartStructures

    Partial Public Structure TitlesStructure
        Implements ICloneable

        ''' <summary>
        ''' Field order is Version, DataPoint, then Title1 and Title2 interleaved for indexes 0 to
        ''' 4, then NumComments and the comments themselves; anything reading this text must split
        ''' on TitlesSeparator and take the fields in that same order.
        ''' </summary>
        Friend Function Serialize2() As String

            Dim Delimiter As String = ReportSettings.TitlesSeparator

            Dim v As String = Version.ToString

            v = v & Delimiter & DataPoint.SerializeToString()

            v = v & Delimiter & Title1(0).SerializeToString()
            v = v & Delimiter & Title2(0).SerializeToString()

            v = v & Delimiter & Title1(1).SerializeToString()
            v = v & Delimiter & Title2(1).SerializeToString()

            v = v & Delimiter & Title1(2).SerializeToString()
            v = v & Delimiter & Title2(2).SerializeToString()

            v = v & Delimiter & Title1(3).SerializeToString()
            v = v & Delimiter & Title2(3).SerializeToString()

            v = v & Delimiter & Title1(4).SerializeToString()
            v = v & Delimiter & Title2(4).SerializeToString()

            ' The count is written before the comments so a reader knows how many fields follow.
            ' Comments are taken from index 1 to NumComments, so Comments(0) is never written, and
            ' a count of 0 writes none.
            v = v & Delimiter & NumComments.ToString
            For i As Integer = 1 To NumComments
                v = v & Delimiter & Comments(i).SerializeToString()
            Next

            Return v

        End Function

    End Structure

    <Serializable()> _
    Partial Public Structure ValueStructure
        Implements ICloneable

        Public ValueType As Integer
        Public Value As Integer
        Public Version As Integer

        Friend Sub LoadFromString(ByVal Source As String)

            Dim Parts() As String = New String() {StringTable2.GetText(2624)}
            Dim N As Integer
            Dim i As Integer
            N = LineParser.ParseFields(Source, ReportSettings.ValueSeparator, Parts)
            ' Text with at most one field is treated as empty, and all three values are reset to
            ' zero instead of reading partial data.
            If N <= 1 Then
                Version = 0 : ValueType = 0 : Value = 0
                Exit Sub
            End If
            ' Fields are read from Parts(1) onward, and Parts(0) is never read. CInt rounds the
            ' parsed double to the nearest integer with halves going to even, so a field of 2.5
            ' gives 2.
            i = 0 : i = i + 1
            Version = CInt(ColorConversion.ToDouble2(Parts(i)))
            i = i + 1 : ValueType = CInt(ColorConversion.ToDouble2(Parts(i)))
            i = i + 1 : Value = CInt(ColorConversion.ToDouble2(Parts(i)))

        End Sub

        ''' <summary>Writes Version, ValueType and Value in the order LoadFromString reads them.</summary>
        Friend Function Serialize() As String
            Dim d As String = ReportSettings.ValueSeparator
            Return Version.ToString & d & ValueType.ToString & d & Value.ToString
        End Function


        ''' <summary>
        ''' Returns a boxed copy that callers cast back to ValueStructure. Structure fields go through their own
        ''' Clone and arrays are copied, so the copy shares nothing with the original.
        ''' </summary>
        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim Copy As New ValueStructure
            With Copy
                .ValueType = ValueType
                .Value = Value
                .Version = Version
            End With
            Return Copy
        End Function
    End Structure

    <Serializable()> _
    Public Structure ValueGroupsStructure
        Implements ICloneable

        Public Version As Integer

        Public Group() As ValueStructure

        Public GroupIndex As Integer
        Public NumGroups As Integer
        ''' <summary>
        ''' Each element goes through ValueStructure.Clone and is cast back. If Group is Nothing,
        ''' the copy's Group stays Nothing too.
        ''' </summary>
        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim Temp As ValueGroupsStructure
            Dim iTo As Integer
            Dim i As Integer

            Temp.Version = Version
            Temp.GroupIndex = GroupIndex
            Temp.NumGroups = NumGroups

            If Not Group Is Nothing Then
                iTo = Group.GetUpperBound(0)
                ReDim Temp.Group(iTo)
                For i = 0 To iTo
                    Temp.Group(i) = CType(Group(i).Clone(), ValueStructure)
                Next
            End If

            Clone = Temp
        End Function

        Friend Sub LoadFromString(ByVal Source As String)

            Dim Parts() As String = New String() {StringTable2.GetText(2624)}
            Dim N As Integer
            Dim i As Integer
            N = LineParser.ParseFields(Source, ReportSettings.ValueGroupsSeparator, Parts)
            ' With no usable fields, the list falls back to Version 0 and two default groups,
            ' indexes 0 and 1. GroupIndex is left as it was, just as on the normal path.
            If N <= 1 Then
                Version = 0
                NumGroups = 1
                ReDim Group(NumGroups)
                For i = 0 To NumGroups
                    Group(i).LoadFromString(StringTable2.GetText(50052))
                Next
                Exit Sub
            End If
            ' Parts(1) is Version, Parts(2) is NumGroups and group i sits in Parts(i + 3), so a
            ' count above LastPart - 3 would read past the array; clamping keeps it in range.
            ' Example: an upper bound of 5 allows groups 0 to 2, so a stored count of 9 becomes 2.
            Dim LastPart As Integer = Parts.GetUpperBound(0)
            Dim j As Integer = 0 : j = j + 1
            Version = CInt(ColorConversion.ToDouble2(Parts(j)))
            j = j + 1 : NumGroups = CInt(ColorConversion.ToDouble2(Parts(j)))
            If NumGroups > LastPart - 3 Then NumGroups = LastPart - 3
            If NumGroups < 0 Then NumGroups = 0
            ReDim Group(NumGroups)
            For i = 0 To NumGroups
                j = j + 1
                ' After the clamp, this test only fails when Parts has no group field at all
                ' (upper bound below 3). In that case group 0 gets the default text.
                If j <= LastPart Then
                    Group(i).LoadFromString(Parts(j))
                Else
                    Group(i).LoadFromString(StringTable2.GetText(50052))
                End If
            Next i

        End Sub

        ''' <summary>
        ''' Writes Version, NumGroups and groups 0 to NumGroups in the order LoadFromString reads
        ''' them.
        ''' </summary>
        Friend Function Serialize() As String
            ' GroupIndex is not written, so it does not survive a round trip through Serialize and
            ' LoadFromString.
            Dim d As String = ReportSettings.ValueGroupsSeparator
            Dim s As String = Version.ToString & d & NumGroups.ToString
            For i As Integer = 0 To NumGroups
                s &= d & Group(i).Serialize()
            Next i
            Return s
        End Function

    End Structure

End Module
End Namespace

Namespace Charting
Module ValueGroupDefaults
    ''' <summary>
    ''' Resets a value group list to groups 0 to numGroups, all of valueType, with firstValue in
    ''' group 0 and otherValue in every other group.
    ''' </summary>
    Friend Sub Erase_ValueGroupsStructure(ByVal valueType As Integer, ByVal numGroups As Integer, ByVal firstValue As Integer, ByVal otherValue As Integer, ByRef groups As ChartStructures.ValueGroupsStructure)
        groups.Version = 0
        groups.GroupIndex = 0
        groups.NumGroups = numGroups
        ' ReDim without Preserve drops the old entries, so every group is rebuilt from the
        ' arguments; a numGroups of 2 gives groups 0, 1 and 2.
        ReDim groups.Group(numGroups)
        For i As Integer = 0 To numGroups
            groups.Group(i).Version = 0
            groups.Group(i).ValueType = valueType
            groups.Group(i).Value = If(i = 0, firstValue, otherValue)
        Next i
    End Sub
End Module
End Namespace
