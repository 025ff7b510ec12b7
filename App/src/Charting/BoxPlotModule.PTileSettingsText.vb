Imports BRAVATRO.Enums

Namespace Charting
Partial Module BoxPlotModule

    Partial Public Structure PTileStructure

        ''' <summary>
        ''' The percentile plot's settings in the order ReadPrivate reads them: version, highest band
        ''' index, width, the show switch, the outline, then each band 0 to NumSegments (active,
        ''' width, upper percentile, shape and fill); the computed band ends are not written.
        ''' </summary>
        Friend Function Serialize() As String
            Dim D As String = Tolerances.RecordSeparator
            Dim E As String = Tolerances.SubFieldDelimiter
            Dim S As String = Version.ToString & D & NumSegments.ToString & D & PercentWidth.ToString & D & ShowPercentilePlot.ToString & D & OutLine.Serialize
            For i As Integer = 0 To NumSegments
                With Segments(i)
                    S = S & D & .Active.ToString & E & .PercentWidth.ToString & E & .UpperBoundary.ToString & E & CInt(.Shape).ToString & E & .FillGroups.Serialize
                End With
            Next i
            Return S
        End Function

        ''' <summary>Reads what Serialize wrote; a record without all its bands leaves the settings as they are.</summary>
        Friend Sub ReadPrivate(ByVal Text As String)
            Dim F() As String = Split(Text, Tolerances.RecordSeparator)
            If F.Length < 5 Then Exit Sub
            Dim count As Integer = CInt(ColorConversion.ToDouble2(F(1)))
            If count < 0 Or F.Length < 5 + count + 1 Then Exit Sub
            Version = CInt(ColorConversion.ToDouble2(F(0)))
            NumSegments = count
            PercentWidth = CInt(ColorConversion.ToDouble2(F(2)))
            ShowPercentilePlot = CInt(ColorConversion.ToDouble2(F(3)))
            OutLine.Parse(F(4))
            ReDim Segments(NumSegments)
            For i As Integer = 0 To NumSegments
                Dim G() As String = Split(F(5 + i), Tolerances.SubFieldDelimiter)
                If G.Length < 5 Then Continue For
                With Segments(i)
                    .Active = CInt(ColorConversion.ToDouble2(G(0)))
                    .PercentWidth = CInt(ColorConversion.ToDouble2(G(1)))
                    .UpperBoundary = CInt(ColorConversion.ToDouble2(G(2)))
                    .Shape = CType(CInt(ColorConversion.ToDouble2(G(3))), _PtileSegType)
                    .FillGroups.ParseText(G(4))
                End With
            Next i
        End Sub

    End Structure

End Module
End Namespace
