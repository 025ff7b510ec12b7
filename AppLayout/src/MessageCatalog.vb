''' <summary>
''' Fills a caller's message-line array for a fixed set of codes and declares the record structures
''' the program works with. SetCodeMessages picks one slot-1 key per code group and uses the same
''' two keys for slots 4 and 6 in every arm, taking each text from StringTable.Lookup. Codes it does
''' not list leave the caller's array as passed. The structures are value types with public fields,
''' and several nest others by value: CoordinateBlock sits inside WrapperEntry and ModelRecord, and
''' a ProfileRecord sits inside ExtendedRecord.
''' </summary>
Module MessageCatalog
    ''' <summary>
    ''' code is taken ByRef but never assigned here. There is no Case Else, so a code outside these
    ''' arms, such as 166, returns with lines exactly as the caller passed it, including Nothing.
    ''' </summary>
    Public Sub SetCodeMessages(ByRef code As Integer, ByRef lines() As String)
        Select Case code
            Case 164
                ' ReDim without Preserve discards whatever array the caller passed. lines always
                ' ends up with indices 0 to 6, and slots 0, 2, 3 and 5 stay Nothing.
                ReDim lines(6)
                lines(1) = StringTable.Lookup(781947)
                lines(4) = StringTable.Lookup(551926)
                lines(6) = StringTable.Lookup(551953)
            Case 165
                ReDim lines(6)
                lines(1) = StringTable.Lookup(781988)
                lines(4) = StringTable.Lookup(551926)
                lines(6) = StringTable.Lookup(551953)
            ' Four codes share one slot-1 key, so 189 and 212 produce identical arrays. To give
            ' one code distinct text, move it into its own Case.
            Case 189, 211, 212, 213
                ReDim lines(6)
                lines(1) = StringTable.Lookup(782031)
                lines(4) = StringTable.Lookup(551926)
                lines(6) = StringTable.Lookup(551953)
            ' Mirrors the previous arm with its own slot-1 key: 190 and 214 to 216 all yield the
            ' same array.
            Case 190, 214, 215, 216
                ReDim lines(6)
                lines(1) = StringTable.Lookup(782092)
                lines(4) = StringTable.Lookup(551926)
                lines(6) = StringTable.Lookup(551953)
        End Select
    End Sub

    ''' <summary>
    ''' Entries stores LabelEntry values inline. ItemIndices and Entries are Nothing until
    ''' allocated, and copying a DataRecord copies only the array references, so both copies share
    ''' the same elements.
    ''' </summary>
    Public Structure DataRecord
        Public Id As Integer
        Public Title As String
        Public Version As Integer
        Public Description As String
        Public ItemIndices() As Integer
        Public FirstValue As Integer
        Public SecondValue As Integer
        Public Flags As Integer
        Public Entries() As LabelEntry
        Public TotalCount As Integer
    End Structure

    ''' <summary>
    ''' Volumes is three-dimensional. Tag is typed Object, so a number stored there is boxed.
    ''' </summary>
    Public Structure ArrayRecord
        Public Order As Integer
        Public Tag As Object
        Public Codes() As Integer
        Public Volumes(,,) As Double
        Public Weights() As Double
        Public Offsets() As Double
    End Structure

    ''' <summary>
    ''' Codes here is a single Integer, unlike the Codes array in ArrayRecord.
    ''' </summary>
    Public Structure MeasureRecord
        Public Sequence As Integer
        Public Payload As Object
        Public Order As Integer
        Public Ratio As Double
        Public Rows As Integer
        Public Columns As Integer
        Public Codes As Integer
    End Structure

    Public Structure SmallRecord
        Public Kind As Integer
        Public Rank As Integer
        Public Samples() As Double
    End Structure

    ''' <summary>
    ''' Profile embeds one ProfileRecord by value, while Profiles, Models and Wrappers are arrays. A
    ''' default ExtendedRecord therefore already has a Profile whose numbers are zero and whose
    ''' arrays are Nothing.
    ''' </summary>
    Public Structure ExtendedRecord
        Public Scale As Double
        Public Caption As String
        Public Mode As Integer
        ''' <summary>
        ''' The brackets are needed because Alias, like Step and Default below, is a Visual Basic
        ''' keyword.
        ''' </summary>
        Public [Alias] As String
        Public Comment As String
        Public Source As String
        Public Target As String
        Public Prefix As String
        Public Suffix As String
        Public Remarks As String
        Public Models() As ModelRecord
        Public Arguments() As Object
        Public StartRow As Integer
        Public EndRow As Integer
        Public StartColumn As Integer
        Public EndColumn As Integer
        Public Depth As Integer
        Public Phase As Integer
        Public Stage As Integer
        Public Revision As Integer
        Public Marks() As Integer
        Public Readings() As Double
        Public Index As Integer
        Public Group As Integer
        Public Channel As Integer
        Public Slot As Integer
        Public Batch As Integer
        Public Pass As Integer
        Public [Step] As Integer
        Public Limit As Integer
        Public Profile As ProfileRecord
        Public Profiles() As ProfileRecord
        Public Wrappers() As WrapperEntry
    End Structure

    ''' <summary>
    ''' Every field is a Double except Mode, and the whole block is copied whenever a WrapperEntry
    ''' or ModelRecord holding it is assigned.
    ''' </summary>
    Public Structure CoordinateBlock
        Public MinX As Double
        Public MinY As Double
        Public MaxX As Double
        Public MaxY As Double
        Public Mode As Integer
        Public Latitude As Double
        Public Longitude As Double
        Public Altitude As Double
        Public Pitch As Double
        Public Roll As Double
        Public Yaw As Double
    End Structure

    Public Structure LabelEntry
        Public Key As Integer
        Public Text As String
        Public Positions As Integer
        Public Start As Integer
        Public Length As Integer
    End Structure

    ''' <summary>
    ''' Holds one CoordinateBlock by value; ExtendedRecord and ProfileRecord keep arrays of these.
    ''' </summary>
    Public Structure WrapperEntry
        Public Coordinates As CoordinateBlock
    End Structure

    Public Structure ModelRecord
        Public Coordinates As CoordinateBlock
        Public Inputs() As Double
        Public Outputs() As Double
        Public Kind As Integer
        Public Label As String
        Public Minimum As Double
        Public Maximum As Double
        Public [Default] As Object
        Public Dimension As Integer
        Public Means() As Double
        Public Deviations() As Double
        Public Matrix(,) As Double
    End Structure

    ''' <summary>
    ''' Vector, Curve, Knots and Wrappers are Nothing in a default instance, and every scalar field
    ''' starts at zero.
    ''' </summary>
    Public Structure ProfileRecord
        Public Vector() As Double
        Public Alpha As Double
        Public Beta As Double
        Public Gamma As Double
        Public Delta As Double
        Public Epsilon As Double
        Public Zeta As Double
        Public Eta As Double
        Public Theta As Double
        Public Iota As Double
        Public Kappa As Double
        Public Lambda As Double
        Public Mu As Double
        Public Nu As Double
        Public Curve() As Double
        Public Sigma As Double
        Public Tau As Double
        Public Knots() As Double
        Public Phi As Double
        Public Chi As Double
        Public Psi As Double
        Public Omega As Double
        Public Rho As Double
        Public Wrappers() As WrapperEntry
    End Structure
End Module
