Namespace Charting
Partial Module PlotData

    ''' <summary>
    ''' The tab stops of a report line: NumItems stops, each at position TB(i) with alignment
    ''' Style(i). Both arrays are used from index 1.
    ''' </summary>
    <Serializable()> _
    Public Structure RulerType
        Implements ICloneable
        Public NumItems As Integer
        Public TB() As Integer
        Public Style() As Integer

        ''' <summary>
        ''' The copy gets arrays of its own, so changing a stop of the copy leaves the original as it was.
        ''' </summary>
        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim Copy As New RulerType
            Copy.NumItems = NumItems
            If TB IsNot Nothing Then Copy.TB = DirectCast(TB.Clone(), Integer())
            If Style IsNot Nothing Then Copy.Style = DirectCast(Style.Clone(), Integer())
            Return Copy
        End Function
    End Structure

    ''' <summary>
    ''' One entry of a report's section list: the number of the section's name.
    ''' </summary>
    <Serializable()> _
    Public Structure SectionListType
        Implements ICloneable
        Public SectionId As Integer

        Friend Function Clone() As Object Implements ICloneable.Clone
            Return DirectCast(MemberwiseClone(), SectionListType)
        End Function
    End Structure

    ''' <summary>
    ''' How a table is broken by grouping variables: the number of break and Y variables, the
    ''' largest number of breaks, whether value labels head the columns and the names of the variables.
    ''' Freq is the frequency (weight) variable the statistics are weighted by (VarNo 0: none).
    ''' </summary>
    <Serializable()> _
    Public Structure BreakParmType
        Implements ICloneable
        Public Freq As ValueModule.ValueType
        Public MaxBreaks As Integer
        Public NumBreakVars As Integer
        Public NumVars As Integer
        Public NumYVars As Integer
        Public ValueLabels As Integer
        Public VariableNames As Integer

        Friend Function Clone() As Object Implements ICloneable.Clone
            Return DirectCast(MemberwiseClone(), BreakParmType)
        End Function
    End Structure

    ''' <summary>
    ''' A cell of a variable's link list: the index it points at and its flag.
    ''' </summary>
    <Serializable()> _
    Public Structure LinkCell
        Public Index As Short
        Public Flag As Integer
    End Structure

    ''' <summary>
    ''' One column of a variable's link list.
    ''' </summary>
    <Serializable()> _
    Public Structure LinkColumn
        Public CellCount As Integer
        Public Cells() As LinkCell
    End Structure

    ''' <summary>
    ''' One row of a procedure panel: where and how its control is laid out, and the values the
    ''' user entered. The value array is Values; the other array names the procedures use for it
    ''' (Items, Settings, Options ...) read and write the same array. The plot options likewise go
    ''' by several names.
    ''' </summary>
    <Serializable()> _
    Public Structure VariableInfo
        Public Values() As Object

        Public AttachedTo As Integer
        Public ButtonType As Integer
        Public Category As Integer
        Public Cells() As LinkCell
        Public chk_Vars() As Integer
        Public Column As Integer
        Public Columns() As LinkColumn
        Public Command1 As Integer
        Public Command2 As Integer
        Public CommandRows() As Integer
        Public CommandStock As Integer
        Public DataCount As Integer
        Public Datatype As Integer
        Public EntryKind As Integer
        Public ExploreProcPointer As Integer
        Public fieldRow As Integer
        Public FilePrefix As Integer
        Public Font As Integer
        Public HandShift As Integer
        Public HasLinks As Boolean
        Public HeaderIdx As Integer
        Public Increment As Integer
        Public Index As Integer
        Public InputOK As Integer
        Public ItemCount As Integer
        Public ItemType As Integer
        Public Kind As Integer
        Public Length As Integer
        Public Level As Integer
        Public LinkCount As Integer
        Public LinkIds() As Integer
        Public LocationPercent As Integer
        Public Locked As Integer
        Public Mean As Integer
        Public No_Commands As Integer
        Public No_Vars_Req As Integer
        Public Notes As String
        Public Number As Integer
        Public NumericBase As Integer
        Public NumericValue As Integer
        Public NumRows As Integer
        Public Position As Integer
        ''' <summary>The record's label text (Notes), as ParseVersionSuffix reads it.</summary>
        Public Property ProcFileName As String
            Get
                Return Notes
            End Get
            Set(value As String)
                Notes = value
            End Set
        End Property
        Public ProcId As Integer
        Public PType As Integer
        Public RefCapacity As Integer
        Public RefCount As Integer
        Public References() As LinkCell
        Public RefX As Integer
        Public RefY As Integer
        Public ReorderNum As Integer
        Public ScrnLoc As Integer
        Public SortValue As Integer
        Public SpacerRow As Integer
        Public State As Integer
        Public SubType As Integer
        Public TabNum As Integer
        Public TabNumber As Integer
        Public ValueCount As Integer
        Public VariableID As Integer
        Public VariableNum As Integer
        Public vCount As Integer
        Public Ylocation As Integer
        Public BoxPlotShade As Integer
        Public BoxPlotVertical As Integer
        Public ci1LenN As Integer
        Public ci1LenP As Integer
        Public ci2LenN As Integer
        Public ci2LenP As Integer
        Public CommandRowStock As Integer
        Public CovLen As String
        Public Fmt As Integer
        Public Graph As Integer
        Public Group As Integer
        Public Grp As Integer
        Public Heading As String
        Public ItemIndex As Integer
        Public MCARows As Integer
        Public MnMxRows As Integer
        Public MnMxRowsB As Integer
        Public nCaVariables As Integer
        Public NowString As String
        Public Qtls As String
        Public RepeatRows As Integer
        Public SplitVar As String
        Public Stats As Integer
        Public sVar_Flag As String
        Public TextType As Integer
        Public ValLabel As String
        Public VarNo As Integer
        Public VarRow As Integer

        Public PlotSubType As Integer
        Public ShowAlpha As Integer
        Public ShowNoInt As Integer
        Public ShowRadiusPct As Integer

        ''' <summary>1 when the panel shows the record (its row is in the tab layout), else 0: a record hidden by its entry's current item (fieldRow -1) is not asked.</summary>
        Public ReadOnly Property IsAsked As Integer
            Get
                Return If(fieldRow <> -1, 1, 0)
            End Get
        End Property
        Public Property Alpha As Integer
            Get
                Return ShowAlpha
            End Get
            Set(value As Integer)
                ShowAlpha = value
            End Set
        End Property
        Public Property XY_ShowAlpha As Integer
            Get
                Return ShowAlpha
            End Get
            Set(value As Integer)
                ShowAlpha = value
            End Set
        End Property
        Public Property RandomVarDefault As Integer
            Get
                Return ShowAlpha
            End Get
            Set(value As Integer)
                ShowAlpha = value
            End Set
        End Property
        Public Property Noint As Integer
            Get
                Return ShowNoInt
            End Get
            Set(value As Integer)
                ShowNoInt = value
            End Set
        End Property
        Public Property XY_ShowNoInt As Integer
            Get
                Return ShowNoInt
            End Get
            Set(value As Integer)
                ShowNoInt = value
            End Set
        End Property
        Public Property CovVarDefault As Integer
            Get
                Return ShowNoInt
            End Get
            Set(value As Integer)
                ShowNoInt = value
            End Set
        End Property
        Public Property Rpct As Integer
            Get
                Return ShowRadiusPct
            End Get
            Set(value As Integer)
                ShowRadiusPct = value
            End Set
        End Property
        Public Property XY_Showradiuspct As Integer
            Get
                Return ShowRadiusPct
            End Get
            Set(value As Integer)
                ShowRadiusPct = value
            End Set
        End Property
        Public Property CompVarDefault As Integer
            Get
                Return ShowRadiusPct
            End Get
            Set(value As Integer)
                ShowRadiusPct = value
            End Set
        End Property
        Public Property Plot_sub1 As Integer
            Get
                Return PlotSubType
            End Get
            Set(value As Integer)
                PlotSubType = value
            End Set
        End Property
        Public Property XY_PlotSubType As Integer
            Get
                Return PlotSubType
            End Get
            Set(value As Integer)
                PlotSubType = value
            End Set
        End Property
        Public Property NProc As Integer
            Get
                Return PlotSubType
            End Get
            Set(value As Integer)
                PlotSubType = value
            End Set
        End Property
        Public Property PlotTypeSub As Integer
            Get
                Return PlotSubType
            End Get
            Set(value As Integer)
                PlotSubType = value
            End Set
        End Property
        Public Property Answers As Object()
            Get
                Return Values
            End Get
            Set(value As Object())
                Values = value
            End Set
        End Property
        Public Property asnVar As Object()
            Get
                Return Values
            End Get
            Set(value As Object())
                Values = value
            End Set
        End Property
        Public Property caVariables As Object()
            Get
                Return Values
            End Get
            Set(value As Object())
                Values = value
            End Set
        End Property
        Public Property CheckBox As Object()
            Get
                Return Values
            End Get
            Set(value As Object())
                Values = value
            End Set
        End Property
        Public Property Choices As Object()
            Get
                Return Values
            End Get
            Set(value As Object())
                Values = value
            End Set
        End Property
        Public Property Con As Object()
            Get
                Return Values
            End Get
            Set(value As Object())
                Values = value
            End Set
        End Property
        Public Property Control As Object()
            Get
                Return Values
            End Get
            Set(value As Object())
                Values = value
            End Set
        End Property
        Public Property Data As Object()
            Get
                Return Values
            End Get
            Set(value As Object())
                Values = value
            End Set
        End Property
        Public Property Decimals As Object()
            Get
                Return Values
            End Get
            Set(value As Object())
                Values = value
            End Set
        End Property
        Public Property DefaultDecimals As Object()
            Get
                Return Values
            End Get
            Set(value As Object())
                Values = value
            End Set
        End Property
        Public Property F70_RunBy As Object()
            Get
                Return Values
            End Get
            Set(value As Object())
                Values = value
            End Set
        End Property
        Public Property FilespecArray As Object()
            Get
                Return Values
            End Get
            Set(value As Object())
                Values = value
            End Set
        End Property
        Public Property Formula As Object()
            Get
                Return Values
            End Get
            Set(value As Object())
                Values = value
            End Set
        End Property
        Public Property GridArraySize As Object()
            Get
                Return Values
            End Get
            Set(value As Object())
                Values = value
            End Set
        End Property
        Public Property InString As Object()
            Get
                Return Values
            End Get
            Set(value As Object())
                Values = value
            End Set
        End Property
        Public Property Items As Object()
            Get
                Return Values
            End Get
            Set(value As Object())
                Values = value
            End Set
        End Property
        Public Property Itm As Object()
            Get
                Return Values
            End Get
            Set(value As Object())
                Values = value
            End Set
        End Property
        Public Property List As Object()
            Get
                Return Values
            End Get
            Set(value As Object())
                Values = value
            End Set
        End Property
        Public Property MessageLabel As Object()
            Get
                Return Values
            End Get
            Set(value As Object())
                Values = value
            End Set
        End Property
        Public Property Names As Object()
            Get
                Return Values
            End Get
            Set(value As Object())
                Values = value
            End Set
        End Property
        Public Property Options As Object()
            Get
                Return Values
            End Get
            Set(value As Object())
                Values = value
            End Set
        End Property
        Public Property PD As Object()
            Get
                Return Values
            End Get
            Set(value As Object())
                Values = value
            End Set
        End Property
        Public Property PlotPropertiesArray As Object()
            Get
                Return Values
            End Get
            Set(value As Object())
                Values = value
            End Set
        End Property
        Public Property ProbPlotSubType As Object()
            Get
                Return Values
            End Get
            Set(value As Object())
                Values = value
            End Set
        End Property
        Public Property Rows As Object()
            Get
                Return Values
            End Get
            Set(value As Object())
                Values = value
            End Set
        End Property
        Public Property SerNN As Object()
            Get
                Return Values
            End Get
            Set(value As Object())
                Values = value
            End Set
        End Property
        Public Property Settings As Object()
            Get
                Return Values
            End Get
            Set(value As Object())
                Values = value
            End Set
        End Property
        Public Property Stress As Object()
            Get
                Return Values
            End Get
            Set(value As Object())
                Values = value
            End Set
        End Property
        Public Property StrVarData As Object()
            Get
                Return Values
            End Get
            Set(value As Object())
                Values = value
            End Set
        End Property
        Public Property Text As Object()
            Get
                Return Values
            End Get
            Set(value As Object())
                Values = value
            End Set
        End Property
        Public Property V2 As Object()
            Get
                Return Values
            End Get
            Set(value As Object())
                Values = value
            End Set
        End Property
        Public Property Val As Object()
            Get
                Return Values
            End Get
            Set(value As Object())
                Values = value
            End Set
        End Property
        Public Property Value As Object()
            Get
                Return Values
            End Get
            Set(value As Object())
                Values = value
            End Set
        End Property
        Public Property VarList As Object()
            Get
                Return Values
            End Get
            Set(value As Object())
                Values = value
            End Set
        End Property
        Public Property VarValue As Object()
            Get
                Return Values
            End Get
            Set(value As Object())
                Values = value
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' The titles and axis labels of one analysis chart.
    ''' </summary>
    <Serializable()> _
    Public Structure AnalysisRow
        Public Title As String
        Public SubTitle As String
        Public Footnote As String
        Public XLabel As String
        Public YLabel As String
        Public XVar As String
        Public YVar As String
        Public XVarText As String
        Public YVarText As String
    End Structure

    ''' <summary>
    ''' The number formats of a report's columns.
    ''' </summary>
    <Serializable()> _
    Public Structure DecimalFormatType
        Public Beta As String
        Public Mean As String
        Public Predicted As String
        Public Prob As String
        Public Prop As String
        Public Ratio As String
        Public Resid As String
        Public SD As String
        Public TS As String
    End Structure

    ''' <summary>
    ''' A selected observation: its row and its values.
    ''' </summary>
    <Serializable()> _
    Public Structure SelectedRecord
        Public obsIndex As Integer
        Public Values() As Double
    End Structure

    ''' <summary>
    ''' A group of observations with equal values: the values and the codes of the group.
    ''' </summary>
    <Serializable()> _
    Public Structure GroupRecord
        Public Values() As Object
        Public Codes() As Integer
    End Structure

    ''' <summary>
    ''' A procedure file label: its file name and numbers. ParseVersionSuffix sets the name, stripped
    ''' of its suffix, and AddContextNum (-1 for the 200 codes); a panel label reads the same two as
    ''' its option label and bold flag.
    ''' </summary>
    <Serializable()> _
    Public Structure LabelInfo
        Public ProcFileName As String
        Public AddContextNum As Integer
        Public FileSubNum As Integer
        Public Property OptionLabel As String
            Get
                Return ProcFileName
            End Get
            Set(value As String)
                ProcFileName = value
            End Set
        End Property
        Public Property BoldFlag As Integer
            Get
                Return AddContextNum
            End Get
            Set(value As Integer)
                AddContextNum = value
            End Set
        End Property
    End Structure

End Module
End Namespace
