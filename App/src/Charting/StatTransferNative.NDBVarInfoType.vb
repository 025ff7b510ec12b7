Namespace Charting
Partial Module StatTransferNative

    ''' <summary>The record of one variable in a data file: name, label, data type, format, value labels and transform.</summary>
    Public Structure NDBVarInfoType
        Public Name As String
        Public Label As String
        Public DataType As Integer
        Public Format As String
        Public ValueLabel As String
        Public Transform As String
    End Structure

End Module
End Namespace
