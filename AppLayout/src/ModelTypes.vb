''' <summary>Buffers of the model procedures.</summary>
Module ModelTypes

    ''' <summary>Parameter buffer of ParameterUtilities.ProcessParams; nothing reads a member yet.</summary>
    Public Class ParamBuffer
    End Class

End Module
