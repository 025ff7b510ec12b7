''' <summary>Tests of the rate (Poisson and negative binomial) procedures.</summary>
Module RateTestEnums

    ''' <summary>The files name no value yet.</summary>
    Public Enum RateTestType
        NotSet = 0
    End Enum

End Module
