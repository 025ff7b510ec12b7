Namespace Charting
Partial Module DateFormats

    ''' <summary>
    ''' The help outline: chapters (Sections), each with rows and a row with cells; every part has
    ''' its title and its list of procedure topics. Arrays run from 1 to their count; Resize makes
    ''' the parts anew.
    ''' </summary>
    Public Class OutlineDocument
        Public Sections() As OutlineSection
        Public SectionCount As Integer

        Public Sub Resize(ByVal count As Integer)
            SectionCount = count
            ReDim Sections(count)
            For i As Integer = 1 To count
                Sections(i) = New OutlineSection
            Next
        End Sub
    End Class

    Public Class OutlineSection
        Public Title As String
        Public OutlineTop As BRAVATRO.Enums._OutLineTop
        Public AllTopics As String = ""
        Public Rows() As OutlineRow
        Public RowCount As Integer

        Public Sub Resize(ByVal count As Integer)
            RowCount = count
            ReDim Rows(count)
            For i As Integer = 1 To count
                Rows(i) = New OutlineRow
            Next
        End Sub
    End Class

    Public Class OutlineRow
        Public Title As String
        Public Topics As String = ""
        Public Cells() As OutlineCell
        Public CellCount As Integer

        Public Sub Resize(ByVal count As Integer)
            CellCount = count
            ReDim Cells(count)
            For i As Integer = 1 To count
                Cells(i) = New OutlineCell
            Next
        End Sub
    End Class

    Public Class OutlineCell
        Public Title As String
        Public Topics As String = ""
    End Class

End Module
End Namespace
