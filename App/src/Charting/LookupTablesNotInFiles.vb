Option Strict Off
Option Explicit On

' The label tables of the report codes listed below are not in the project's files: LookupTables.RouteByCode
' (LookupTables.vb) sends each code range to the module named here, but no file holds that module or any other
' module whose Select Case lists those codes. Each module here is a plain stand-in. Its FillTable gives back a
' blank table (BlankTables.Fill) for a code whose readers in the files read one, as large as they read, with no text
' in place of the hidden strings; any other code keeps e exactly as the caller passed it, as a code matched by no Case.
Namespace Charting

    Friend Module BlankTables
        ''' <summary>
        ''' Sets e to "" at indices 0 to the highest its readers read for code d (literal indices in
        ''' the notes and captions of the code's procedure classes); other codes keep e.
        ''' </summary>
        Public Sub Fill(ByRef d As Integer, ByRef e() As String)
            Dim top As Integer = -1
            Select Case d
                Case 321, 323 To 330 : top = 139 ' the X-bar/R and capability classes (ControlChartBuilder reads 139)
                Case 322 : top = 206 ' ChartDataBuilder's export-name separator
                Case 21 : top = 80 ' PageBuilder
                Case 27 : top = 15 ' ReportTableBuilder
                Case 28 : top = 95
                Case 34 : top = 68 ' CorrelogramReport
                Case 37 : top = 12 ' SeriesPlotter
                Case 61 : top = 77 ' ProfileReport
                Case 84 : top = 23 ' ReportBuilder
                Case 97, 98 : top = 169 ' ReportBuilder2, ReportBuilder15
            End Select
            If top < 0 Then Exit Sub
            ReDim e(top)
            For i As Integer = 0 To top
                e(i) = ""
            Next
        End Sub
    End Module

    Friend Module GroupHandlerA ' codes 21, 23, 24, 27 To 40, 307, 312, 313, 319, 331
        ''' <summary>The table is not in the files: a blank one (BlankTables.Fill).</summary>
        Public Sub FillTable(ByRef d As Integer, ByRef e() As String)
            BlankTables.Fill(d, e)
        End Sub
    End Module

    Friend Module GroupHandlerC ' codes 61, 63, 70, 72, 74, 75, 76, 78, 79
        ''' <summary>The table is not in the files: a blank one (BlankTables.Fill).</summary>
        Public Sub FillTable(ByRef d As Integer, ByRef e() As String)
            BlankTables.Fill(d, e)
        End Sub
    End Module

    Friend Module GroupHandlerD ' codes 81 To 89, 91 To 93, 96 To 100, 361, 363, 387, 388, 391
        ''' <summary>The table is not in the files: a blank one (BlankTables.Fill).</summary>
        Public Sub FillTable(ByRef d As Integer, ByRef e() As String)
            BlankTables.Fill(d, e)
        End Sub
    End Module

    Friend Module GroupHandlerE ' codes 101 To 120, 392
        ''' <summary>The table is not in the files: a blank one (BlankTables.Fill).</summary>
        Public Sub FillTable(ByRef d As Integer, ByRef e() As String)
            BlankTables.Fill(d, e)
        End Sub
    End Module

    Friend Module GroupHandlerF ' codes 121, 136 To 139
        ''' <summary>The table is not in the files: a blank one (BlankTables.Fill).</summary>
        Public Sub FillTable(ByRef d As Integer, ByRef e() As String)
            BlankTables.Fill(d, e)
        End Sub
    End Module

    Friend Module GroupHandlerG ' codes 144, 145, 147, 150, 151, 153 To 159, 373, 382
        ''' <summary>The table is not in the files: a blank one (BlankTables.Fill).</summary>
        Public Sub FillTable(ByRef d As Integer, ByRef e() As String)
            BlankTables.Fill(d, e)
        End Sub
    End Module

    Friend Module GroupHandlerH ' codes 160 To 162, 164 To 166, 171 To 180, 390, 393, 397
        ''' <summary>The table is not in the files: a blank one (BlankTables.Fill).</summary>
        Public Sub FillTable(ByRef d As Integer, ByRef e() As String)
            BlankTables.Fill(d, e)
        End Sub
    End Module

    Friend Module GroupHandlerK ' codes 260
        ''' <summary>The table is not in the files: a blank one (BlankTables.Fill).</summary>
        Public Sub FillTable(ByRef d As Integer, ByRef e() As String)
            BlankTables.Fill(d, e)
        End Sub
    End Module

    Friend Module GroupHandlerL ' codes 261 To 263
        ''' <summary>The table is not in the files: a blank one (BlankTables.Fill).</summary>
        Public Sub FillTable(ByRef d As Integer, ByRef e() As String)
            BlankTables.Fill(d, e)
        End Sub
    End Module

    Friend Module GroupHandlerM ' codes 282, 286 To 288, 297 To 306, 308 To 311, 314, 315, 318
        ''' <summary>The table is not in the files: a blank one (BlankTables.Fill).</summary>
        Public Sub FillTable(ByRef d As Integer, ByRef e() As String)
            BlankTables.Fill(d, e)
        End Sub
    End Module

    Friend Module GroupHandlerN ' codes 321 To 330, 332 To 355; FillExtendedTable: 370 To 372, 374 To 379
        ''' <summary>The table is not in the files: a blank one (BlankTables.Fill).</summary>
        Public Sub FillTable(ByRef d As Integer, ByRef e() As String)
            BlankTables.Fill(d, e)
        End Sub
        ''' <summary>The table is not in the files: a blank one (BlankTables.Fill).</summary>
        Public Sub FillExtendedTable(ByRef d As Integer, ByRef e() As String)
            BlankTables.Fill(d, e)
        End Sub
    End Module

End Namespace
