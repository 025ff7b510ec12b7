Imports App.Layout

Public Class LayoutUtilitiesTests
    <Fact>
    Public Sub NormalAndTFunctionsMatchTables()
        Assert.Equal(0.975, DistributionFunctions.NormalCdf(1.96), 4)
        Assert.Equal(-1.6449, DistributionFunctions.NormalInverse(0.05), 4)
        Assert.Equal(0.95, DistributionFunctions.CumulativeT(1.812, 10), 3)
        Assert.Equal(2.228, DistributionFunctions.InverseT(0.975, 10), 3)
        Assert.Equal(12.706, DistributionFunctions.InverseT(0.975, 1), 3)
        ' With noncentrality 0 the noncentral t is the central one.
        Assert.Equal(DistributionFunctions.CumulativeT(1.5, 7), DistributionFunctions.NoncentralTCdf(1.5, 7, 0), 9)
        ' Reference values from integrating Phi(t * Sqrt(V / df) - delta) over the chi-square V.
        Assert.Equal(0.560401, DistributionFunctions.NoncentralTCdf(2.228, 10, 2), 6)
        Assert.Equal(0.009388, DistributionFunctions.NoncentralTCdf(-1, 5, 1.5), 6)
    End Sub

    <Fact>
    Public Sub BinomialCdfAndItsInverse()
        Assert.Equal(0.0546875, Charting.ProbabilityFunctions.BinomCDF(2, 10, 0.5, 0), 9)
        Assert.Equal(2.0, Charting.ProbabilityFunctions.BinomCDFi(0.05, 10, 0.5, 0))
        ' Finite population: 5 of 10 successes, sample 10 holds all of them.
        Assert.Equal(0.0, Charting.ProbabilityFunctions.BinomCDF(4, 10, 0.5, 10), 9)
    End Sub

    <Fact>
    Public Sub NumericConverterReadsGoodAndBadText()
        Dim value As Double, errorFlag As Integer
        NumericConverter.TryParseValue("0.25", value, errorFlag)
        Assert.Equal(0.25, value)
        Assert.Equal(0, errorFlag)
        NumericConverter.TryParseValue("abc", value, errorFlag)
        Assert.Equal(1, errorFlag)
        Assert.Equal(12.5, NumericConverter.ParseNumber("12.5xyz"))
        Assert.Equal(0.0, NumericConverter.ParseNumber(""))
    End Sub
End Class

Public Class IniFileTests
    <Fact>
    Public Sub WritesAValueAndReadsItBackFromTheFile()
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "ini" & Guid.NewGuid().ToString("N"))
        Dim file As String = IO.Path.Combine(dir, "settings.ini")
        Try
            IniFile.Open(file)
            IniFile.WriteValue(IniFile.IniSections.Dates, "g1", "k1", "45123", True)
            IniFile.Flush()
            Assert.True(IO.File.Exists(file))
            ' Read back from the file, under the other name of the same root.
            Assert.Equal("45123", IniFile.ReadValue(IniFile.IniSections.Machine, "g1", "k1", "0", 500))
            Assert.Equal("0", IniFile.ReadValue(IniFile.IniSections.General, "g1", "k1", "0", 500))
            Assert.Equal("451", IniFile.ReadValue(IniFile.IniSections.Machine, "g1", "k1", "0", 4))
        Finally
            IniFile.Flush()
            If IO.Directory.Exists(dir) Then IO.Directory.Delete(dir, True)
        End Try
    End Sub
End Class

Public Class TemplateItemTests
    <Fact>
    Public Sub ItemsReadBackWithTheirTypes()
        Dim file As String = IO.Path.GetTempFileName()
        Try
            Dim template As New DbSession
            Assert.True(template.Open(FileChecker.AccessMode.Write, file, False))
            FileChecker.WriteItem(template, 4)
            FileChecker.WriteItem(template, "a" & vbCrLf & "b\c")
            FileChecker.WriteItem(template, 0.1)
            FileChecker.WriteItem(template, PanelTextCodec.Encode("x,y"))
            template.Close()
            Dim n As Integer, text As String = "", value As Object = Nothing, encoded As String = ""
            Assert.True(template.Open(FileChecker.AccessMode.Read, file, False))
            FileChecker.ReadItem(template, n)
            FileChecker.ReadItem(template, text)
            FileChecker.ReadItem(template, value)
            FileChecker.ReadItem(template, encoded)
            template.Close()
            Assert.Equal(4, n)
            Assert.Equal("a" & vbCrLf & "b\c", text)
            Assert.Equal(0.1, value)
            Assert.Equal("x,y", PanelTextCodec.Decode(encoded))
        Finally
            IO.File.Delete(file)
        End Try
    End Sub
End Class

Public Class NumberEntryTests
    <Fact>
    Public Sub ListsAndSeriesBecomeValuesWithinTheRange()
        Dim values() As Double = Nothing, errorMsg As String = ""
        Dim series As String = "0.1 " & StringTable.Lookup(225136) & " 0.3 " & StringTable.Lookup(225141) & " 0.1"
        Assert.Equal(4, ParameterParser.VerifyAndConvertToValues(series & " 0.5", 1, 0, values, 1, 2, errorMsg, "", False))
        Assert.Equal("", errorMsg)
        Assert.Equal(New Double() {0, 0.1, 0.2, 0.3, 0.5}, values)
        ParameterParser.VerifyAndConvertToValues("0.2 1.5", 1, 0, values, 1, 2, errorMsg, "", False)
        Assert.Equal("1.5", errorMsg)
        ParameterParser.VerifyAndConvertToValues("0.2 x", 1, 0, values, 1, 2, errorMsg, "", False)
        Assert.Equal("X", errorMsg)
    End Sub
End Class

Public Class PanelDependenceTests
    <Fact>
    Public Sub OptionsListTheItemsTheySwitchOn()
        Dim A(3) As SharedTypes.PanelObjType
        For i As Integer = 0 To 3
            A(i).MParent = 5
            ReDim A(i).Parent(A(i).MParent)
        Next
        Dim text As String = "2" & StringTable.Lookup(34324) & StringTable.Lookup(220665) & "3 x"
        ParameterParser.StoreReps(text, 1, A)
        Assert.Equal(2, A(1).NChild)
        Assert.Equal(1, A(1).ChildIndex(2).NItem)
        Assert.Equal(CShort(3), A(1).ChildIndex(2).Item(1).Index)
        Assert.Equal(1, A(3).NParent)
        Assert.Equal(CShort(1), A(3).Parent(1).Index)
        Assert.Equal(2, A(3).Parent(1).Enabled)
    End Sub
End Class

Public Class CriticalBoundsTests
    <Fact>
    Public Sub TwoSidedTBoundsUseTheTQuantile()
        Dim options As New SharedTypes.LargeOptionsType
        options.TailType = 3
        options.UseNormal = 0
        options.EqualVariances = 1
        Dim alpha As Double = 0.05, tailAlpha, df, critical, lower, upper As Double
        Dim n1 As Double = 6, n2 As Double = 6, sd1 As Double = 1, sd2 As Double = 1, se As Double = 2
        HypothesisMath.ComputeCriticalBounds(alpha, tailAlpha, n1, n2, df, critical, lower, upper, sd1, sd2, se, options)
        Assert.Equal(10.0, df)
        Assert.Equal(-2.228 * 2, lower, 2)
        Assert.Equal(2.228 * 2, upper, 2)
    End Sub
End Class
