Namespace Charting

''' <summary>
''' Saves the data window in a file type other than the program's own: delimited text (comma for
''' CSV, the file's delimiter otherwise), with the variable names first when ExportVarNames is set
''' and MissingIndicator in empty cells. The other types are written by an outside converter that
''' is not here: HasProblem reports them. GetOutOfSub is set when the file cannot be written.
''' </summary>
Friend Class SaveDataFileClass
    Inherits System.ComponentModel.Component

    Public ImportInfo As ImportSettings.FileInfoType
    Public GetOutOfSub As Boolean
    Public HasProblem As Boolean

    Public Sub InitializeSaveDataFile(ByVal info As ImportSettings.FileInfoType, ByVal quiet As Boolean)
        ImportInfo = CType(info.Clone(), ImportSettings.FileInfoType)
        Select Case ImportInfo.Type
            Case ValueModule._FileList.ASCII_CSV
                WriteDelimited(",")
            Case ValueModule._FileList.ASCII_Delimited
                WriteDelimited(If(Len(ImportInfo.Delimiter) = 1, ImportInfo.Delimiter, vbTab))
            Case Else
                HasProblem = True
        End Select
    End Sub

    Private Sub WriteDelimited(ByVal delimiter As String)
        Dim sheet As FarPoint.Win.Spread.SheetView = AppContext.ChartFormFactory.ActiveForm().DataSheet
        Dim columns As Integer = ReportSettings.SortColumnIndex
        Dim rows As Integer = sheet.NonEmptyRowCount
        Try
            Using writer As New System.IO.StreamWriter(ImportInfo.Name(0))
                Dim fields(columns - 1) As String
                If ImportInfo.ExportVarNames Then
                    For c As Integer = 1 To columns
                        fields(c - 1) = Quote(CStr(ExportHelpers.GetFieldValue(ImportSettings.VariableField.Column2, c)), delimiter)
                    Next c
                    writer.WriteLine(String.Join(delimiter, fields))
                End If
                For r As Integer = 1 To rows
                    For c As Integer = 1 To columns
                        Dim value As Object = ExportHelpers.GetCellValue(sheet, r, c)
                        If value Is Nothing OrElse CStr(value) = "" Then
                            fields(c - 1) = ImportInfo.MissingIndicator
                        Else
                            fields(c - 1) = Quote(CStr(value), delimiter)
                        End If
                    Next c
                    writer.WriteLine(String.Join(delimiter, fields))
                Next r
            End Using
        Catch ex As System.IO.IOException
            GetOutOfSub = True
        Catch ex As UnauthorizedAccessException
            GetOutOfSub = True
        End Try
    End Sub

    ' A field holding the delimiter, a quote or a line break is written in quotes.
    Private Shared Function Quote(ByVal text As String, ByVal delimiter As String) As String
        If text.Contains(delimiter) OrElse text.Contains("""") OrElse text.Contains(vbLf) Then
            Return """" & text.Replace("""", """""") & """"
        End If
        Return text
    End Function

End Class
End Namespace
