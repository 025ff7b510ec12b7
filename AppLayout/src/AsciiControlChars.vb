''' <summary>
''' The ASCII control characters that SharedState names and that Microsoft.VisualBasic.Constants
''' does not have.
''' </summary>
Module AsciiControlChars
    Public Const vbStartOfHeading As String = ChrW(1)
    Public Const vbStartOfText As String = ChrW(2)
    Public Const vbEndOfText As String = ChrW(3)
    Public Const vbEndOfTransmission As String = ChrW(4)
    Public Const vbEnquiry As String = ChrW(5)
    Public Const vbAcknowledge As String = ChrW(6)
    Public Const vbBell As String = ChrW(7)
End Module
