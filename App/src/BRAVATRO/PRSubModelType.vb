Namespace BRAVATRO
    ''' <summary>
    ''' One Poisson regression submodel: the active design columns (IXD(1..NumActiveXs)), their
    ''' coefficients, the inverse of X'WX (XXI), the iterations run, the log likelihood and the
    ''' error code of the last solve (ier).
    ''' </summary>
    Public Structure PRSubModelType
        Dim NumActiveXs As Integer
        Dim IXD() As Integer
        Dim Beta() As Double
        Dim XXI(,) As Double
        Dim Iterations As Integer
        Dim LogLike As Double
        Dim ier As Integer
    End Structure
End Namespace
