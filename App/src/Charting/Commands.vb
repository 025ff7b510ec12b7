Namespace Charting
''' <summary>
''' The help commands of the program's windows: a help topic is a document in the program's
''' folder, opened with the program the system has for it. A topic with no document opens nothing.
''' </summary>
Partial Module Commands

    ''' <summary>Which help of a procedure is asked for: its own page, its document or its chapter.</summary>
    Public Enum CommandKind
        Procedure = 0
        Document = 1
        Chapter = 2
    End Enum

    ''' <summary>Opens the help document of topic; page is the page the caller wants (the document opens at its start).</summary>
    Public Sub DoHelpSystem(ByVal topic As String, ByVal page As Integer)
        If Trim(topic) = "" Then Exit Sub
        Dim path As String = System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, topic)
        If Not System.IO.File.Exists(path) Then Exit Sub
        System.Diagnostics.Process.Start(path)
    End Sub

    ''' <summary>The same call as DoHelpSystem.</summary>
    Public Sub ShowHelpTopic(ByVal topic As String, ByVal page As Integer)
        DoHelpSystem(topic, page)
    End Sub

    ''' <summary>Opens the help of procedure procId: its document page, or its chapter page.</summary>
    Public Sub OpenHelpTopic(ByVal procId As Integer, ByVal kind As CommandKind)
        With ReportSettings.Entries(procId)
            DoHelpSystem(.ProcName, If(kind = CommandKind.Chapter, .ChapterPage, .DocumentPage))
        End With
    End Sub

    ''' <summary>The same call as OpenHelpTopic.</summary>
    Public Sub ShowHelp(ByVal procId As Integer, ByVal kind As CommandKind)
        OpenHelpTopic(procId, kind)
    End Sub

End Module
End Namespace
