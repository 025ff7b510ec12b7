Public Module ReportLayout

    ''' <summary>The arguments the program was started with, split as the shell splits them.</summary>
    Public Class CommandLoader
        Public ReadOnly Arguments As New List(Of String)

        Public Sub New(ByVal commandLine As String)
            Dim current As New System.Text.StringBuilder()
            Dim quoted As Boolean = False
            Dim hasArgument As Boolean = False
            For Each c As Char In If(commandLine, "")
                If c = """"c Then
                    quoted = Not quoted
                    hasArgument = True
                ElseIf Char.IsWhiteSpace(c) AndAlso Not quoted Then
                    If hasArgument Then Arguments.Add(current.ToString())
                    current.Clear()
                    hasArgument = False
                Else
                    current.Append(c)
                    hasArgument = True
                End If
            Next
            If hasArgument Then Arguments.Add(current.ToString())
        End Sub
    End Class

End Module
