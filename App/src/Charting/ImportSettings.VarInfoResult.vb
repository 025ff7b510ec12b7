Namespace Charting
Partial Module ImportSettings

    ''' <summary>What the transformation editor asks its caller to do with the variable.</summary>
    Public Enum VarTypeEnum
        Transformation
        NewIfThenTransformation
        NewRecodeTransformation
    End Enum

    ''' <summary>The answer of TransformEditFrm.EditTransform: the change asked for and the formula it carries.</summary>
    Public Structure VarInfoResult
        Public VarInfoModificationCode As VarTypeEnum
        Public Transform As String
    End Structure

End Module
End Namespace
