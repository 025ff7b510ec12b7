Namespace Charting
Partial Module MacroRecorder

    ''' <summary>Records the opening of a procedure panel (the caller passes the procedure id negated), as any command.</summary>
    Public Sub RecordProcedure(ByVal command As Integer)
        RecordCommand(command)
    End Sub

    ''' <summary>Records a panel's file command (8000 plus the procedure id for an opened file, 7000 plus it for an export), as any command.</summary>
    Public Sub SendCommand(ByVal command As Integer)
        RecordCommand(command)
    End Sub

End Module
End Namespace
