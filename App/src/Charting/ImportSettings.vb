Namespace Charting

Partial Module ImportSettings

#Region "Basic Types"
    ''' <summary>
    ''' A set of value label lists with flags describing the set. Clone is Friend, so code outside
    ''' the assembly can reach it only through ICloneable.
    ''' </summary>
    Structure ValueLabelSet
        Implements ICloneable
        Dim LabelCount As Integer
        Dim LabelLists() As ValueLabelListType
        Dim IsTruncated As Boolean
        Dim HasDuplicates As Boolean
        Dim IsComplete As Boolean
        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim result As New ValueLabelSet
            ' LabelCount is copied as stored and is not recomputed from the array length.
            result.LabelCount = Me.LabelCount
            ' A Nothing LabelLists stays Nothing in the copy rather than becoming an empty array.
            If Not Me.LabelLists Is Nothing Then
                Dim upper As Integer = Me.LabelLists.GetUpperBound(0)
                ' VB array sizes are upper bounds, not lengths. Three lists give upper = 2, and
                ' New ValueLabelListType(2) {} makes slots 0 to 2.
                result.LabelLists = New ValueLabelListType(upper) {}
                For i As Integer = 0 To upper Step 1
                    ' Each list goes through its own Clone rather than sharing the source array,
                    ' so the copy's array is a separate array.
                    result.LabelLists(i) = DirectCast(Me.LabelLists(i).Clone, ValueLabelListType)
                Next
            End If
            result.IsTruncated = Me.IsTruncated
            result.HasDuplicates = Me.HasDuplicates
            result.IsComplete = Me.IsComplete
            Return result
        End Function
    End Structure

    ''' <summary>
    ''' One filter condition on a single variable. Every field is a value or a String, and strings
    ''' cannot be changed in place, so the field-by-field copy in Clone is fully independent.
    ''' </summary>
    <Serializable> _
    Structure FilterConditionType
        Implements ICloneable
        Public VarName As String                         ' Name of variable to filter
        Public VarNumber As Integer                      ' Variable number to be filtered
        Public ConditionType As ConditionKind            ' Type of condition string
        Public ConditionString As String                 ' Contains condition strings
        Public ConditionComplete As Boolean              ' Has this condition been fully specified
        Public ListLogic As LogicRule                    ' Logic applied to the list of values
        Public ListValues As String                      ' Values for this list (not) in list
        Public RangeLogic1 As LogicRule                  ' Value one logical condition
        Public RangeLogic2 As LogicRule                  ' Value two logical condition
        Public RangeValue1 As String                     ' Value one
        Public RangeValue2 As String                     ' Value two
        Public RangeCombineType As CombineType           ' And/Or  - combine lower and upper range values
        Public AdvancedString As String                  ' String describing the advanced filter
        Public HasError As Boolean                       ' Does this condition have a condition error
        Public Function Clone() As Object Implements ICloneable.Clone
            ' r starts with default field values. A field added to the structure but not assigned
            ' below would be Nothing or zero in the copy.
            Dim r As FilterConditionType
            r.VarName = Me.VarName
            r.VarNumber = Me.VarNumber
            r.ConditionType = Me.ConditionType
            r.ConditionString = Me.ConditionString
            r.ConditionComplete = Me.ConditionComplete
            r.ListLogic = Me.ListLogic
            r.ListValues = Me.ListValues
            r.RangeLogic1 = Me.RangeLogic1
            r.RangeLogic2 = Me.RangeLogic2
            r.RangeValue1 = Me.RangeValue1
            r.RangeValue2 = Me.RangeValue2
            r.RangeCombineType = Me.RangeCombineType
            r.AdvancedString = Me.AdvancedString
            r.HasError = Me.HasError
            Return r
        End Function
    End Structure

    ''' <summary>
    ''' A complete filter: the statement text plus its conditions, combined as ConditionCombineType
    ''' says.
    ''' </summary>
    <Serializable> _
    Structure FilterType
        Implements ICloneable
        Public Statement As String                       ' Contains the filter statement
        Public HasError As Boolean                       ' Does this condition have a condition error
        Public ConditionCombineType As CombineType       ' When using multiple conditions how to combine them
        Public NumConditions As Integer                  ' Number of conditions
        Public Conditions() As FilterConditionType       ' The various filter conditions
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim r As New FilterType
            r.Statement = Me.Statement
            r.HasError = Me.HasError
            r.ConditionCombineType = Me.ConditionCombineType
            ' NumConditions is copied as stored and is not taken from the array size.
            r.NumConditions = Me.NumConditions
            If Not Me.Conditions Is Nothing Then
                Dim uBound As Integer = Me.Conditions.GetUpperBound(0)
                ' ReDim with the source's upper bound gives the same number of slots. An upper
                ' bound of 4 gives 5 conditions.
                ReDim r.Conditions(uBound)
                For i As Integer = 0 To uBound Step 1
                    ' Each condition is a structure, so each cloned entry is separate from the
                    ' original array's entry.
                    r.Conditions(i) = DirectCast(Me.Conditions(i).Clone, FilterConditionType)
                Next
            End If
            Return r
        End Function
    End Structure

    ''' <summary>
    ''' A row of the transformation table: the variable its formula fills (VarCount), the formula's
    ''' state (Format), its recalculation mark, the variables it reads and those it depends on.
    ''' </summary>
    Structure VariableSelection
        Implements ICloneable
        Dim VarCount As Integer
        Dim Format As ValueFormat
        Dim IsMarked As Boolean
        Dim HasMissing As Boolean
        Dim WasChecked As Boolean
        Dim InputCount As Integer
        Dim InputList() As Integer
        Dim DependencyCount As Integer
        Dim DependencyList() As Integer
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim r As New VariableSelection
            r.VarCount = Me.VarCount
            r.Format = Me.Format
            r.IsMarked = Me.IsMarked
            r.HasMissing = Me.HasMissing
            r.WasChecked = Me.WasChecked
            r.InputCount = Me.InputCount
            ' Both lists are copied element by element into new arrays, so edits to the copy's
            ' lists leave the original untouched. A Nothing list stays Nothing.
            If Not Me.InputList Is Nothing Then
                Dim uBound As Integer = Me.InputList.GetUpperBound(0)
                ReDim r.InputList(uBound)
                For i As Integer = 0 To uBound Step 1
                    r.InputList(i) = Me.InputList(i)
                Next
            End If
            r.DependencyCount = Me.DependencyCount
            If Not Me.DependencyList Is Nothing Then
                Dim uBound As Integer = Me.DependencyList.GetUpperBound(0)
                ReDim r.DependencyList(uBound)
                For i As Integer = 0 To uBound Step 1
                    r.DependencyList(i) = Me.DependencyList(i)
                Next
            End If
            Return r
        End Function
    End Structure
#End Region

#Region "RENLEVO files"
    ''' <summary>
    ''' Description of one import or export file. In Clone, each array is copied with Array.Clone,
    ''' which makes a new array holding the same elements.
    ''' </summary>
    <Serializable> _
    Structure FileInfoType
        Implements ICloneable
        Public Name() As String                         ' Full filename, dir and extension separated
        Public Directory As String                      ' Directory of file
        Public Extension As String                      ' Extension of file
        Public Type As ValueModule._FileList            ' Type of file (xls, .csv, .txt, etc)
        Public TypeName As String                       ' Name string of the filetype
        Public Header As ImportHeader                   ' Header information
        Public IsExample As Boolean                     ' Is this one of the RENLEVO-supplied examples
        Public HasTables As Boolean                     ' Has tables (for multiple-table databases, Excel files, etc)
        Public HasSheets As Boolean                     ' Has sheets
        Public NumTablesImported As Integer             ' Number of tables imported
        Public TablesImported() As Integer              ' Tables selected for importing
        Public TablesImportedName() As String           ' Names of tables selected for importing
        Public NumSpecialDataTypes As Integer           ' Number of special data types
        Public SDTNewVarNo() As Integer                 ' Variable number in the new dataset
        Public SDTOrigVarNo() As Integer                ' Variable number in the original dataset
        Public SDTDataType() As ValueModule.DataKind    ' Special Data Type
        Public NeedsEncoding As Boolean                 ' Needs special attention for Unicode, etc
        Public UseCustomEncoding As Boolean             ' Use a custom Encoding 
        Public CustomEncoding As String                 ' The custom encoding string
        Public NumEncodingErrors As Integer             ' Number of encoding errors
        Public NumVarsToImport As Integer               ' Number of variables that must be imported
        Public ImportListString As String               ' List of variables to import, as a string
        Public ImportVar() As Integer                   ' Which vars to import
        Public Delimiter As String                      ' Delimiter: CSV, semicolon, tab, fixed
        Public VarNamesRow As Integer                   ' Row holding the variable names
        Public LinesPerObs As Integer                   ' Lines per observation
        Public FixedTextFileFormat As String            ' Format of a fixed-width text file
        Public MissingIndicator As String               ' Missing value indicator
        Public TextBetween As String                    ' Buffer between variables: none, space, comma, semicolon, tab
        Public ExportVarNames As Boolean                ' Whether to export variable names on export
        Public NumEmptyAddOnVars As Integer             ' Number of empty additional variables
        Public TextFieldLength As Integer               ' For one-column textfiles - how many characters per variable
        Public ExtraTextFields As Integer               ' Extra columns in the text file
        Public ExtraTextFieldLength As Integer          ' Length of extra text fields
        Public MinTextFieldWidth As Integer             ' Minimum column width
        Public TableBaseName As String                  ' Base name for imported tables
        Friend Function Clone() As Object Implements ICloneable.Clone
            ' result starts with default field values. A field added later but not assigned below
            ' stays Nothing or zero in the copy.
            Dim result As FileInfoType
            If Not Me.Name Is Nothing Then result.Name = DirectCast(Me.Name.Clone, String())
            result.Directory = Me.Directory
            result.Extension = Me.Extension
            result.Type = Me.Type
            result.TypeName = Me.TypeName
            ' Header is copied through its own Clone rather than by plain assignment.
            result.Header = DirectCast(Me.Header.Clone, ImportHeader)
            result.IsExample = Me.IsExample
            result.HasTables = Me.HasTables
            result.HasSheets = Me.HasSheets
            result.NumTablesImported = Me.NumTablesImported
            If Not Me.TablesImported Is Nothing Then result.TablesImported = DirectCast(Me.TablesImported.Clone, Integer())
            If Not Me.TablesImportedName Is Nothing Then result.TablesImportedName = DirectCast(Me.TablesImportedName.Clone, String())
            result.NumSpecialDataTypes = Me.NumSpecialDataTypes
            ' The three SDT arrays are copied independently and keep their own lengths.
            ' NumSpecialDataTypes is copied as stored and is not taken from any array size.
            If Not Me.SDTNewVarNo Is Nothing Then result.SDTNewVarNo = DirectCast(Me.SDTNewVarNo.Clone, Integer())
            If Not Me.SDTOrigVarNo Is Nothing Then result.SDTOrigVarNo = DirectCast(Me.SDTOrigVarNo.Clone, Integer())
            If Not Me.SDTDataType Is Nothing Then result.SDTDataType = DirectCast(Me.SDTDataType.Clone, ValueModule.DataKind())
            result.NeedsEncoding = Me.NeedsEncoding
            result.UseCustomEncoding = Me.UseCustomEncoding
            result.CustomEncoding = Me.CustomEncoding
            result.NumEncodingErrors = Me.NumEncodingErrors
            result.NumVarsToImport = Me.NumVarsToImport
            result.ImportListString = Me.ImportListString
            ' A Nothing ImportVar stays Nothing, just as the other arrays do. NumVarsToImport and
            ' ImportListString are copied separately from it.
            If Not Me.ImportVar Is Nothing Then result.ImportVar = DirectCast(Me.ImportVar.Clone, Integer())
            result.Delimiter = Me.Delimiter
            result.VarNamesRow = Me.VarNamesRow
            result.LinesPerObs = Me.LinesPerObs
            result.FixedTextFileFormat = Me.FixedTextFileFormat
            result.MissingIndicator = Me.MissingIndicator
            result.TextBetween = Me.TextBetween
            result.ExportVarNames = Me.ExportVarNames
            result.NumEmptyAddOnVars = Me.NumEmptyAddOnVars
            result.TextFieldLength = Me.TextFieldLength
            result.ExtraTextFields = Me.ExtraTextFields
            result.ExtraTextFieldLength = Me.ExtraTextFieldLength
            result.MinTextFieldWidth = Me.MinTextFieldWidth
            result.TableBaseName = Me.TableBaseName
            Return result
        End Function
    End Structure
#End Region


End Module

End Namespace
