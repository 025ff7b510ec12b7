Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System

#If VBC_VER >= 17.0 Then
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#End If
Namespace Charting
Partial Module StatisticsFunctions

    Public Function FindLeftInterval( _
     ByRef v_size As Integer, _
     ByRef y_sorted As Double(), _
     ByRef z As Double) As Integer
        'This routine searches y_sorted to determine where to
        '   enter the number z and return the new index.
        'Notes: y_sorted() is a sorted array.

        Dim it As Integer       'How many times have we been through the loop?
        Dim ileft As Integer    'The index used for the left part of the sublist
        Dim imid As Integer     'The mid index of the two sublists
        Dim iright As Integer   'The index used for the right part of the sublist
        Dim idone As Integer    'The flag that denote when we are done

        ' Arrays are 1-based here. Fewer than two values always gives index 1.
        If v_size < 2 Then
            FindLeftInterval = 1
            Exit Function
        Else
            If z < y_sorted(1) Then
                FindLeftInterval = 1
                Exit Function
            ElseIf z > y_sorted(v_size) Then
                FindLeftInterval = v_size
                Exit Function
            End If
        End If


        'Initialize the pointers and determine if the first number is the one.
        ileft = 1
        iright = v_size
        idone = 0
        it = 0

        ' Each pass about halves the gap, so the cap of 100 passes is never reached for any
        ' Integer size.
        Do
            it = it + 1

            'Use a divide and conquer technique to find the right spot.
            If iright - ileft <= 1 Then
                imid = ileft
                idone = 1
            ElseIf iright = ileft + 1 Then
                imid = ileft
                idone = 1
            Else
                ' CInt rounds halves to even, e.g. (1+4)/2 = 2.5 gives 2 and (2+5)/2 = 3.5 gives
                ' 4. Either way imid lies strictly between ileft and iright here, so the gap
                ' shrinks each pass.
                imid = CInt((ileft + iright) / 2)
                If imid > v_size Then imid = v_size
                If imid < 1 Then imid = 1


                ' Equal values move ileft up, so the result is the last index whose entry is at or
                ' below z.
                If z >= y_sorted(imid) Then
                    ileft = imid
                Else
                    iright = imid
                End If
            End If
        Loop Until idone = 1 Or it > 100

        FindLeftInterval = imid

    End Function

    Public Function FindRightInterval( _
     ByRef v_size As Integer, _
     ByRef y_sorted As Double(), _
     ByRef z As Double) As Integer
        'This routine searches y_sorted to determine where to
        '   enter the number z and return the new index.
        'Notes: y_sorted() is a sorted array.

        Dim it As Integer       'How many times have we been through the loop?
        Dim ileft As Integer    'The index used for the left part of the sublist
        Dim imid As Integer     'The mid index of the two sublists
        Dim iright As Integer   'The index used for the right part of the sublist
        Dim idone As Integer    'The flag that denote when we are done

        If v_size < 2 Then
            FindRightInterval = 1
            Exit Function
        Else
            ' Unlike FindLeftInterval, a value equal to either end returns that end at once.
            If z <= y_sorted(1) Then
                FindRightInterval = 1
                Exit Function
            ElseIf z >= y_sorted(v_size) Then
                FindRightInterval = v_size
                Exit Function
            End If
        End If

        'Initialize the pointers and determine if the first number is the one.
        ileft = 1
        iright = v_size
        idone = 0
        it = 0

        Do
            it = it + 1

            'Use a divide and conquer technique to find the right spot.
            If iright - ileft <= 1 Then
                imid = ileft
                idone = 1
            ElseIf iright = ileft + 1 Then
                imid = ileft
                idone = 1
            Else
                imid = CInt((ileft + iright) / 2)
                If imid > v_size Then imid = v_size
                If imid < 1 Then imid = 1


                If z >= y_sorted(imid) Then
                    ileft = imid
                Else
                    iright = imid
                End If
            End If
        Loop Until idone = 1 Or it > 100

        FindRightInterval = imid

    End Function

    Public Function AreVariantsEqual( _
     ByVal x As ValueModule.DataKind, _
     ByRef a As Object, _
     ByRef b As Object) As Boolean

        Select Case x
            ' Text2 has no special test and uses only the text comparison below.
            Case ValueModule.DataKind.Text2
            Case ValueModule.DataKind.Ascending2
                If IsNumeric(a) And IsNumeric(b) Then
                    ' A numeric match returns True even when the text differs, such as "1.0" and
                    ' "1". Unequal numbers still fall through to the text test.
                    If MathHelper.ReadDouble(a) = MathHelper.ReadDouble(b) Then AreVariantsEqual = True : Exit Function
                End If
            Case ValueModule.DataKind.Date2
                If ExportHelpers.IsDateText(a) And ExportHelpers.IsDateText(b) Then
                    If CDate(a) = CDate(b) Then AreVariantsEqual = True : Exit Function
                End If
        End Select
        'If they are both text, or if they both evaluate to the same text, these two values are the same
        '  and can not be averaged.
        If CStr(a) = CStr(b) Then AreVariantsEqual = True : Exit Function
        AreVariantsEqual = False
    End Function

    Public Function ToMonthNumber(ByRef x As Object) As Integer
        'This functions makes sure that the name of the month is a number and returns that number.

        If VarType(x) = VariantType.String Then
            ' Only the first three characters are compared, upper-cased, so the table entries must
            ' be in that form to match. Numeric text such as "3" takes this branch, not the number
            ' branch.
            Select Case UCase(Left(CStr(x), 3))
                Case StringTable2.GetText(512745) : ToMonthNumber = 1
                Case StringTable2.GetText(512752) : ToMonthNumber = 2
                Case StringTable2.GetText(512759) : ToMonthNumber = 3
                Case StringTable2.GetText(512766) : ToMonthNumber = 4
                Case StringTable2.GetText(512773) : ToMonthNumber = 5
                Case StringTable2.GetText(512780) : ToMonthNumber = 6
                Case StringTable2.GetText(512787) : ToMonthNumber = 7
                Case StringTable2.GetText(512794) : ToMonthNumber = 8
                Case StringTable2.GetText(512801) : ToMonthNumber = 9
                Case StringTable2.GetText(512808) : ToMonthNumber = 10
                Case StringTable2.GetText(512815) : ToMonthNumber = 11
                Case StringTable2.GetText(512822) : ToMonthNumber = 12
                Case Else : ToMonthNumber = 0
            End Select
        Else
            Dim nx As Double = MathHelper.ReadDouble(x)
            If 1 <= nx And nx <= 12 Then
                ' Fractions are truncated, so 12.9 gives 12, while 0.5 and 13 give 0.
                ToMonthNumber = CInt(Int(nx))
            Else
                ToMonthNumber = 0
            End If
        End If
    End Function

    Public Function CalculateMedian( _
     ByRef d_size As Integer, _
     ByRef dcol() As Double) As Double

        '- Find the median of a column of real data.
        'Notes: - The first element of the column is blank and not used.

        Dim i As Integer
        Dim m As Integer
        Dim rm As Double

        Select Case d_size
            Case 0
                ' An empty column returns -1.7E+308 rather than raising an error, so callers must
                ' test for it.
                rm = -1.7E+308
            Case 1
                ' A single value is returned without going through the sort.
                rm = dcol(1)
            Case Else
                ' rm holds d_size / 2 only to test evenness. 5 gives 2.5 against i = 2, so the
                ' median is dcol(3); 4 gives i = 2 and the mean of dcol(2) and dcol(3).
                rm = d_size / 2
                i = CInt(Int(d_size / 2))
                If rm = i Then
                    'If row_end is an even number, then.....
                    m = 0
                Else
                    'If row_end is an odd number, then.....
                    m = 1
                End If
                ' The index reads below assume SortValues2 leaves dcol(1) to dcol(d_size) in
                ' ascending order. Element 0 is not counted.
                Call RankUtilities.SortValues2(d_size, dcol)
                If m = 1 Then
                    rm = dcol(i + 1)
                Else
                    rm = (dcol(i) + dcol(i + 1)) / 2
                End If
        End Select

        CalculateMedian = rm

    End Function

End Module
End Namespace
