Namespace Charting
Partial Friend NotInheritable Class ExpressionParser

    ''' <summary>
    ''' Reads a function name ending at the next "(" and replaces it with its code from
    ''' Tolerances.Functions, then adds it as a token. An unknown name sets _errorMessage and adds
    ''' no token.
    ''' </summary>
    Private Sub ReadFunctionCall()
        FileCount = InStr(Revision, DefaultLabel, "(")
        ReportFooter = Mid(DefaultLabel, Revision + 1, FileCount - Revision - 1)
        ' Leaves Revision on the "(" so that reading resumes at the first argument.
        Revision = Revision + Len(ReportFooter) + 1
        BufferOffset = 0
        For _searchIndex = 1 To Tolerances.NFUN
            If Tolerances.Functions(_searchIndex).Name = ReportFooter Then
                ReportFooter = Tolerances.Functions(_searchIndex).Code
                BufferOffset = _searchIndex
                Exit For
            End If
        Next
        If BufferOffset = 0 Then
            _errorMessage = Tolerances.MessageTable(533) + "'" + ReportFooter + "'" + Tolerances.MessageTable(534)
            Exit Sub
        End If
        'Test to see if we have function arguments with parens in them
        'This can only work with functions returning values
        '    and taking a fixed number of arguments
        If InStr("RORIRCRDBITBIDBTE", ReportFooter) > 0 Then
            ' MajorVersion is the paren depth, starting at 1 inside the call. The scan stops at
            ' the matching ")", and separators inside nested parens are not counted.
            BufferSize = 0 : WriteTimeout = Revision + 1 : MajorVersion = 1
            ContentType = DefaultLabel
            Do While MajorVersion > 0
                UserAlias = Mid(DefaultLabel, WriteTimeout, 1)
                If UserAlias = "(" Then MajorVersion = MajorVersion + 1
                If UserAlias = ")" Then MajorVersion = MajorVersion - 1
                If UserAlias = ValueModule.DefaultCode And MajorVersion = 1 Then BufferSize = BufferSize + 1
                ' ParseIntervalBounds adds ChecksumSeed to the count and returns in StatusCode
                ' where to resume. The -1 offsets the increment below.
                If UserAlias = "|" And MajorVersion = 1 Then
                    Checksum = WriteTimeout
                    FormulaHelpers.ParseIntervalBounds(ContentType, SocketTimeout, Checksum, ChecksumSeed, HeaderOffset, HeaderSize, StatusFlags, StatusCode, _errorMessage)
                    If _errorMessage > "" Then Exit Sub
                    BufferSize = BufferSize + ChecksumSeed
                    WriteTimeout = StatusCode - 1
                End If
                WriteTimeout = WriteTimeout + 1
            Loop
        End If
        ReserveCount = ReserveCount + 1
        ColumnNames(ReserveCount) = ReportFooter
        'add change col number if a ranging function is used
        If InStr("RORIRCRDBITBIDBTE", ReportFooter) > 0 Then
            ' For example, a code with two top-level separators becomes the code followed by "2".
            ColumnNames(ReserveCount) = ReportFooter & BufferSize
        End If
    End Sub

    ''' <summary>
    ''' ChannelCount is the next free stack slot and ReadTimeout the next free output slot.
    ''' </summary>
    Private Sub ToPostfix()
        ReserveCount = 1 : ReadTimeout = 1 : ChannelCount = 1 : StreamPosition = 1
        Do While ReserveCount <= FileIndex
            MimeType = ColumnNames(ReserveCount)
            EncodingName = FormulaHelpers.ClassifyOperator(MimeType)
            Select Case EncodingName
                Case ResourceStrings.GetString(513502), ResourceStrings.GetString(413405), ResourceStrings.GetString(413396)
                    'constants and cell refs should be printed immediately
                    TagNames(ReadTimeout) = MimeType
                    ReadTimeout = ReadTimeout + 1
                Case "("
                    'open parens go on the stack
                    ValueNames(ChannelCount) = MimeType
                    ChannelCount = ChannelCount + 1
                Case ")"
                    'close parens dumps the stack down to the next open paren
                    ChannelCount = ChannelCount - 1
                    If ChannelCount < 0 Then
                        Error 244
                    Else
                        Do Until ValueNames(ChannelCount) = "(" Or ValueNames(ChannelCount) = ValueModule.DefaultCode
                            TagNames(ReadTimeout) = ValueNames(ChannelCount)
                            ReadTimeout = ReadTimeout + 1
                            ChannelCount = ChannelCount - 1
                            If ChannelCount < 0 Then Error 244
                        Loop
                    End If
                ' A separator flushes the current argument. Unlike ")", it keeps the enclosing "("
                ' on the stack by advancing ChannelCount again, and the separator itself is
                ' neither output nor pushed.
                Case ValueModule.DefaultCode
                    'to fix range problem
                    ChannelCount = ChannelCount - 1
                    If ChannelCount < 0 Then
                        Error 244
                    Else
                        Do Until ValueNames(ChannelCount) = "(" Or ValueNames(ChannelCount) = ValueModule.DefaultCode
                            TagNames(ReadTimeout) = ValueNames(ChannelCount)
                            ReadTimeout = ReadTimeout + 1
                            ChannelCount = ChannelCount - 1
                            If ChannelCount < 0 Then Error 244
                        Loop
                        ChannelCount = ChannelCount + 1
                    End If
                Case Else
                    'occurs with range , or + or any other operator
                    PortNumber = ChannelCount - 1
                    If PortNumber < 1 Then PortNumber = 1
                    HostName = ValueNames(PortNumber)
                    ' Precedence is taken from the position of the operator's first character in
                    ' OperatorChars, so Functions entries must line up with that string. A
                    ' character not in it gives index 0.
                    SessionId = Tolerances.Functions(InStr(Tolerances.OperatorChars, Left(MimeType, 1))).Precedence
                    ' Equal precedence also pops, so operators of one level group left to right.
                    Do While Tolerances.Functions(InStr(Tolerances.OperatorChars, Left(HostName, 1))).Precedence >= SessionId And ChannelCount > 1 And HostName <> ")" And HostName <> "(" And HostName <> ValueModule.DefaultCode
                        TagNames(ReadTimeout) = HostName
                        ReadTimeout = ReadTimeout + 1
                        ChannelCount = ChannelCount - 1
                        If ChannelCount < 0 Then
                            Error 244
                        Else
                            HostName = ValueNames(ChannelCount)
                            PortNumber = ChannelCount - 1
                            If PortNumber < 1 Then PortNumber = 1
                            HostName = ValueNames(PortNumber)
                        End If
                    Loop
                    ValueNames(ChannelCount) = MimeType
                    ChannelCount = ChannelCount + 1
            End Select
            ReserveCount = ReserveCount + 1
        Loop
        ' Operators left on the stack are emitted, and leftover parens and separators are dropped.
        Do While ChannelCount > 0
            ChannelCount = ChannelCount - 1
            If ValueNames(ChannelCount) <> ")" And ValueNames(ChannelCount) <> "(" And ValueNames(ChannelCount) <> ValueModule.DefaultCode Then
                TagNames(ReadTimeout) = ValueNames(ChannelCount)
                ReadTimeout = ReadTimeout + 1
            End If
        Loop
        ' ReadTimeout is one past the last output, so 3 output tokens give ReadTimeout 4 and
        ' ReserveIndex 2.
        ReserveIndex = ReadTimeout - 2
    End Sub

    ''' <summary>
    ''' This appends to ReportFooter, so the caller must already have put the operand's first
    ''' character there.
    ''' </summary>
    Private Sub ReadOperand()
        ' in this routine, we parse a constant and put it in our token list
        Dim validChars As String
        validChars = ResourceStrings.GetString(171998) + Tolerances.Separator + ResourceStrings.GetString(523240)
        RetryCount = Len(DefaultLabel)
        ReportTitle = Mid(DefaultLabel, Revision + 1, 1)
        ' Past the end, Mid returns "" and InStr with an empty search string returns 1. The length
        ' check is therefore what ends the loop at the end of the text.
        Do While InStr(validChars, ReportTitle) > 0 And RetryCount >= Revision
            ReportFooter = ReportFooter + ReportTitle
            Revision = Revision + 1
            ' This character also pulls the following character into the constant, whether or not
            ' that character is valid.
            If ReportTitle = ResourceStrings.GetString(276859) Then
                ReportFooter = ReportFooter & Mid(DefaultLabel, Revision + 1, 1)
                Revision = Revision + 1
            End If
            ReportTitle = Mid(DefaultLabel, Revision + 1, 1)
        Loop
        Revision = Revision + 1
        ReserveCount = ReserveCount + 1
        ColumnNames(ReserveCount) = ReportFooter
        ' handle null constant
        If ColumnNames(ReserveCount) = Tolerances.Separator Then ColumnNames(ReserveCount) = Format(-1.7E+308)
    End Sub

    ''' <summary>
    ''' Separators and ")" are always single-character tokens. Any other operator absorbs following
    ''' "$", "!" and "&amp;" characters.
    ''' </summary>
    Private Sub ReadOperator()
        If ReportFooter <> ValueModule.DefaultCode And ReportFooter <> ")" Then
            ReportTitle = Mid(DefaultLabel, Revision + 1, 1)
            Do While ReportTitle = "$" Or ReportTitle = "!" Or ReportTitle = "&"
                ' The same character twice in a row sets _errorMessage and adds no token.
                If ReportFooter = ReportTitle Then
                    _errorMessage = Tolerances.MessageTable(494) + "'" + ReportTitle + "' cannot precede a space"
                    Exit Sub
                Else
                    ReportFooter = ReportFooter + ReportTitle
                    Revision = Revision + 1
                    ReportTitle = Mid(DefaultLabel, Revision + 1, 1)
                End If
            Loop
            'convert possible multiple operators
            If ReportFooter = ResourceStrings.GetString(523268) Or ReportFooter = ">=" Then
                ReportFooter = ResourceStrings.GetString(523273)
            ElseIf ReportFooter = ResourceStrings.GetString(523276) Or ReportFooter = "=>" Then
                ReportFooter = ResourceStrings.GetString(175841)
                'convert < > to <>
            ElseIf ReportFooter = ResourceStrings.GetString(523281) Or ReportFooter = "><" Then
                ReportFooter = ResourceStrings.GetString(523286)
            ElseIf Len(ReportFooter) > 1 Then
                _errorMessage = Tolerances.MessageTable(495)
                Exit Sub
            End If
        End If
        Revision = Revision + 1
        ReserveCount = ReserveCount + 1
        ColumnNames(ReserveCount) = ReportFooter
    End Sub

End Class
End Namespace
