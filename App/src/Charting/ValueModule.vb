' Declares a serializable record, ValueType, together with a Clone method that copies it. The
' record holds a value with its row, VarNo and VarId, its missing-value data, its ValueSelect
' settings, the powertrans, addconstant and formatflag settings, a Format string and a ValOrder
' array.
Imports FarPoint.Win.Spread.UndoRedo
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.Constants
Imports System.Data.SqlTypes
Imports FarPoint.Win.Spread
Imports System.Windows.Forms
Imports FarPoint.Win
Imports FarPoint.Win.Spread.CellType
Imports BRAVATRO.EditorFunc
Imports BRAVATRO.Enums

Namespace Charting
Partial Public Module ValueModule
    ''' <summary>
    ''' Serializable makes every field part of binary serialization, so any object stored in Value
    ''' or in the object arrays must be serializable too.
    ''' </summary>
    <Serializable>
    Structure ValueType
        Implements ICloneable
        Dim Value As Object
        Dim InternalType As _InternalType
        Public DataType As DataKind
        Dim Row As Integer
        Dim VarNo As Integer
        Dim IsMissing As Boolean
        Dim NumMissing As Integer
        Dim Missing As Object()
        Public ValueSelect As GetValueSelectType
        Dim powertrans As Integer
        Dim addconstant As Double
        Dim formatflag As Integer
        Dim Format As String
        Dim ValOrder As Object()
        Dim VarId As Integer

        ''' <summary>
        ''' Copies every field. Value is copied as a reference, so any object it points to is shared
        ''' with the clone.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim temp As New ValueType
            temp.Value = Value
            temp.InternalType = InternalType
            temp.DataType = DataType
            temp.Row = Row
            temp.VarNo = VarNo
            temp.IsMissing = IsMissing
            temp.NumMissing = NumMissing
            ' Array.Clone gives a new array holding the same element references, so replacing an
            ' element in one copy leaves the other unchanged. A Nothing array stays Nothing.
            If Missing IsNot Nothing Then temp.Missing = DirectCast(Missing.Clone, Object())
            ' ValueSelect is copied through its own Clone and cast back to GetValueSelectType.
            temp.ValueSelect = DirectCast(ValueSelect.Clone, GetValueSelectType)
            temp.powertrans = powertrans
            temp.addconstant = addconstant
            temp.formatflag = formatflag
            temp.Format = Format
            If ValOrder IsNot Nothing Then temp.ValOrder = DirectCast(ValOrder.Clone, Object())
            temp.VarId = VarId
            Return temp
        End Function

    End Structure
End Module
End Namespace
