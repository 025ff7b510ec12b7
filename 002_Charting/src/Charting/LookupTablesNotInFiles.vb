Option Strict Off
Option Explicit On

' The label tables of the report codes listed below are not in the project's files: LookupTables.RouteByCode
' (LookupTables.vb) sends each code range to the module named here, but no file holds that module or any other
' module whose Select Case lists those codes. Each module here is a plain stand-in. Its FillTable fills nothing,
' which is what RouteByCode's comment says a code matched by no Case does: e stays exactly as the caller passed it.
' A code whose procedure is in the files gets a blank table (empty texts, no text in place of the hidden ones) of
' the size that procedure reads.
Namespace Charting

    Friend Module GroupHandlerA ' codes 21, 23, 24, 27 To 40, 307, 312, 313, 319, 331
        ''' <summary>Gives blank tables of the sizes read, no text: the table is not in the files.</summary>
        Public Sub FillTable(ByRef d As Integer, ByRef e() As String)
            ' Blank tables (no text) of the size that the procedure of each code reads (BlankTable).
            Select Case d
                Case 21 : e = BlankTable(80)
                Case 27 : e = BlankTable(15)
                Case 28 : e = BlankTable(95)
                Case 34 : e = BlankTable(68)
                Case 37 : e = BlankTable(12)
            End Select
        End Sub
    End Module

    Friend Module GroupHandlerC ' codes 61, 63, 70, 72, 74, 75, 76, 78, 79
        ''' <summary>Gives blank tables of the sizes read, no text: the table is not in the files.</summary>
        Public Sub FillTable(ByRef d As Integer, ByRef e() As String)
            ' The same for these codes.
            Select Case d
                Case 61 : e = BlankTable(77)
            End Select
        End Sub
    End Module

    Friend Module GroupHandlerD ' codes 81 To 89, 91 To 93, 96 To 100, 361, 363, 387, 388, 391
        ''' <summary>Gives blank tables of the sizes read, no text: the table is not in the files.</summary>
        Public Sub FillTable(ByRef d As Integer, ByRef e() As String)
            ' The same for these codes.
            Select Case d
                Case 84 : e = BlankTable(23)
                Case 97 : e = BlankTable(169)
                Case 98 : e = BlankTable(169)
            End Select
        End Sub
    End Module

    Friend Module GroupHandlerE ' codes 101 To 120, 392
        ''' <summary>Fills nothing: the table is not in the files.</summary>
        Public Sub FillTable(ByRef d As Integer, ByRef e() As String)
        End Sub
    End Module

    Friend Module GroupHandlerF ' codes 121, 136 To 139
        ''' <summary>Fills nothing: the table is not in the files.</summary>
        Public Sub FillTable(ByRef d As Integer, ByRef e() As String)
        End Sub
    End Module

    Friend Module GroupHandlerG ' codes 144, 145, 147, 150, 151, 153 To 159, 373, 382
        ''' <summary>Fills nothing: the table is not in the files.</summary>
        Public Sub FillTable(ByRef d As Integer, ByRef e() As String)
        End Sub
    End Module

    Friend Module GroupHandlerH ' codes 160 To 162, 164 To 166, 171 To 180, 390, 393, 397
        ''' <summary>Fills nothing: the table is not in the files.</summary>
        Public Sub FillTable(ByRef d As Integer, ByRef e() As String)
        End Sub
    End Module

    Friend Module GroupHandlerK ' codes 260
        ''' <summary>Fills nothing: the table is not in the files.</summary>
        Public Sub FillTable(ByRef d As Integer, ByRef e() As String)
        End Sub
    End Module

    Friend Module GroupHandlerL ' codes 261 To 263
        ''' <summary>Fills nothing: the table is not in the files.</summary>
        Public Sub FillTable(ByRef d As Integer, ByRef e() As String)
        End Sub
    End Module

    Friend Module GroupHandlerM ' codes 282, 286 To 288, 297 To 306, 308 To 311, 314, 315, 318
        ''' <summary>Fills nothing: the table is not in the files.</summary>
        Public Sub FillTable(ByRef d As Integer, ByRef e() As String)
        End Sub
    End Module

    Friend Module GroupHandlerN ' codes 321 To 330, 332 To 355; FillExtendedTable: 370 To 372, 374 To 379
        ''' <summary>Fills nothing: the table is not in the files.</summary>
        Public Sub FillTable(ByRef d As Integer, ByRef e() As String)
        End Sub
        ''' <summary>Fills nothing: the table is not in the files.</summary>
        Public Sub FillExtendedTable(ByRef d As Integer, ByRef e() As String)
        End Sub
    End Module

    Friend Module BlankTables
        ''' <summary>A table of empty texts, indices 0 to upper, where the texts are not in the files.</summary>
        Public Function BlankTable(ByVal upper As Integer) As String()
            Dim e(upper) As String
            For i As Integer = 0 To upper
                e(i) = ""
            Next
            Return e
        End Function
    End Module

End Namespace
