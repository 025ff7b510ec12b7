Imports System.Collections.Generic

Namespace Charting
''' <summary>
''' The model-formula strings of ModelFitter.ParseModelFormula. A model is a sum of terms joined
''' by the term separator (text 181242); a term's variables are joined by text 181313 (their
''' product). Text 272517 between two parts crosses them fully (A, B and A with B), text 521985
''' followed by a number keeps the full crossing of what stands before it up to that many
''' variables per term, and the three bracket pairs (texts 37187/36886, 268984/175684,
''' 268981/177008) group. Every operator is compared as the string the table gives for its number.
''' </summary>
Module ModelStringOps

    Private Enum Tok
        Name
        Plus
        Star
        Bar
        At
        Open
        Close
    End Enum

    Private Function Operators() As KeyValuePair(Of String, Tok)()
        Dim list As New List(Of KeyValuePair(Of String, Tok)) From {
            New KeyValuePair(Of String, Tok)(StringTable2.GetText(181242), Tok.Plus),
            New KeyValuePair(Of String, Tok)(StringTable2.GetText(181313), Tok.Star),
            New KeyValuePair(Of String, Tok)(StringTable2.GetText(272517), Tok.Bar),
            New KeyValuePair(Of String, Tok)(StringTable2.GetText(521985), Tok.At)}
        For Each n In New Integer() {37187, 268984, 268981}
            list.Add(New KeyValuePair(Of String, Tok)(StringTable2.GetText(n), Tok.Open))
        Next
        For Each n In New Integer() {36886, 175684, 177008}
            list.Add(New KeyValuePair(Of String, Tok)(StringTable2.GetText(n), Tok.Close))
        Next
        ' The longest operator is tried first, so one that begins another is not taken for it.
        list.RemoveAll(Function(p) String.IsNullOrEmpty(p.Key))
        list.Sort(Function(p, q) q.Key.Length.CompareTo(p.Key.Length))
        Return list.ToArray()
    End Function

    ' The model as operators and names (a name is the text between two operators).
    Private Function Tokenize(ByVal model As String, ByRef kinds As List(Of Tok), ByRef texts As List(Of String)) As Boolean
        Dim ops = Operators()
        kinds = New List(Of Tok) : texts = New List(Of String)
        Dim name As New System.Text.StringBuilder
        Dim i As Integer = 0
        Do While i < model.Length
            Dim found As Boolean = False
            For Each op In ops
                If String.CompareOrdinal(model, i, op.Key, 0, op.Key.Length) = 0 Then
                    If name.Length > 0 Then kinds.Add(Tok.Name) : texts.Add(name.ToString()) : name.Clear()
                    kinds.Add(op.Value) : texts.Add(op.Key)
                    i += op.Key.Length
                    found = True
                    Exit For
                End If
            Next
            If Not found Then
                name.Append(model(i))
                i += 1
            End If
        Loop
        If name.Length > 0 Then kinds.Add(Tok.Name) : texts.Add(name.ToString())
        Return True
    End Function

    ' Reads the model into its terms (each a list of variable names), expanding brackets,
    ' products, crossings and order limits. Returns False on a malformed model.
    Private Class TermReader
        Public Kinds As List(Of Tok)
        Public Texts As List(Of String)
        Public Pos As Integer
        Public MaxOrder As Integer
        Public Failed As Boolean

        Private Function Peek() As Tok?
            If Pos < Kinds.Count Then Return Kinds(Pos)
            Return Nothing
        End Function

        Public Function ReadSum() As List(Of List(Of String))
            Dim terms = ReadCross()
            Do While Peek() = Tok.Plus
                Pos += 1
                terms.AddRange(ReadCross())
            Loop
            Return terms
        End Function

        Private Function ReadCross() As List(Of List(Of String))
            Dim left = ReadAtom(True)
            Do
                Select Case Peek()
                    Case Tok.Star
                        Pos += 1
                        left = Product(left, ReadAtom(False))
                    Case Tok.Bar
                        Pos += 1
                        Dim right = ReadAtom(False)
                        Dim both = Product(left, right)
                        left.AddRange(right)
                        left.AddRange(both)
                    Case Tok.At
                        Pos += 1
                        Dim order As Integer
                        If Peek() = Tok.Name AndAlso Integer.TryParse(Texts(Pos), order) AndAlso order > 0 Then
                            Pos += 1
                            left = FullCross(left, order)
                        Else
                            Failed = True
                        End If
                    Case Else
                        Return left
                End Select
            Loop Until Failed
            Return left
        End Function

        ' A name, a bracketed sum, or nothing where a sum may have an empty part (A++B).
        Private Function ReadAtom(ByVal mayBeEmpty As Boolean) As List(Of List(Of String))
            Dim result As New List(Of List(Of String))
            Select Case Peek()
                Case Tok.Name
                    result.Add(New List(Of String) From {Texts(Pos)})
                    Pos += 1
                Case Tok.Open
                    Pos += 1
                    result = ReadSum()
                    If Peek() = Tok.Close Then Pos += 1 Else Failed = True
                Case Else
                    If Not (mayBeEmpty AndAlso (Peek() Is Nothing OrElse Peek() = Tok.Plus OrElse Peek() = Tok.Close)) Then Failed = True
            End Select
            Return result
        End Function

        ' Each term of a with each term of b; terms beyond MaxOrder variables are dropped.
        Private Function Product(ByVal a As List(Of List(Of String)), ByVal b As List(Of List(Of String))) As List(Of List(Of String))
            Dim result As New List(Of List(Of String))
            For Each s In a
                For Each t In b
                    If s.Count + t.Count <= MaxOrder Then
                        Dim u As New List(Of String)(s)
                        u.AddRange(t)
                        result.Add(u)
                    End If
                Next
            Next
            Return result
        End Function

        ' All products of one or more of the terms, up to order variables per term.
        Private Function FullCross(ByVal terms As List(Of List(Of String)), ByVal order As Integer) As List(Of List(Of String))
            Dim result As New List(Of List(Of String))
            For Each t In terms
                Dim grown As New List(Of List(Of String))
                For Each s In result
                    If s.Count + t.Count <= Math.Min(order, MaxOrder) Then
                        Dim u As New List(Of String)(s)
                        u.AddRange(t)
                        grown.Add(u)
                    End If
                Next
                If t.Count <= order Then result.Add(t)
                result.AddRange(grown)
            Next
            Return result
        End Function
    End Class

    Private Function ReadTerms(ByVal model As String, ByVal maxOrder As Integer, ByRef terms As List(Of List(Of String))) As Boolean
        Dim reader As New TermReader With {.MaxOrder = If(maxOrder > 0, maxOrder, 10000)}
        Tokenize(model, reader.Kinds, reader.Texts)
        terms = reader.ReadSum()
        Return Not reader.Failed AndAlso reader.Pos = reader.Kinds.Count
    End Function

    Private Function JoinTerms(ByVal terms As List(Of List(Of String))) As String
        Dim parts As New List(Of String)
        For Each t In terms
            parts.Add(String.Join(StringTable2.GetText(181313), t))
        Next
        Return String.Join(StringTable2.GetText(181242), parts)
    End Function

    ''' <summary>
    ''' Checks the model (brackets that balance, an operand on each side of every operator) and
    ''' writes its crossings and order limits out as a sum of products. K0 is -1 for a model
    ''' without any variable, else 1. On an error FormError is set and the model is returned as
    ''' it came.
    ''' </summary>
    Public Function Mlr_CheckCodeModel(ByVal model As String, ByVal maxOrder As Integer, ByRef K0 As Integer, ByRef FormError As String) As String
        Dim terms As List(Of List(Of String)) = Nothing
        If Not FormulaHelpers.IsBalancedExpression(model, False) OrElse Not ReadTerms(model, maxOrder, terms) Then
            FormError = StringTable2.GetText(524567)
            Return model
        End If
        K0 = If(terms.Count = 0, -1, 1)
        Return JoinTerms(terms)
    End Function

    ''' <summary>
    ''' Drops the brackets that group nothing: those around a single name or product, and those
    ''' around a sum that no product operator touches. Innermost pairs go first.
    ''' </summary>
    Public Function Parse_RemoveParens(ByVal model As String) As String
        Dim kinds As List(Of Tok) = Nothing, texts As List(Of String) = Nothing
        Tokenize(model, kinds, texts)
        Dim changed As Boolean = True
        Do While changed
            changed = False
            Dim open As Integer = -1
            For i As Integer = 0 To kinds.Count - 1
                If kinds(i) = Tok.Open Then
                    open = i
                ElseIf kinds(i) = Tok.Close AndAlso open >= 0 Then
                    Dim hasSum As Boolean = kinds.GetRange(open + 1, i - open - 1).Contains(Tok.Plus)
                    Dim before As Boolean = open > 0 AndAlso kinds(open - 1) <> Tok.Plus AndAlso kinds(open - 1) <> Tok.Open
                    Dim after As Boolean = i < kinds.Count - 1 AndAlso kinds(i + 1) <> Tok.Plus AndAlso kinds(i + 1) <> Tok.Close
                    If Not hasSum OrElse Not (before OrElse after) Then
                        kinds.RemoveAt(i) : texts.RemoveAt(i)
                        kinds.RemoveAt(open) : texts.RemoveAt(open)
                        changed = True
                    End If
                    Exit For
                End If
            Next
        Loop
        Return String.Concat(texts)
    End Function

    ''' <summary>
    ''' Multiplies out products of sums, (A + B) with C giving A with C plus B with C, so the model
    ''' becomes a plain sum of products. A model it can't read is returned as it came.
    ''' </summary>
    Public Function Parse_SqCross(ByVal model As String) As String
        Dim terms As List(Of List(Of String)) = Nothing
        If Not ReadTerms(model, 0, terms) Then Return model
        Return JoinTerms(terms)
    End Function

    ''' <summary>
    ''' Removes the repeats of the fixed variables (fixedVars(1 To numFixed)) from each term, so a
    ''' fixed variable occurs once in a term. K0 is the number of terms changed (0 when none).
    ''' </summary>
    Public Function Mlr_RemoveFixed(ByVal model As String, ByVal maxOrder As Integer, ByRef K0 As Integer, ByRef FormError As String, ByVal numFixed As Integer, ByVal fixedVars() As String) As String
        Dim terms As List(Of List(Of String)) = Nothing
        K0 = 0
        If numFixed <= 0 OrElse Not ReadTerms(model, 0, terms) Then Return model
        Dim fixedList As New List(Of String)(fixedVars)
        fixedList = fixedList.GetRange(1, numFixed)
        For Each t In terms
            Dim before As Integer = t.Count
            For j As Integer = t.Count - 1 To 1 Step -1
                If fixedList.Contains(t(j)) AndAlso t.IndexOf(t(j)) < j Then t.RemoveAt(j)
            Next
            If t.Count <> before Then K0 += 1
        Next
        Return JoinTerms(terms)
    End Function

    ''' <summary>The number of times part occurs in text, counted up to limit (no limit when 0 or less).</summary>
    Public Function Parse_CountChar(ByVal text As String, ByVal part As String, ByVal limit As Integer) As Integer
        Dim count As Integer = 0
        If String.IsNullOrEmpty(text) OrElse String.IsNullOrEmpty(part) Then Return 0
        Dim i As Integer = text.IndexOf(part, StringComparison.Ordinal)
        Do While i >= 0 AndAlso (limit <= 0 OrElse count < limit)
            count += 1
            i = text.IndexOf(part, i + part.Length, StringComparison.Ordinal)
        Loop
        Return count
    End Function

End Module
End Namespace
