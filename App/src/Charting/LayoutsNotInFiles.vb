Option Strict Off
Option Explicit On

' The input layouts of the procedure codes listed below are not in the project's files: ButtonFactory.ParseRecord
' (ButtonFactory.ParseRecord.vb) sends each code range to the module named here, but no file holds that module or any other
' module whose Select Case lists those codes (most of their procedures are not in the files either: see
' ProceduresNotInFiles.vb). Each module here is a plain stand-in. Its BuildLayout builds nothing, which is what the
' comment in ParseRecord says a code matched by no Case does: sRecords stays unset and N stays as it was passed in.
Namespace Charting

    Friend Module ProfileRecordParser ' codes 21, 23, 24, 27 To 30
        ''' <summary>Builds nothing: the layout is not in the files.</summary>
        Public Sub BuildLayout(ByRef iType As Integer, ByRef sCommand As String, ByRef N As Integer, ByRef sRecords() As String, ByRef State As ButtonFactory.LayoutState)
        End Sub
    End Module

    Friend Module SurfaceRecordParser ' codes 31 To 40
        ''' <summary>Builds nothing: the layout is not in the files.</summary>
        Public Sub BuildLayout(ByRef iType As Integer, ByRef sCommand As String, ByRef N As Integer, ByRef sRecords() As String, ByRef State As ButtonFactory.LayoutState)
        End Sub
    End Module

    Friend Module MaterialRecordParser ' codes 41 To 50
        ''' <summary>Builds nothing: the layout is not in the files.</summary>
        Public Sub BuildLayout(ByRef iType As Integer, ByRef sCommand As String, ByRef N As Integer, ByRef sRecords() As String, ByRef State As ButtonFactory.LayoutState)
        End Sub
    End Module

    Friend Module LoadRecordParser ' codes 51 To 54, 56 To 58
        ''' <summary>Builds nothing: the layout is not in the files.</summary>
        Public Sub BuildLayout(ByRef iType As Integer, ByRef sCommand As String, ByRef N As Integer, ByRef sRecords() As String, ByRef State As ButtonFactory.LayoutState)
        End Sub
    End Module

    Friend Module GridRecordParser ' codes 61, 63, 70
        ''' <summary>Builds nothing: the layout is not in the files.</summary>
        Public Sub BuildLayout(ByRef iType As Integer, ByRef sCommand As String, ByRef N As Integer, ByRef sRecords() As String, ByRef State As ButtonFactory.LayoutState)
        End Sub
    End Module

    Friend Module ContourRecordParser ' codes 81 To 89, 387, 388
        ''' <summary>Builds nothing: the layout is not in the files.</summary>
        Public Sub BuildLayout(ByRef iType As Integer, ByRef sCommand As String, ByRef N As Integer, ByRef sRecords() As String, ByRef State As ButtonFactory.LayoutState)
        End Sub
    End Module

    Friend Module NodeRecordParser ' codes 91 To 93, 96 To 100
        ''' <summary>Builds nothing: the layout is not in the files.</summary>
        Public Sub BuildLayout(ByRef iType As Integer, ByRef sCommand As String, ByRef N As Integer, ByRef sRecords() As String, ByRef State As ButtonFactory.LayoutState)
        End Sub
    End Module

    Friend Module ElementRecordParser ' codes 101 To 110
        ''' <summary>Builds nothing: the layout is not in the files.</summary>
        Public Sub BuildLayout(ByRef iType As Integer, ByRef sCommand As String, ByRef N As Integer, ByRef sRecords() As String, ByRef State As ButtonFactory.LayoutState)
        End Sub
    End Module

    Friend Module ValveRecordParser ' codes 144, 145, 147, 150
        ''' <summary>Builds nothing: the layout is not in the files.</summary>
        Public Sub BuildLayout(ByRef iType As Integer, ByRef sCommand As String, ByRef N As Integer, ByRef sRecords() As String, ByRef State As ButtonFactory.LayoutState)
        End Sub
    End Module

    Friend Module ControlRecordParser ' codes 181, 182, 184, 186, 187
        ''' <summary>Builds nothing: the layout is not in the files.</summary>
        Public Sub BuildLayout(ByRef iType As Integer, ByRef sCommand As String, ByRef N As Integer, ByRef sRecords() As String, ByRef State As ButtonFactory.LayoutState)
        End Sub
    End Module

    Friend Module OptionRecordParser ' codes 200
        ''' <summary>Builds nothing: the layout is not in the files.</summary>
        Public Sub BuildLayout(ByRef iType As Integer, ByRef sCommand As String, ByRef N As Integer, ByRef sRecords() As String, ByRef State As ButtonFactory.LayoutState)
        End Sub
    End Module

    Friend Module LabelRecordParser ' codes 261 To 263
        ''' <summary>Builds nothing: the layout is not in the files.</summary>
        Public Sub BuildLayout(ByRef iType As Integer, ByRef sCommand As String, ByRef N As Integer, ByRef sRecords() As String, ByRef State As ButtonFactory.LayoutState)
        End Sub
    End Module

    Friend Module TagRecordParser ' codes 282, 286 To 288, 297 To 299
        ''' <summary>Builds nothing: the layout is not in the files.</summary>
        Public Sub BuildLayout(ByRef iType As Integer, ByRef sCommand As String, ByRef N As Integer, ByRef sRecords() As String, ByRef State As ButtonFactory.LayoutState)
        End Sub
    End Module

    Friend Module SymbolRecordParser ' codes 320 To 329
        ''' <summary>Builds nothing: the layout is not in the files.</summary>
        Public Sub BuildLayout(ByRef iType As Integer, ByRef sCommand As String, ByRef N As Integer, ByRef sRecords() As String, ByRef State As ButtonFactory.LayoutState)
        End Sub
    End Module

    Friend Module ColorRecordParser ' codes 330, 331, 333, 334
        ''' <summary>Builds nothing: the layout is not in the files.</summary>
        Public Sub BuildLayout(ByRef iType As Integer, ByRef sCommand As String, ByRef N As Integer, ByRef sRecords() As String, ByRef State As ButtonFactory.LayoutState)
        End Sub
    End Module

    Friend Module ScaleRecordParser ' codes 339, 349 To 351
        ''' <summary>Builds nothing: the layout is not in the files.</summary>
        Public Sub BuildLayout(ByRef iType As Integer, ByRef sCommand As String, ByRef N As Integer, ByRef sRecords() As String, ByRef State As ButtonFactory.LayoutState)
        End Sub
    End Module

    Friend Module TitleRecordParser ' codes 352 To 355
        ''' <summary>Builds nothing: the layout is not in the files.</summary>
        Public Sub BuildLayout(ByRef iType As Integer, ByRef sCommand As String, ByRef N As Integer, ByRef sRecords() As String, ByRef State As ButtonFactory.LayoutState)
        End Sub
    End Module

    Friend Module FooterRecordParser ' codes 356, 394
        ''' <summary>Builds nothing: the layout is not in the files.</summary>
        Public Sub BuildLayout(ByRef iType As Integer, ByRef sCommand As String, ByRef N As Integer, ByRef sRecords() As String, ByRef State As ButtonFactory.LayoutState)
        End Sub
    End Module

    Friend Module ObjectRecordParser ' codes 361 To 369
        ''' <summary>Builds nothing: the layout is not in the files.</summary>
        Public Sub BuildLayout(ByRef iType As Integer, ByRef sCommand As String, ByRef N As Integer, ByRef sRecords() As String, ByRef State As ButtonFactory.LayoutState)
        End Sub
    End Module

    Friend Module LegendRecordParser ' codes 370 To 379
        ''' <summary>Builds nothing: the layout is not in the files.</summary>
        Public Sub BuildLayout(ByRef iType As Integer, ByRef sCommand As String, ByRef N As Integer, ByRef sRecords() As String, ByRef State As ButtonFactory.LayoutState)
        End Sub
    End Module

    Friend Module ComponentRecordParser ' codes 380 To 386, 389
        ''' <summary>Builds nothing: the layout is not in the files.</summary>
        Public Sub BuildLayout(ByRef iType As Integer, ByRef sCommand As String, ByRef N As Integer, ByRef sRecords() As String, ByRef State As ButtonFactory.LayoutState)
        End Sub
    End Module

    Friend Module SummaryRecordParser ' codes 390 To 392, 395, 396, 398, 399
        ''' <summary>Builds nothing: the layout is not in the files.</summary>
        Public Sub BuildLayout(ByRef iType As Integer, ByRef sCommand As String, ByRef N As Integer, ByRef sRecords() As String, ByRef State As ButtonFactory.LayoutState)
        End Sub
    End Module

End Namespace
