' Declares the entry points of the native STATRN32.dll so that the rest of the StatTransferNative
' module can call them as ordinary VB methods; this part holds only declarations and no logic.
' Each VB name is bound to the export named in its Alias, so callers use the VB name while the
' loader looks up the Alias string. OpenEnvironment takes no arguments and returns an Integer, and
' every other entry takes an Integer handle as its first argument. Strings, byte arrays and ByRef
' numbers cross the boundary in different ways, and that decides whether the native side can write
' a result back into the caller's variable.
Option Strict Off
Option Explicit On
Namespace Charting
''' <summary>
''' The same module is declared Partial in StatTransferNative.DataFiles.vb, so these declarations
''' and the file routines there form one module and can call each other without qualification.
''' </summary>
Module StatTransferNative
	''' <summary>
	''' Integer is the 32-bit VB type, so this result and every handle parameter below match a
	''' 32-bit native int.
	''' </summary>
	Public Declare Function OpenEnvironment Lib "STATRN32.dll" Alias "ST_OpenEnvironment" () As Integer
	''' <summary>
	''' Declared as Sub, so any value the native routine returns is discarded.
	''' </summary>
	Public Declare Sub CloseEnvironment Lib "STATRN32.dll" Alias "ST_CloseEnvironment" (ByVal handle As Integer)
	Public Declare Function FormatHasMembers Lib "STATRN32.dll" Alias "ST_FormatHasMembers" (ByVal handle As Integer) As Integer
	Public Declare Function ReadMembers Lib "STATRN32.dll" Alias "ST_ReadMembers" (ByVal handle As Integer) As Integer
	''' <summary>
	''' A Declare statement marshals String parameters as ANSI text by default; because memberName
	''' is ByRef, a value the native side produces reaches the caller only when a variable, not an
	''' expression, is passed.
	''' </summary>
	Public Declare Function GetMemberName Lib "STATRN32.dll" Alias "ST_GetMemberName" (ByVal handle As Integer, ByVal memberIndex As Integer, ByRef memberName As String) As Integer
	Public Declare Function SetMember Lib "STATRN32.dll" Alias "ST_SetMember" (ByVal handle As Integer, ByRef memberName As String) As Integer
	'===============================================================================================
	Public Declare Function DbSetParm Lib "STATRN32.dll" Alias "ST_DBSetParm" (ByVal handle As Integer, ByVal fileSide As Integer, ByVal parameter As Integer, ByRef value As String) As Integer
	''' <summary>
	''' Only varName is ByRef; varIndex, varType, printWidth and decimals go by value as 32-bit
	''' integers.
	''' </summary>
	Public Declare Function AddUserVar Lib "STATRN32.dll" Alias "ST_AddUserVar" (ByVal handle As Integer, ByVal varIndex As Integer, ByRef varName As String, ByVal varType As Integer, ByVal printWidth As Integer, ByVal decimals As Integer) As Integer
	Public Declare Function CloseFiles Lib "STATRN32.dll" Alias "ST_CloseFiles" (ByVal handle As Integer) As Integer
	''' <summary>
	''' message is ByRef, so the text the native side supplies is copied back into the caller's
	''' String after the call.
	''' </summary>
	Public Declare Function CopyErrorMsg Lib "STATRN32.dll" Alias "ST_CopyErrorMsg" (ByVal handle As Integer, ByRef message As String) As Integer
	Public Declare Function CopyVarDataNumb Lib "STATRN32.dll" Alias "ST_CopyVarDataNumb" (ByVal handle As Integer, ByVal varIndex As Integer, ByVal value As Double) As Integer
	''' <summary>
	''' A Byte array passed ByVal still gives the native side a pointer to its first element, so the
	''' caller must encode the text into bytes and size the array; VB adds no conversion or
	''' terminator for it.
	''' </summary>
	Public Declare Function CopyVarDataStr Lib "STATRN32.dll" Alias "ST_CopyVarDataStr" (ByVal handle As Integer, ByVal varIndex As Integer, ByVal value() As Byte) As Integer
	''' <summary>
	''' Name and label use the same byte-buffer form, so the native code works directly on the
	''' caller's array, which must be large enough before the call.
	''' </summary>
	Public Declare Function CopyVarName Lib "STATRN32.dll" Alias "ST_CopyVarName" (ByVal handle As Integer, ByVal varIndex As Integer, ByVal name() As Byte) As Integer
	Public Declare Function CopyVarLabel Lib "STATRN32.dll" Alias "ST_CopyVarLabel" (ByVal handle As Integer, ByVal varIndex As Integer, ByVal label() As Byte) As Integer
	''' <summary>
	''' The MarshalAs attribute makes text travel as an ANSI BSTR instead of the default Declare
	''' string form, and number is ByRef so an Integer result can be written back.
	''' </summary>
	Public Declare Function GetDatasetInfo Lib "STATRN32.dll" Alias "ST_GetDatasetInfo" (ByVal handle As Integer, ByVal infoType As Integer, ByRef number As Integer, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.AnsiBStr)> ByRef text As String) As Integer
	Public Declare Function GetNCases Lib "STATRN32.dll" Alias "ST_GetNCases" (ByVal handle As Integer) As Integer
	Public Declare Function GetPercentTransferred Lib "STATRN32.dll" Alias "ST_GetPercentTransferred" (ByVal handle As Integer) As Integer
	Public Declare Function GetVarNDec Lib "STATRN32.dll" Alias "ST_GetVarNDec" (ByVal handle As Integer, ByVal varIndex As Integer) As Integer
	Public Declare Function GetVarPrintWidth Lib "STATRN32.dll" Alias "ST_GetVarPrintWidth" (ByVal handle As Integer, ByVal varIndex As Integer) As Integer
	Public Declare Function GetVarSelect Lib "STATRN32.dll" Alias "ST_GetVarSelect" (ByVal handle As Integer, ByVal varIndex As Integer) As Integer
	''' <summary>
	''' One call yields a Double result and can also fill both ByRef String arguments.
	''' </summary>
	Public Declare Function GetVarDataVb Lib "STATRN32.dll" Alias "ST_GetVarDataVB" (ByVal handle As Integer, ByVal varIndex As Integer, ByRef stringValue As String, ByRef formattedValue As String) As Double
	Public Declare Function GetVarType Lib "STATRN32.dll" Alias "ST_GetVarType" (ByVal handle As Integer, ByVal varIndex As Integer) As Integer
	Public Declare Function GetTType Lib "STATRN32.dll" Alias "ST_GetTType" (ByVal handle As Integer, ByVal varIndex As Integer) As Integer
	Public Declare Function GetNValueLabels Lib "STATRN32.dll" Alias "ST_GetNValueLabels" (ByVal handle As Integer, ByVal varIndex As Integer) As Integer
	''' <summary>
	''' value is ByRef here but ByVal in SetValueLabelExt, so this call can write the Double back;
	''' label and stringValue are byte buffers the caller must allocate beforehand.
	''' </summary>
	Public Declare Function GetValueLabelExt Lib "STATRN32.dll" Alias "ST_GetValueLabelExt" (ByVal handle As Integer, ByVal varIndex As Integer, ByRef value As Double, ByVal label() As Byte, ByVal stringValue() As Byte, ByVal labelIndex As Integer) As Integer
	Public Declare Function SetNValueLabels Lib "STATRN32.dll" Alias "ST_SetNValueLabels" (ByVal handle As Integer, ByVal varIndex As Integer, ByVal count As Integer) As Integer
	''' <summary>
	''' Here label and stringValue are ByRef Strings rather than byte buffers, so VB performs the
	''' ANSI conversion instead of the caller.
	''' </summary>
	Public Declare Function SetValueLabelExt Lib "STATRN32.dll" Alias "ST_SetValueLabelExt" (ByVal handle As Integer, ByVal varIndex As Integer, ByVal value As Double, ByRef label As String, ByRef stringValue As String) As Integer
	''' <summary>
	''' Unlike SetValueLabelExt, value is an Integer, so a fractional value cannot be passed through
	''' this entry.
	''' </summary>
	Public Declare Function SetValueLabel Lib "STATRN32.dll" Alias "ST_SetValueLabel" (ByVal handle As Integer, ByVal varIndex As Integer, ByVal value As Integer, ByRef label As String) As Integer
	Public Declare Function GetWksNameStat Lib "STATRN32.dll" Alias "ST_GetWksNameStat" (ByVal handle As Integer) As Integer
	Public Declare Function GetWksNPages Lib "STATRN32.dll" Alias "ST_GetWksNPages" (ByVal handle As Integer) As Integer
	Public Declare Function GetWksNRanges Lib "STATRN32.dll" Alias "ST_GetWksNRanges" (ByVal handle As Integer) As Integer
	Public Declare Function GetWksPageName Lib "STATRN32.dll" Alias "ST_GetWksPageName" (ByVal handle As Integer, ByVal pageIndex As Integer, ByRef pageName As String) As Integer
	Public Declare Function GetWksRangeCoord Lib "STATRN32.dll" Alias "ST_GetWksRangeCoord" (ByVal handle As Integer, ByVal rangeIndex As Integer, ByRef coordinates As String) As Integer
	Public Declare Function GetWksRangeName Lib "STATRN32.dll" Alias "ST_GetWksRangeName" (ByVal handle As Integer, ByVal rangeIndex As Integer, ByRef rangeName As String) As Integer
	Public Declare Function GetWksStartPage Lib "STATRN32.dll" Alias "ST_GetWksStartPage" (ByVal handle As Integer) As Integer
	Public Declare Function GetWksStartRow Lib "STATRN32.dll" Alias "ST_GetWksStartRow" (ByVal handle As Integer) As Integer
	Public Declare Function InitUserDict Lib "STATRN32.dll" Alias "ST_InitUserDict" (ByVal handle As Integer, ByVal varCount As Integer) As Integer
	Public Declare Function OleNoInit Lib "STATRN32.dll" Alias "ST_OLENoInit" (ByVal handle As Integer) As Integer
	''' <summary>
	''' fileName is a byte buffer, while TransferData takes its file names as ByRef Strings; a path
	''' must be converted to bytes before calling either open routine.
	''' </summary>
	Public Declare Function OpenInputFile Lib "STATRN32.dll" Alias "ST_OpenInputFile" (ByVal handle As Integer, ByVal fileType As Integer, ByVal fileName() As Byte) As Integer
	Public Declare Function OpenOutFile Lib "STATRN32.dll" Alias "ST_OpenOutFile" (ByVal handle As Integer, ByVal fileType As Integer, ByVal fileName() As Byte) As Integer
	Public Declare Function ReadDict Lib "STATRN32.dll" Alias "ST_ReadDict" (ByVal handle As Integer) As Integer
	Public Declare Function ReadRecord Lib "STATRN32.dll" Alias "ST_ReadRecord" (ByVal handle As Integer) As Integer
	Public Declare Function SelectAllVars Lib "STATRN32.dll" Alias "ST_SelectAllVars" (ByVal handle As Integer) As Integer
	''' <summary>
	''' selected is a plain Integer passed by value, not a Boolean, so callers pass a numeric flag.
	''' </summary>
	Public Declare Function SetVarSelect Lib "STATRN32.dll" Alias "ST_SetVarSelect" (ByVal handle As Integer, ByVal varIndex As Integer, ByVal selected As Integer) As Integer
	Public Declare Function SetWksPage Lib "STATRN32.dll" Alias "ST_SetWksPage" (ByVal handle As Integer, ByVal pageIndex As Integer) As Integer
	Public Declare Function SetWksRangeWithName Lib "STATRN32.dll" Alias "ST_SetWksRangeWithName" (ByVal handle As Integer, ByRef rangeName As String) As Integer
	Public Declare Function SetWksRangeWithNumb Lib "STATRN32.dll" Alias "ST_SetWksRangeWithNumb" (ByVal handle As Integer, ByVal rangeIndex As Integer) As Integer
	Public Declare Function TransferAllRecords Lib "STATRN32.dll" Alias "ST_TransferAllRecords" (ByVal handle As Integer) As Integer
	'-----------------------------------------------------------------------------------------------------------
	Public Declare Function TransferData Lib "STATRN32.dll" Alias "ST_TransferData" (ByVal handle As Integer, ByVal inputType As Integer, ByRef inputFile As String, ByVal outputType As Integer, ByRef outputFile As String) As Integer
	''' <summary>
	''' recordCount goes by value, so it is not updated in place; any outcome comes back only
	''' through the Integer result.
	''' </summary>
	Public Declare Function TransferNRecords Lib "STATRN32.dll" Alias "ST_TransferNRecords" (ByVal handle As Integer, ByVal recordCount As Integer) As Integer
	Public Declare Function VarNameMadeUp Lib "STATRN32.dll" Alias "ST_VarNameMadeUp" (ByVal handle As Integer, ByVal varIndex As Integer) As Integer
	Public Declare Function WriteRecord Lib "STATRN32.dll" Alias "ST_WriteRecord" (ByVal handle As Integer) As Integer
	Public Declare Function FileHasVarLabels Lib "STATRN32.dll" Alias "St_FileHasVarLabels" (ByVal handle As Integer) As Integer
	Public Declare Sub InitReadOnly Lib "STATRN32.dll" Alias "ST_InitReadOnly" (ByVal handle As Integer)
	''' <summary>
	''' value is ByRef, so the native routine receives the address of the caller's Double;
	''' CopyVarDataNumb, by contrast, takes its Double by value.
	''' </summary>
	Public Declare Sub SetVarDouble Lib "STATRN32.dll" Alias "ST_SetVarDouble" (ByVal handle As Integer, ByVal varIndex As Integer, ByRef value As Double)
	''' <summary>
	''' value is a byte buffer the caller builds, as with CopyVarDataStr.
	''' </summary>
	Public Declare Sub SetVarAnyFromStr Lib "STATRN32.dll" Alias "ST_SetVarAnyFromStr" (ByVal handle As Integer, ByVal varIndex As Integer, ByVal value() As Byte)
	Public Declare Sub SetVarMissing Lib "STATRN32.dll" Alias "ST_SetVarMissing" (ByVal handle As Integer, ByVal varIndex As Integer)
	Public Declare Sub SetWksMinStrWidth Lib "STATRN32.dll" Alias "ST_SetWksMinStrWidth" (ByVal handle As Integer, ByVal width As Integer)
	Public Declare Sub SetWksNameRow Lib "STATRN32.dll" Alias "ST_SetWksNameRow" (ByVal handle As Integer, ByVal rowNumber As Integer, ByVal setting As Integer)
	''' <summary>
	''' All four coordinates are Integers by value in the order firstRow, firstColumn, lastRow,
	''' lastColumn; swapping two of them still compiles because they share one type.
	''' </summary>
	Public Declare Sub SetWksRange Lib "STATRN32.dll" Alias "ST_SetWksRange" (ByVal handle As Integer, ByVal firstRow As Integer, ByVal firstColumn As Integer, ByVal lastRow As Integer, ByVal lastColumn As Integer)
	Public Declare Sub SetWksRetNullRows Lib "STATRN32.dll" Alias "ST_SetWksRetNullRows" (ByVal handle As Integer, ByVal setting As Integer)
	Public Declare Sub SetWksUseNullCol Lib "STATRN32.dll" Alias "ST_SetWksUseNullCol" (ByVal handle As Integer, ByVal setting As Integer)
	Public Declare Sub UseGFormat Lib "STATRN32.dll" Alias "ST_UseGFormat" (ByVal handle As Integer, ByVal setting As Integer)
	Public Declare Sub SetWksReadMode Lib "STATRN32.dll" Alias "ST_SetWksReadMode" (ByVal handle As Integer, ByVal mode As Integer)
	Public Declare Sub SetDictVarToString Lib "STATRN32.dll" Alias "ST_SetDictVarToString" (ByVal handle As Integer, ByVal varIndex As Integer, ByVal setting As Integer)
	''' <summary>
	''' text is ByRef, so it can come back changed even though this is a Sub with no return value.
	''' </summary>
	Public Declare Sub SetOption Lib "STATRN32.dll" Alias "ST_SetOption" (ByVal handle As Integer, ByVal optionIndex As Integer, ByVal value As Integer, ByRef text As String)
	'--- Functions VARIABLE-------------------------------------------------------------------------------------
	Public Declare Sub SetWksNoVnames Lib "STATRN32.dll" Alias "ST_SetWksNoVnames" (ByVal handle As Integer, ByVal setting As Integer)
	'----- FUNCTION FOR EXPORTING -----------------------------------------------------------------------------
	Public Declare Function WriteVNames Lib "STATRN32.dll" Alias "ST_WriteVNames" (ByVal handle As Integer) As Integer
	''' <summary>
	''' text is ByRef while row and column go by value.
	''' </summary>
	Public Declare Function WriteWksText Lib "STATRN32.dll" Alias "ST_WriteWksText" (ByVal handle As Integer, ByRef text As String, ByVal row As Integer, ByVal column As Integer) As Integer
	Public Declare Sub IncHdrRow Lib "STATRN32.dll" Alias "ST_IncHdrRow" (ByVal handle As Integer, ByVal increment As Integer)
	Public Declare Sub SetWksVarToString Lib "STATRN32.dll" Alias "ST_SetWksVarToString" (ByVal handle As Integer, ByVal varIndex As Integer, ByVal setting As Integer)
	Public Declare Sub SetWksWriteHeading Lib "STATRN32.dll" Alias "ST_SetWksWriteHeading" (ByVal handle As Integer)
	''' <summary>
	''' This and the Txt entries below are Subs taking one Integer, so they report nothing back
	''' through the call itself.
	''' </summary>
	Public Declare Sub TxtMaxCols Lib "STATRN32.dll" Alias "ST_TxtMaxCols" (ByVal handle As Integer, ByVal value As Integer)
	Public Declare Sub TxtMaxLineWidth Lib "STATRN32.dll" Alias "ST_TxtMaxLineWidth" (ByVal handle As Integer, ByVal value As Integer)
	'--- FORMAT TEXT SUBCOMMAND ----------------------------------------------------------------------------------------------------------
	Public Declare Sub TxtReadVNames Lib "STATRN32.dll" Alias "ST_TxtReadVNames" (ByVal handle As Integer, ByVal value As Integer)
	''' <summary>
	''' value goes as a 32-bit Integer, so for the quote, delimiter and punctuation entries below a
	''' character must be passed as its numeric code rather than as a String.
	''' </summary>
	Public Declare Sub TxtLookMaxLines Lib "STATRN32.dll" Alias "ST_TxtLookMaxLines" (ByVal handle As Integer, ByVal value As Integer)
	Public Declare Sub TxtQuoteChar Lib "STATRN32.dll" Alias "ST_TxtQuoteChar" (ByVal handle As Integer, ByVal value As Integer)
	Public Declare Sub TxtDelimiter Lib "STATRN32.dll" Alias "ST_TxtDelimiter" (ByVal handle As Integer, ByVal value As Integer)
	Public Declare Sub TxtCurrencyMark Lib "STATRN32.dll" Alias "ST_TxtCurrencyMark" (ByVal handle As Integer, ByVal value As Integer)
	Public Declare Sub TxtDecimalPoint Lib "STATRN32.dll" Alias "ST_TxtDecimalPoint" (ByVal handle As Integer, ByVal value As Integer)
	Public Declare Sub Txt000Punct Lib "STATRN32.dll" Alias "ST_Txt000Punct" (ByVal handle As Integer, ByVal value As Integer)
	Public Declare Sub TxtDateOrder Lib "STATRN32.dll" Alias "ST_TxtDateOrder" (ByVal handle As Integer, ByVal value As Integer)
	Public Declare Sub TxtDatePunct Lib "STATRN32.dll" Alias "ST_TxtDatePunct" (ByVal handle As Integer, ByVal value As Integer)
End Module
End Namespace
