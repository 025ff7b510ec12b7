Namespace Charting

''' <summary>
''' Records the numbered commands the user runs in the data window while recording is on, and
''' reads a recorded command list back from a file.
''' </summary>
Partial Module MacroRecorder

    ''' <summary>True while commands are being recorded.</summary>
    Public IsRecording As Boolean

    ''' <summary>The commands recorded so far, in the order they ran.</summary>
    Public ReadOnly RecordedCommands As New List(Of Integer)

    ''' <summary>Adds the command to the recording when recording is on.</summary>
    Public Sub RecordCommand(ByVal command As Integer)
        If IsRecording Then RecordedCommands.Add(command)
    End Sub

    ''' <summary>A command that changes what the status line shows (filters and conditions): recorded like any other.</summary>
    Public Sub SetStatusLabel(ByVal command As Integer)
        RecordCommand(command)
    End Sub

    ''' <summary>Reads a recorded command list, one command number a line, in place of the current one.</summary>
    Public Sub OpenFile(ByVal fileName As String)
        RecordedCommands.Clear()
        For Each line As String In System.IO.File.ReadAllLines(fileName)
            Dim command As Integer
            If Integer.TryParse(line.Trim(), command) Then RecordedCommands.Add(command)
        Next
    End Sub

End Module
End Namespace
