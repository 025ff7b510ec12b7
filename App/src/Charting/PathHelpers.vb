Namespace Charting
Module PathHelpers

#Region "Load and General  Files"

    ''' <summary>
    ''' Only mode 0 changes anything; any other mode returns text unchanged. Text of 8 or fewer
    ''' characters is also returned as is, even if it starts with a matching code.
    ''' </summary>
    Public Function NormalizePathPrefix(ByRef mode As Int32, ByRef text As String) As String
        Rem 'GET REFERENCE FROM BIB BASE
        'check for special code
        Dim textLength As Int32
        textLength = Len(text)
        NormalizePathPrefix = text
        Select Case mode
            Case 0

                If textLength > 8 Then
                    ' The 3-character and 13-character prefixes are compared in upper case. If one
                    ' matches, it is cut off and a replacement is put in front. For example, 12
                    ' characters with a matching 3-character prefix leave 9 characters, which then
                    ' get NewLineText in front.
                    If UCase(Left(text, 3)) = StringTable2.GetText(1216593) Then
                        NormalizePathPrefix = Right(text, textLength - 3)
                        NormalizePathPrefix = ReportSettings.NewLineText & NormalizePathPrefix
                    ElseIf UCase(Left(text, 13)) = StringTable2.GetText(1216600) Then
                        NormalizePathPrefix = Right(text, textLength - 13)
                        NormalizePathPrefix = ReportSettings.ReferencePrefix & StringTable2.GetText(148695) & ReportSettings.ReferenceSeparator & NormalizePathPrefix
                    End If
                End If

        End Select

    End Function

    Public Function ReadFileContent(ByRef fileName As String, ByRef errorMessage As String) As String
        Rem 'READING NOTES FROM A FILE USED WHEN SETTING A REFERENCE
        Dim fileNumber As Int32
        Dim content As String
        Dim filePath As String
        ' A name containing either table text is used as given. Any other name is treated as
        ' relative to the folder of the first report layout.
        If InStr(fileName, StringTable2.GetText(148695), vbBinaryCompare) Or InStr(fileName, StringTable2.GetText(175667), vbBinaryCompare) Then
            filePath = fileName
        Else
            content = FileHelpers.GetParentPath(ReportSettings.ReportLayout.Name(0))
            filePath = content & fileName
        End If
        If Not FileHelpers.FileExists(filePath) Then
            ReadFileContent = ""
            ' errorMessage is only set when the file is missing. A successful read leaves it
            ' untouched.
            errorMessage = StringTable2.GetText(264891)
        Else
            fileNumber = FreeFile()
            FileOpen(fileNumber, filePath, OpenMode.Input, OpenAccess.Default, OpenShare.Default, 1024)
            filePath = ""
            content = ""

            Do While Not EOF(fileNumber)
                Dim character As String = InputString(fileNumber, 1)

                ' Characters matching either table entry are dropped. All others are kept in file
                ' order.
                If character = StringTable2.GetText(313260) Or character = StringTable2.GetText(175664) Then Continue Do
                content = content & character
            Loop
            FileClose(fileNumber)


            ReadFileContent = content
            content = ""
        End If
    End Function

#End Region

End Module
End Namespace
