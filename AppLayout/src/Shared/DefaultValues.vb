Public Module DefaultValues

    ''' <summary>Alpha values a procedure starts with.</summary>
    Public NotInheritable Class Alpha
        Public Const WilliamsTest As Double = 0.005
    End Class

End Module
