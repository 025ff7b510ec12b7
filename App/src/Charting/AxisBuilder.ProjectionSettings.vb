' Turns one projection's statistics into a single line whose fields are separated by
' ReportSettings.TAB, and builds a field-by-field copy of the settings. The two methods are
' independent, and neither changes the instance it is called on.
Namespace Charting
Partial Module AxisBuilder
    Partial Public Structure ProjectionSettings
        Implements ICloneable

        Friend Function ToDelimitedString() As String
            Dim delimiter As String = ReportSettings.TAB
            ' The field order is fixed, with Id first and IsIncluded coming before Skewness, so
            ' anything that splits this string depends on this sequence.
            Dim result As String = Id.ToString
            result = result + delimiter + Mean.ToString
            result = result + delimiter + Median.ToString
            result = result + delimiter + Minimum.ToString
            result = result + delimiter + Maximum.ToString
            result = result + delimiter + StdDeviation.ToString
            ' CInt turns a Visual Basic Boolean True into -1, not 1, and False into 0.
            result = result + delimiter + CInt(IsIncluded).ToString
            result = result + delimiter + Skewness.ToString
            result = result + delimiter + Kurtosis.ToString
            result = result + delimiter + Total.ToString
            ' CInt writes DisplayStyle as a number rather than as text.
            result = result + delimiter + CInt(DisplayStyle).ToString
            Return result
        End Function



        ''' <summary>
        ''' Returns a boxed copy that callers cast back to ProjectionSettings. Structure fields go through their own
        ''' Clone and arrays are copied, so the copy shares nothing with the original.
        ''' </summary>
        Friend Function Clone() As Object Implements ICloneable.Clone
            ' New starts with default values, and the With block then overwrites each listed
            ' field.
            Dim Copy As New ProjectionSettings
            With Copy
                .Id = Id
                .Mean = Mean
                .Median = Median
                .Minimum = Minimum
                .Maximum = Maximum
                .StdDeviation = StdDeviation
                .IsIncluded = IsIncluded
                .DisplayStyle = DisplayStyle
                .Skewness = Skewness
                .Kurtosis = Kurtosis
                .Total = Total
            End With
            Return Copy
        End Function
    End Structure
End Module
End Namespace
