' Three independent routines: one finds the factor whose first-row text ends in a marker string,
' one does piecewise-linear lookup in an ascending table, and one derives a mode, a kind and a
' status string from the first values of two variables. They share no state. All inputs and
' results pass through ByRef parameters, and -1.7E+308 is returned as an out-of-range marker.
Imports Microsoft.VisualBasic.CompilerServices

Namespace Charting
Module FactorSelection
    ''' <summary>
    ''' Every factor gets a type. A factor stays Text when its trimmed first-row text is longer than
    ''' four characters and ends in the marker; every other factor becomes Numeric. When several
    ''' factors match, VarNo, Mode and Position describe the last match, and Mode is 2 when that
    ''' match is the last factor, else 1.
    ''' </summary>
    Public Sub FindSelectedFactor(ByRef NumberOfFactors As Int32, ByRef Factors() As StatisticalTypes.FactorType, ByRef Mode As Int32, ByRef Position As Int32, ByRef VarNo As Int32, ByRef Message As String)
        Dim Found As Int32 = 0
        Dim Ir As Int32
        Dim Txt As String
        For Ir = 1 To NumberOfFactors
            Factors(Ir).Var.InternalType = BRAVATRO.Enums._InternalType.Text
            Factors(Ir).Var.Row = 1
            Txt = Trim(CStr(NewLateBinding.LateGet(Nothing, GetType(Strings), StringTable2.GetText(291663), New Object() {ExportHelpers.GetRowValue(Factors(Ir).Var)}, Nothing, Nothing, Nothing)))
            If Len(Txt) > 4 Then
                If Right(Txt, 4) = StringTable2.GetText(1021120) Then
                    VarNo = Factors(Ir).Var.VarNo
                    If Ir = NumberOfFactors Then
                        Mode = 2
                    Else
                        Mode = 1
                    End If
                    Position = Ir
                    Found += 1
                Else
                    Factors(Ir).Var.InternalType = BRAVATRO.Enums._InternalType.Numeric
                End If
            Else
                Factors(Ir).Var.InternalType = BRAVATRO.Enums._InternalType.Numeric
            End If
        Next Ir
        ' Exactly one match leaves Message as the caller passed it. No match or several matches
        ' set an error text.
        Select Case Found
            Case 0
                Message = StringTable2.GetText(1021129)
            Case 1
            Case Else
                Message = StringTable2.GetText(1021236)
        End Select
    End Sub

    ''' <summary>
    ''' Xs(1..Count) must be ascending. The start guess assumes even spacing, and the loop walks
    ''' from there. For Xs 0,10,20,30 and Value 15, Position is 1.5 and Lo starts at 3. Lo then
    ''' steps back to 2, and the result is Ys(2) plus half of Ys(3)-Ys(2).
    ''' </summary>
    Public Function InterpolateValue(ByRef Value As Double, ByRef Count As Int32, ByRef Xs() As Double, ByRef Ys() As Double) As Double
        Dim Done As Int32
        Dim Position As Double
        Dim Lo As Int32, Hi As Int32
        Dim Result As Double
        If Value = Xs(1) Then
            Result = Ys(1)
        ElseIf Value < Xs(1) Then
            Result = -1.7E+308
        ElseIf Value = Xs(Count) Then
            Result = Ys(Count)
        ElseIf Value > Xs(Count) Then
            Result = -1.7E+308
        Else
            Position = (Value - Xs(1)) / ((Xs(Count) - Xs(1)) / (Count - 1))
            Lo = CInt(-Fix(-Position) + 1)
            Hi = Lo + 1
            Done = 0
            Do While Done <> 1
                If Value >= Xs(Lo) And Value < Xs(Hi) Then
                    Done = 1
                    Result = (Ys(Hi) - Ys(Lo)) / (Xs(Hi) - Xs(Lo)) * (Value - Xs(Lo)) + Ys(Lo)
                ElseIf Value < Xs(Lo) Then
                    Hi = Lo
                    Lo = Lo - 1
                ElseIf Value > Xs(Hi) Then
                    Lo = Hi
                    Hi = Hi + 1
                Else
                    Done = 1
                    Result = Ys(Hi)
                End If
            Loop
        End If
        InterpolateValue = Result
    End Function

    ''' <summary>
    ''' Mode becomes 0 when the first value of Vars(Index1) is 1, and 2 otherwise, which includes
    ''' any Index1 of 0 or below. Kind 3 gives ten '#' signs, a text and two zeros. A negative Kind
    ''' makes the String constructor throw.
    ''' </summary>
    Public Sub BuildStatusMessage(ByRef Index1 As Int32, ByRef Index2 As Int32, ByRef Vars() As PlotData.VariableInfo, ByRef Mode As Int32, ByRef Kind As Int32, ByRef Message As String)
        If Index1 > 0 Then
            Mode = CInt(Vars(Index1).Values(0))
        Else
            Mode = 0
        End If
        If Mode = 1 Then
            Mode = 0
        Else
            Mode = 2
        End If
        Kind = CInt(Vars(Index2).Values(0))
        Select Case Kind
            Case 0
                If Mode = 2 Then
                    Message = StringTable2.GetText(166492)
                Else
                    Message = StringTable2.GetText(2547)
                End If
            Case 1
                Message = New String("#"c, 10) & StringTable2.GetText(5584)
            Case Else
                Message = New String("#"c, 10) & StringTable2.GetText(381671) & New String("0"c, Kind - 1)
        End Select
    End Sub
End Module
End Namespace
