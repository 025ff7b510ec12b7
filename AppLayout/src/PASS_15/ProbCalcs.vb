' Defines an input/output flag for spreadsheet data and a serializable record for one probability
' calculation, holding a distribution's name, its parameters, and label/value arrays for regular
' and inverse calculations.
Imports App.Layout
Namespace Global.PASS_15
Public Enum SpreadsheetDataType
    Output = 0
    Input = 1
End Enum

<Serializable()> Friend Structure ProbCalcType
    Public HelpId As Integer
    Public DistName As String

    Public NumDistParms As Integer
    Public DistParmLabel() As String
    Public DistParmValue() As String

    Public NumRegInputs As Integer
    Public RegInLabel() As String
    Public RegInValue() As String

    Public NumRegOutputs As Integer
    Public RegOutLabel() As String

    ''' <summary>
    ''' Inverse inputs and outputs mirror the regular ones but keep their own counts and arrays.
    ''' </summary>
    Public NumInvInputs As Integer
    Public InvInLabel() As String
    Public InvInValue() As String

    Public NumInvOutputs As Integer
    Public InvOutLabel() As String
End Structure
End Namespace
