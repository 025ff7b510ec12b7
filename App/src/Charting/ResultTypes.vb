' Holds report layout options and the containers for tables, regression results and cluster
' results. Each is a structure whose Clone returns a boxed copy in which array fields are
' duplicated rather than shared with the source. Tables are built in order:
' TableCollection.Allocate creates the slots, then Allocate runs on each TableData before labels
' or Cells are filled, because a table's arrays stay Nothing until its own Allocate runs. Cloning
' a collection walks every slot and clones each table, which in turn clones each cell. Value
' fields and String fields are copied by plain assignment.
Imports System.Math

Namespace Charting
Partial Module ResultTypes

#Region "Public Structures"

    ''' <summary>
    ''' Clone copies every field, and only Headers needs more than assignment, because a copied
    ''' structure would otherwise point at the same String array as the original.
    ''' </summary>
    Public Structure ReportOptions : Implements ICloneable
        ' Variables
        Dim RowSpacing As Integer
        Dim ColumnSpacing As Integer
        Dim Indent As Integer
        Dim Padding As Integer
        Dim Decimals As Integer
        Dim TitleLocation As BRAVATRO.Enums._ItemLoc
        Dim LabelLocation As BRAVATRO.Enums._ItemLoc
        Dim ValueLocation As BRAVATRO.Enums._ItemLoc
        Dim NoteLocation As BRAVATRO.Enums._ItemLoc
        Dim TitleContents As BRAVATRO.Enums._TableContents
        Dim LabelContents As BRAVATRO.Enums._TableContents
        Dim ValueContents As BRAVATRO.Enums._TableContents
        Dim NoteContents As BRAVATRO.Enums._TableContents
        Dim Alignment As Integer
        ''' <summary>
        ''' Headers is the one reference-type field that Clone duplicates; when it is Nothing the
        ''' copy keeps Nothing rather than getting an empty array.
        ''' </summary>
        Dim Headers() As String


        ' Functions
        Friend Function Clone() As Object Implements ICloneable.Clone
            ' A fresh local structure starts with default field values, so any field Clone does
            ' not set comes back as zero or Nothing; With can change it in place because it is a
            ' variable, not a property result.
            Dim ClonedFE As ReportOptions
            With ClonedFE
                .RowSpacing = RowSpacing
                .ColumnSpacing = ColumnSpacing
                .Indent = Indent
                .Padding = Padding
                .Decimals = Decimals
                .TitleLocation = TitleLocation
                .LabelLocation = LabelLocation
                .ValueLocation = ValueLocation
                .NoteLocation = NoteLocation
                .TitleContents = TitleContents
                .LabelContents = LabelContents
                .ValueContents = ValueContents
                .NoteContents = NoteContents
                .Alignment = Alignment
                ' Array.Clone returns Object, so this assignment relies on implicit conversion
                ' back to String(); the copy holds the same String instances, which cannot be
                ' modified in place.
                If Not Headers Is Nothing Then : .Headers = Headers.Clone : End If
            End With
            Return ClonedFE
        End Function
    End Structure 'ReportOptions

    Public Structure TableCollection : Implements ICloneable

        ''' <summary>
        ''' Count is set by Allocate, and Tables then has Count + 1 elements, so Count equals
        ''' Tables.GetUpperBound(0) right after allocation.
        ''' </summary>
        Dim Count As Integer
        Dim Tables() As TableData

        ''' <summary>Count tables, numbered from 1 (slot 0 unused); earlier tables are lost.</summary>
        Sub Allocate(ByVal Count_ As Integer)
            Count = Count_
            ' ReDim takes an upper bound, so Allocate(3) gives Tables(0) to Tables(3): four
            ' default TableData values whose arrays are Nothing until each one's own Allocate is
            ' called.
            ReDim Tables(Count)
        End Sub

        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim ClonedFE As TableCollection
            With ClonedFE
                .Count = Count
                ' A collection that was never allocated keeps Tables as Nothing, and so does its
                ' copy.
                If Not Tables Is Nothing Then
                    ' The bounds come from the array itself, not from Count, so the clone mirrors
                    ' every slot the array holds even if Count was changed by hand.
                    Dim UB0 As Integer = Tables.GetUpperBound(0)
                    ReDim .Tables(UB0)
                    Dim i0 As Integer
                    For i0 = 0 To UB0
                        ' Each slot, including the unused slot 0, is deep-copied through
                        ' TableData.Clone, and the boxed result is unboxed on assignment.
                        .Tables(i0) = Tables(i0).Clone
                    Next i0
                End If
            End With
            ' The copy is returned boxed as Object, so the caller must convert it back to
            ' TableCollection.
            Return ClonedFE
        End Function
    End Structure

    Public Structure TableData : Implements ICloneable

        Dim RowCount As Integer
        Dim ColumnCount As Integer
        Dim LayerCount As Integer
        Dim Title As String       ' Name of Table
        Dim Subtitle As String
        Dim XLabel As String
        Dim YLabel As String
        Dim RowLabels() As String
        Dim ColumnLabels() As String
        Dim LayerLabels() As String
        ''' <summary>
        ''' Cells is indexed (row, column); when LayerCount is above zero, the first dimension is
        ''' sized for LayerCount times RowCount rows (see Allocate).
        ''' </summary>
        Dim Cells(,) As Cell2       ' Table Data Array

        Sub Allocate(ByVal RowCount_ As Integer, _
                     ByVal ColumnCount_ As Integer, _
                     ByVal LayerCount_ As Integer)

            RowCount = RowCount_
            ColumnCount = ColumnCount_
            LayerCount = LayerCount_

            ' Each label array gets count + 1 elements. ReDim without Preserve drops any labels
            ' set earlier, so Allocate must come before the arrays are filled.
            ReDim RowLabels(RowCount)
            ReDim ColumnLabels(ColumnCount)
            ReDim LayerLabels(LayerCount)


            ' Example: RowCount 4, ColumnCount 3 and LayerCount 2 give Cells(8, 3), which is 9 by
            ' 4 elements; LayerCount 0 and LayerCount 1 both give Cells(4, 3).
            If LayerCount > 0 Then
                ReDim Cells(LayerCount * RowCount, ColumnCount)
            Else
                ReDim Cells(RowCount, ColumnCount)
            End If

        End Sub

        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim ClonedFE As TableData
            With ClonedFE
                .RowCount = RowCount
                .ColumnCount = ColumnCount
                .LayerCount = LayerCount
                .Title = Title
                .Subtitle = Subtitle
                .XLabel = XLabel
                .YLabel = YLabel
                ' The label arrays are copied so the clone can be relabelled without touching the
                ' source, and a Nothing array stays Nothing.
                If Not RowLabels Is Nothing Then : .RowLabels = RowLabels.Clone : End If
                If Not ColumnLabels Is Nothing Then : .ColumnLabels = ColumnLabels.Clone : End If
                If Not LayerLabels Is Nothing Then : .LayerLabels = LayerLabels.Clone : End If

                If Not Cells Is Nothing Then
                    ' The bounds are read from the source array rather than recomputed from the
                    ' counts, so the copy has exactly the source's shape.
                    Dim UB0 As Integer = Cells.GetUpperBound(0)
                    Dim UB1 As Integer = Cells.GetUpperBound(1)
                    ReDim .Cells(UB0, UB1)
                    Dim i0 As Integer
                    Dim i1 As Integer
                    For i0 = 0 To UB0
                        For i1 = 0 To UB1
                            ' Cells are copied one at a time through Cell2's own Clone rather than
                            ' with Array.Clone, which would give only a shallow copy of the array.
                            .Cells(i0, i1) = Cells(i0, i1).Clone
                        Next i1
                    Next i0
                End If
            End With
            Return ClonedFE
        End Function
    End Structure

#End Region

#Region "Group Structures"

    ''' <summary>
    ''' Marked Serializable for .NET serialization. Clone copies the Double fields directly and
    ''' calls ConLimitType.Clone for Ind and Mean.
    ''' </summary>
    <Serializable()> Public Structure RegressionType : Implements ICloneable

        Dim CooksD As Double
        Dim CovRatio As Double
        Dim DfFits As Double
        Dim Hat As Double
        Dim Ind As ConLimitType
        Dim Mean As ConLimitType
        Dim MSEi As Double
        Dim PressResidual As Double
        Dim Residual As Double
        Dim RStudent As Double
        Dim StdResidual As Double
        Dim Y As Double
        Dim Yhat As Double


        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim ClonedFE As RegressionType
            With ClonedFE
                .CooksD = CooksD
                .CovRatio = CovRatio
                .DfFits = DfFits
                .Hat = Hat
                ' These nested values go through their own Clone, so the copy follows whatever
                ' copying ConLimitType.Clone defines rather than plain assignment.
                .Ind = Ind.Clone
                .Mean = Mean.Clone
                .MSEi = MSEi
                .PressResidual = PressResidual
                .Residual = Residual
                .RStudent = RStudent
                .StdResidual = StdResidual
                .Y = Y
                .Yhat = Yhat

            End With
            Return ClonedFE
        End Function 'clone

    End Structure 'Regressiontype

    ''' <summary>
    ''' Every field is a number or a String, so Clone gives the same result as plain assignment of
    ''' the structure.
    ''' </summary>
    <Serializable()> Public Structure ClusterType : Implements ICloneable
        ' for outputting Cluster and Cluster Centers

        Dim NumRows As Integer
        Dim NumClusters As Integer
        Dim MaxRIndex As Integer
        Dim MaxCIndex As Integer
        Dim Sumsilhouette As Double
        Dim SumDistance As Double
        Dim MaxDistance As Double
        Dim Eps As Double
        Dim ObjFn As Double
        Dim DistTransform As Integer
        Dim FU As Double
        Dim Fu1 As Double
        Dim Du As Double
        Dim Du1 As Double
        Dim MaxIters As Integer
        Dim Fuzzifier As Double
        Dim Rightspace As Integer
        Dim Color As Integer
        Dim LineWidth As Integer
        Dim LabelName As String
        Dim RowsPerPlot As Integer
        Dim XStart As Integer
        Dim XStop As Integer


        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim ClonedFE As ClusterType
            With ClonedFE
                .NumRows = NumRows
                .NumClusters = NumClusters
                .MaxRIndex = MaxRIndex
                .MaxCIndex = MaxCIndex
                .Sumsilhouette = Sumsilhouette
                .SumDistance = SumDistance
                .MaxDistance = MaxDistance
                .Eps = Eps
                .ObjFn = ObjFn
                .DistTransform = DistTransform
                .FU = FU
                .Fu1 = Fu1
                .Du = Du
                .Du1 = Du1
                .MaxIters = MaxIters
                .Fuzzifier = Fuzzifier
                .Rightspace = Rightspace
                .Color = Color
                .LineWidth = LineWidth
                ' LabelName is the only reference field, and sharing the String needs no copy
                ' because strings are immutable.
                .LabelName = LabelName
                .RowsPerPlot = RowsPerPlot
                .XStart = XStart
                .XStop = XStop

            End With
            Return ClonedFE
        End Function 'clone
    End Structure 'ClusterType
#End Region

End Module
End Namespace
