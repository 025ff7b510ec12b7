Namespace Charting
    Partial Module FormulaHelpers

        ''' <summary>
        ''' Applies the operator or function Token to the value stack EvalStack, whose next free
        ''' slot is StackPos. FuncPos becomes the token's entry of the tables LoadFunctions fills
        ''' (its first character's place in ReportSettings.SymbolChars). A binary operator takes the
        ''' two top values, the lower one as its left operand, and leaves its result in the lower
        ''' slot; a function replaces the top value. The missing-value marker -1.7E+308 carries
        ''' through arithmetic and functions, and a result out of range or outside a function's
        ''' domain is missing. Comparisons take text and dates as CoerceOperandPair makes them
        ''' comparable and give 1 or 0 (0 when a value is missing), as and/or do. A token with no
        ''' entry sets ErrorText.
        ''' </summary>
        Sub EvaluateFunction(ByRef FuncPos As Integer, ByRef Arg1 As Object, ByRef Arg2 As Object, ByRef Arg3 As Object, ByRef Arg4 As Object, ByRef ArgCount As Integer, ByRef PostfixIndex As Integer, ByRef Postfix() As String, ByRef EvalStack() As Object, ByRef StackPos As Integer, ByRef Token As String, ByRef ErrorText As String, ByRef ColumnValues() As Object, ByRef Flag As Integer)
            Dim rhs, lhs, result As Double
            FuncPos = InStr(ReportSettings.SymbolChars, Left(Token, 1))
            If FuncPos = 0 Then
                ErrorText = ReportSettings.Messages(533) & StringTable2.GetText(50052) & Token & StringTable2.GetText(50052) & ReportSettings.Messages(534)
                Exit Sub
            End If
            Dim operation As Integer = EntryOperations(FuncPos)
            Flag = 0
            Select Case operation
                Case 3, 4, 5, 22, 23, 24
                    ' Arg1 is the right operand, Arg2 the left one.
                    CoerceOperandPair(StackPos, Arg1, Arg2, EvalStack, Flag)
                    Dim holds As Boolean = False
                    If Flag = 0 Then
                        Select Case operation
                            Case 3 : holds = (Arg2 = Arg1)
                            Case 4 : holds = (Arg2 < Arg1)
                            Case 5 : holds = (Arg2 > Arg1)
                            Case 22 : holds = (Arg2 <= Arg1)
                            Case 23 : holds = (Arg2 >= Arg1)
                            Case 24 : holds = (Arg2 <> Arg1)
                        End Select
                    End If
                    EvalStack(StackPos - 1) = If(holds, 1.0#, 0.0#)
                    Exit Sub
                Case 6 To 11, 45, 46
                    CheckMissingTwoNumbers(StackPos, Arg1, Arg2, EvalStack, Flag, rhs, lhs, result)
                    If Flag = 0 Then
                        Select Case operation
                            Case 6 : result = lhs ^ rhs
                            Case 7 : result = lhs * rhs
                            Case 8 : If rhs <> 0.0# Then result = lhs / rhs
                            Case 9 : result = lhs + rhs
                            Case 10 : result = lhs - rhs
                            Case 11 : If Math.Abs(lhs) < 9.2E+18 AndAlso Math.Abs(rhs) < 9.2E+18 AndAlso CLng(rhs) <> 0 Then result = CLng(lhs) \ CLng(rhs)
                            Case 45 : result = If(lhs <> 0.0# And rhs <> 0.0#, 1.0#, 0.0#)
                            Case 46 : result = If(lhs <> 0.0# Or rhs <> 0.0#, 1.0#, 0.0#)
                        End Select
                    End If
                Case Else
                    Arg1 = EvalStack(StackPos - 1)
                    rhs = MathHelper.VarToNum(Arg1)
                    result = -1.7E+308
                    If rhs <> -1.7E+308 Then
                        Select Case operation
                            Case 12 : If rhs > 0.0# Then result = Math.Log10(rhs)
                            Case 13 : result = Math.Abs(rhs)
                            Case 14 : result = Math.Exp(rhs)
                            Case 15 : result = Math.Sin(rhs)
                            Case 16 : result = Math.Cos(rhs)
                            Case 17 : result = Math.Tan(rhs)
                            Case 18 : result = Math.Atan(rhs)
                            Case 19 : If rhs >= 0.0# Then result = Math.Sqrt(rhs)
                            Case 20 : result = Math.Sign(rhs)
                            Case 21 : result = Int(rhs)
                            Case 25 : If Math.Abs(rhs) <= 1.0# Then result = Math.Asin(rhs)
                            Case 26, 32 : If rhs > 0.0# Then result = Math.Log(rhs)
                            Case 27, 41 : result = MathHelper.NormalFunction(3, rhs)
                            Case 33 : If rhs >= 0.0# Then result = MathHelper.AngularTransform(rhs)
                            Case 34 : result = MathHelper2.GammaFunction(rhs)
                            Case 35 : result = MathHelper2.LogNormalFunction(rhs)
                            Case 36 : result = MathHelper2.NormalQuantile(rhs)
                            Case 37 : result = MathHelper2.LogNormalDensity(rhs)
                            Case 38 : If rhs > 0.0# Then result = MathHelper2.LogGamma(rhs)
                            Case 39 : result = MathHelper.NormalFunction(1, rhs)
                            Case 40 : result = MathHelper.NormalFunction(2, rhs)
                            Case 42 : result = MathHelper.NormalFunction(4, rhs)
                            Case 43 : result = MathHelper.NormalFunction(5, rhs)
                            Case 44 : result = MathHelper.NormalFunction(6, rhs)
                        End Select
                    End If
            End Select
            If Double.IsNaN(result) OrElse Double.IsInfinity(result) Then result = -1.7E+308
            EvalStack(StackPos - 1) = result
        End Sub

    End Module
End Namespace
