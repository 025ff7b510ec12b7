Namespace Charting
Partial Module BoxPlotModule

    ''' <summary>
    ''' Settings and working values of the high-density (histogram) plot of a box-plot chart:
    ''' Active switches it on; U(1..NumUniques) are the distinct values when there are no more
    ''' than MaxUniques of them; N values in NumGroups groups, drawn between the pixel bounds
    ''' Bound1 and Bound2; Histo.FillG fills the bars.
    ''' </summary>
    <Serializable()>
    Structure HistoParmsType
        Implements ICloneable

        Dim Version As Integer
        Dim Active As Integer
        Dim MaxUniques As Integer
        Dim NumUniques As Integer
        Dim U() As Double
        Dim N As Integer
        Dim NumGroups As Integer
        Dim Bound1 As Integer
        Dim Bound2 As Integer
        Dim Histo As HistoBarsType

        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim Copy As HistoParmsType = DirectCast(MemberwiseClone(), HistoParmsType)
            If U IsNot Nothing Then Copy.U = CType(U.Clone, Double())
            Copy.Histo.FillG = CType(Histo.FillG.Clone, FillGroupsStructure)
            Return Copy
        End Function

        ''' <summary>The stored settings (Version, Active, MaxUniques, the bar fills); the working values are not written.</summary>
        Friend Function Serialize() As String
            Dim D As String = Tolerances.SubFieldDelimiter
            Return Version.ToString & D & Active.ToString & D & MaxUniques.ToString & D & Histo.FillG.Serialize
        End Function

        ''' <summary>Reads what Serialize wrote; a shorter record leaves the missing settings as they are.</summary>
        Friend Sub ReadPrivate(ByVal S As String)
            Dim F() As String = Split(S, Tolerances.SubFieldDelimiter)
            If F.Length < 4 Then Exit Sub
            Version = CInt(ColorConversion.ToDouble2(F(0)))
            Active = CInt(ColorConversion.ToDouble2(F(1)))
            MaxUniques = CInt(ColorConversion.ToDouble2(F(2)))
            Histo.FillG.ParseText(F(3))
        End Sub

    End Structure

    ''' <summary>The bar fills of the high-density plot.</summary>
    <Serializable()>
    Structure HistoBarsType
        Dim FillG As FillGroupsStructure
    End Structure

End Module
End Namespace
