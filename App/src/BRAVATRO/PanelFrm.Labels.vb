' Fills the panel's Label1 captions from values stored in Records, for four ProcIdNum values. Four
' inputs are read from Records 1 to 4 and summed in two pairings. Each sum's share of the grand
' total, a difference and a ratio of shares, and B over C are then formatted as captions. Number
' patterns and fallback captions come from Charting.StringTable2 by numeric id. ProcIdNum, Records
' and Label1 must be populated before Set_Labels runs, and it writes nothing but Label1 text.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Imports System.Math

Namespace BRAVATRO
Partial Public NotInheritable Class PanelFrm
    Inherits System.Windows.Forms.Form

    Private Sub Set_Labels()

		' Any other ProcIdNum leaves every caption unchanged.
		Select Case ProcIdNum

            Case 339, 349, 350, 351

                Dim D11 As Double
                Dim D1x As Object
                Dim Dxx As Double
                Dim Dxx2 As Object
                Dim D1 As Double
                Dim D1_2 As String
                Dim D2 As Double
                Dim D2_2 As String
                Dim D3 As Double
                Dim D3_2 As Object
                Dim D1a As Double
                Dim D1a2 As String
                Dim D2a As Double
                Dim D2a2 As String
                Dim RelMort_1 As Double
                Dim RelMort1 As String
                Dim RelMort_2 As Double
                Dim RelMort2 As String
                Dim Risk_1 As Double
                Dim Risk1 As String
                Dim Var_Num As Integer
                Dim D3a As Double
                Dim D3a2 As Object
                Dim D4a As Double
                Dim D4a2 As Object
                Dim A As Double
                Dim A2 As String
                Dim B As Double
                Dim B2 As String
                Dim C As Double
                Dim C2 As String
                Dim Amiss As Double

                Dim Decimals As Integer

                ' Twelve places applies only to the six direct copies below; the derived values
                ' use string-table patterns instead.
                Decimals = 12

                ' A non-zero Records(108) value skips the whole block, so no caption is written.
                If Records(108).StrVarData(0) = 0 Then

                    Label1(14).Text = Charting.AppHelpers.FormatNumber2(Records(64).StrVarData(0), Decimals)
                    Label1(16).Text = Charting.AppHelpers.FormatNumber2(Records(65).StrVarData(0), Decimals)
                    Label1(10).Text = Charting.AppHelpers.FormatNumber2(Records(68).StrVarData(0), Decimals)
                    Label1(11).Text = Charting.AppHelpers.FormatNumber2(Records(69).StrVarData(0), Decimals)
                    Label1(8).Text = Charting.AppHelpers.FormatNumber2(Records(66).StrVarData(0), Decimals)
                    Label1(9).Text = Charting.AppHelpers.FormatNumber2(Records(67).StrVarData(0), Decimals)

                    Var_Num = 0

                    ' Abs makes all four inputs non-negative, so every sum below is at least zero
                    ' and D3 is zero only when all four are zero.
                    A = Abs(Charting.MathHelper.ReadDouble(Records(1).StrVarData(0)))
                    B = Abs(Charting.MathHelper.ReadDouble(Records(2).StrVarData(0)))
                    C = Abs(Charting.MathHelper.ReadDouble(Records(3).StrVarData(0)))
                    Amiss = Abs(Charting.MathHelper.ReadDouble(Records(4).StrVarData(0)))

                    ' D1 and D2 pair A with B and C with Amiss, while D11 and Dxx regroup the same
                    ' values as A with C and B with Amiss, so both pairings add up to D3. Example:
                    ' A=10, B=20, C=30, Amiss=40 gives D1=30, D2=70, D11=40, Dxx=60 and D3=100.
                    D1 = A + B : D2 = C + Amiss : D3 = D1 + D2

                    D11 = A + C : Dxx = B + Amiss

                    ' The guards avoid dividing by zero; because inputs are non-negative, a
                    ' positive part implies D3 is positive. With the example the shares are 0.3,
                    ' 0.7, 0.4 and 0.6.
                    If D1 > 0 Then D1a = D1 / D3 Else D1a = 0

                    If D2 > 0 Then D2a = D2 / D3 Else D2a = 0

                    If D11 > 0 Then D3a = D11 / D3 Else D3a = 0

                    If Dxx > 0 Then D4a = Dxx / D3 Else D4a = 0

                    ' RelMort_1 reduces to (B - C) / D3, and RelMort_2 to (A + B) / (A + C);
                    ' -1.7E+308 marks the ratio as undefined when A + C is zero. Example: 0.3 -
                    ' 0.4 = -0.1 and 0.3 / 0.4 = 0.75.
                    RelMort_1 = D1a - D3a : If D3a > 0 Then RelMort_2 = D1a / D3a Else RelMort_2 = -1.7E+308

                    ' Same sentinel when C is zero; the example gives 20 / 30, about 0.667.
                    If C > 0 Then Risk_1 = B / C Else Risk_1 = -1.7E+308

                    ' Sums use pattern 166492, while shares and measures below use pattern 402427.
                    D1x = Charting.FormatHelpers.FormatNumber(D11, Charting.StringTable2.GetText(166492))
                    Dxx2 = Charting.FormatHelpers.FormatNumber(Dxx, Charting.StringTable2.GetText(166492))
                    D3_2 = Charting.FormatHelpers.FormatNumber(D3, Charting.StringTable2.GetText(166492))
                    D1_2 = Charting.FormatHelpers.FormatNumber(D1, Charting.StringTable2.GetText(166492))
                    A2 = Charting.FormatHelpers.FormatNumber(A, Charting.StringTable2.GetText(166492))
                    D2_2 = Charting.FormatHelpers.FormatNumber(D2, Charting.StringTable2.GetText(166492))
                    C2 = Charting.FormatHelpers.FormatNumber(C, Charting.StringTable2.GetText(166492))
                    B2 = Charting.FormatHelpers.FormatNumber(B, Charting.StringTable2.GetText(166492))

                    D1a2 = Charting.FormatHelpers.FormatNumber(D1a, Charting.StringTable2.GetText(402427))
                    D2a2 = Charting.FormatHelpers.FormatNumber(D2a, Charting.StringTable2.GetText(402427))
                    D3a2 = Charting.FormatHelpers.FormatNumber(D3a, Charting.StringTable2.GetText(402427))
                    D4a2 = Charting.FormatHelpers.FormatNumber(D4a, Charting.StringTable2.GetText(402427))
                    RelMort1 = Charting.FormatHelpers.FormatNumber(RelMort_1, Charting.StringTable2.GetText(402427))

                    ' A sentinel is shown as caption 402438 instead of being formatted as a huge
                    ' negative number.
                    If RelMort_2 <> -1.7E+308 Then RelMort2 = Charting.FormatHelpers.FormatNumber(RelMort_2, Charting.StringTable2.GetText(402427)) Else RelMort2 = Charting.StringTable2.GetText(402438)
                    If Risk_1 <> -1.7E+308 Then Risk1 = Charting.FormatHelpers.FormatNumber(Risk_1, Charting.StringTable2.GetText(402427)) Else Risk1 = Charting.StringTable2.GetText(402438)

                    Label1(12).Text = D1_2
                    Label1(13).Text = D2_2

                    Label1(27).Text = D1x
                    Label1(37).Text = Dxx2
                    Label1(38).Text = D3_2

                    ' With D3 at zero every share is zero, so the four share labels get fallback
                    ' captions, and Var_Num counts each one, ending at 4.
                    If D3 > 0 Then
                        Label1(140).Text = D1a2 & Charting.StringTable2.GetText(402868)
                        Label1(141).Text = D2a2
                        Label1(52).Text = D3a2 & Charting.StringTable2.GetText(402879)
                        Label1(53).Text = D4a2
                    Else
                        Label1(140).Text = Charting.StringTable2.GetText(402890)
                        Var_Num = Var_Num + 1
                        Label1(141).Text = Charting.StringTable2.GetText(402438)
                        Var_Num = Var_Num + 1
                        Label1(52).Text = Charting.StringTable2.GetText(402919)
                        Var_Num = Var_Num + 1
                        Label1(53).Text = Charting.StringTable2.GetText(402438)
                        Var_Num = Var_Num + 1
                    End If

                    ' Var_Num is either 0 or 4 here; any fallback replaces all three summary
                    ' captions with fixed texts, otherwise each prefix caption is joined to its
                    ' formatted measure.
                    If Var_Num > 0 Then
                        Label1(128).Text = Charting.StringTable2.GetText(402552)
                        Label1(223).Text = Charting.StringTable2.GetText(402615)
                        Label1(224).Text = Charting.StringTable2.GetText(402664)
                    Else : Label1(128).Text = Charting.StringTable2.GetText(402723) & RelMort1
                        Label1(223).Text = Charting.StringTable2.GetText(402770) & RelMort2
                        Label1(224).Text = Charting.StringTable2.GetText(402803) & Risk1
                    End If
                End If
        End Select
	End Sub
End Class
End Namespace
