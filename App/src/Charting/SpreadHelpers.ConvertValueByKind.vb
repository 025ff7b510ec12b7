Namespace Charting
    Partial Friend Module SpreadHelpers

        ''' <summary>
        ''' Kinds other than the three listed return value unchanged. A value equal to -1.7E+308
        ''' becomes Nothing, and so does an empty string in Ascending2 and Text2. An exception
        ''' returns value as text.
        ''' </summary>
        Public Function ConvertValueByKind(ByVal value As Object, ByVal kind As ValueModule.DataKind) As Object
            Try
                Select Case kind
                    Case ValueModule.DataKind.Ascending2
                        If IsNumeric(value) Then
                            value = CDbl(value)
                            If value = -1.7E+308 Then value = Nothing

                        Else

                            If InStr(CStr(value), ReportSettings.PercentSign) > 0 Then
                                ' ParseNumericValue is called with returnMissing False, so
                                ' unparsable text comes back as the original text.
                                value = ParseNumericValue(CStr(value), False)
                            Else
                                value = CStr(value)
                                If value = "" Then value = Nothing
                            End If

                        End If

                    Case ValueModule.DataKind.Text2
                        If IsNumeric(value) Then
                            If CDbl(value) = -1.7E+308 Then
                                value = Nothing
                            Else
                                ' Numbers are kept in their text form, so this kind yields strings
                                ' or Nothing.
                                value = CStr(value)
                            End If

                        Else
                            value = CStr(value)
                            If value = "" Then value = Nothing
                        End If

                    Case ValueModule.DataKind.Date2
                        ' Strings are tested as numbers before date text, and other types are
                        ' tested as dates first. A numeric string is read as an OLE Automation
                        ' date, so "1.5" is one and a half days after its base date. A number
                        ' outside the OLE Automation range leaves value unchanged.
                        Select Case VarType(value)
                            Case VariantType.String
                                If IsNumeric(value) Then
                                    If CDbl(value) = -1.7E+308 Then
                                        value = Nothing
                                    Else
                                        Try
                                            value = Date.FromOADate(CDbl(value))
                                        Catch ex As Exception
                                        End Try
                                    End If
                                ElseIf ExportHelpers.IsDateText(value) Then
                                    value = CDate(value)
                                End If

                            Case Else
                                If ExportHelpers.IsDateText(value) Then
                                    value = CDate(value)
                                ElseIf IsNumeric(value) Then
                                    If CDbl(value) = -1.7E+308 Then
                                        value = Nothing
                                    Else
                                        Try
                                            value = Date.FromOADate(CDbl(value))
                                        Catch ex As Exception
                                        End Try
                                    End If
                                End If
                        End Select


                End Select

            Catch ex As Exception
                value = CStr(value)
            End Try
            Return value
        End Function

        ''' <summary>
        ''' When the stripped text is numeric, the result is always that number divided by 100,
        ''' whether or not a percent sign was removed: "12.5%" gives 0.125 and "50" gives 0.5.
        ''' </summary>
        Public Function ParseNumericValue(ByVal text As String, ByVal returnMissing As Boolean) As Object
            Dim numberText As String = ExportHelpers.StripParenthesizedText(text)

            Try
                If numberText.Length > 0 Then
                    ' Only one percent sign is removed, at the end or the start. If the text
                    ' begins with this character and a percent sign follows it, the percent sign
                    ' is dropped and the character kept. Otherwise just the character is dropped.
                    If Right(numberText, 1) = ReportSettings.PercentSign Then
                        numberText = Left(numberText, numberText.Length - 1)
                    ElseIf Left(numberText, 1) = ReportSettings.PercentSign Then
                        numberText = Right(numberText, numberText.Length - 1)

                    ElseIf Left(numberText, 1) = StringTable2.GetText(
                        171998) Then
                        numberText = Right(numberText, numberText.Length - 1)
                        If Left(numberText, 1) = ReportSettings.PercentSign Then
                            numberText = StringTable2.GetText(
                                171998) + Right(numberText, numberText.Length - 1)
                        End If
                    End If

                    If IsNumeric(numberText) Then
                        ParseNumericValue = CDbl(numberText) / 100
                    ElseIf returnMissing Then
                        ParseNumericValue = -1.7E+308
                    Else
                        ' Non-numeric text is returned as passed in, before stripping, and an
                        ' empty result becomes Nothing.
                        ParseNumericValue = text
                        If ParseNumericValue = "" Then ParseNumericValue = Nothing
                    End If
                Else
                    ParseNumericValue = Nothing
                End If

            Catch ex As Exception
                ParseNumericValue = Nothing
            End Try

            ' With returnMissing, every non-numeric or Nothing result, including one from the
            ' Catch, becomes -1.7E+308.
            If returnMissing Then
                If IsNumeric(ParseNumericValue) = False Then ParseNumericValue = _
                    -1.7E+308
                If ParseNumericValue = Nothing Then ParseNumericValue = _
                    -1.7E+308
            End If

        End Function

    End Module
End Namespace
