Imports System.IO

Namespace Charting
Partial Module FileHelpers

    Public Function CopyDirectory(ByVal sourcePath As String, ByVal targetPath As String, Optional ByVal noPrompt As Boolean = _
    False, Optional ByVal normalizeNames As Boolean = False) As Boolean
        ' The code checks to see if the destination argument has an ending
        ' separator and if it does not, adds it.
        '
        ' Then, the code gets the entries of the source directory using
        ' the Directory.GetFileSystemEntries method.
        '
        ' Next, the code creates the destination directory if needed
        ' and then copies each file to it.
        '
        ' Finally, the code calls this function for each subdirectory
        ' to do the recursive copying.


        Dim Files As String()
        Dim SourceDirectory As String
        Dim DirName As String
        Dim DirNamen As String

        Try

            If Not (Directory.Exists(sourcePath)) Then
                Throw New DirectoryNotFoundException(StringTable2.GetText(497564) & sourcePath & StringTable2.GetText(264858))
            End If

            If Directory.Exists(targetPath) AndAlso noPrompt = False Then
                If MessageBox.Show(StringTable2.GetText(497564) & targetPath & StringTable2.GetText(497593), StringTable2.GetText(497763), _
                MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Cancel Then
                    Return True
                End If
            End If

            ' If the End of the directory paths are not present, add them.
            If Microsoft.VisualBasic.Right(targetPath, 1) <> System.IO.Path.DirectorySeparatorChar Then
                targetPath = targetPath & System.IO.Path.DirectorySeparatorChar
            End If

            ' If the destination directory does not exist, create the destination directory.
            If Not (Directory.Exists(targetPath)) Then
                MakeDirectory(targetPath)
            End If

            Files = System.IO.Directory.GetFileSystemEntries(sourcePath)

            Cursor.Current = Cursors.WaitCursor

            ' Now go through all the entries in the source directory.
            For Each SourceDirectory In Files

                If System.IO.Directory.Exists(SourceDirectory) Then

                    ' Get the directory name.
                    DirName = SourceDirectory

                    If Microsoft.VisualBasic.Right(DirName, 1) <> System.IO.Path.DirectorySeparatorChar Then
                        DirName = DirName & System.IO.Path.DirectorySeparatorChar
                    End If

                    If Not (System.IO.Path.GetDirectoryName(DirName) = System.IO.Path.GetDirectoryName(targetPath)) Then

                        ' Create the new directory and copy over the files.
                        DirNamen = targetPath + System.IO.Path.GetFileName(SourceDirectory)

                        ' Recursively call this method to establish all of the files and subdirectories in the subdirectories.
                        If Not CopyDirectory(DirName, DirNamen, True, normalizeNames) Then
                            Return False
                        End If

                    End If

                Else

                    ' Get the file name.
                    Dim nfilen As String = System.IO.Path.GetFileName(SourceDirectory)

                    If normalizeNames Then
                        ' Retype to Ansi
                        nfilen = OutlineBuilder.NormalizeText(nfilen)
                    End If

                    ' Copy the files into the new directory.
                    System.IO.File.Copy(SourceDirectory, targetPath & nfilen, True)

                    System.Windows.Forms.Application.DoEvents()

                End If

            Next

            Cursor.Current = Cursors.Default

            Return True

        Catch odne As DirectoryNotFoundException

            Cursor.Current = Cursors.Default
            MsgBox(odne.Message, MsgBoxStyle.Exclamation, StringTable2.GetText(497782))
            Return False

        Catch mne As Exception

            MsgBox(StringTable2.GetText(497813), MsgBoxStyle.Exclamation, StringTable2.GetText(497922))
            Cursor.Current = Cursors.Default
            Return False

        End Try

    End Function

    Public Function IsValidDirectoryPath(ByRef directoryPath As String) As Boolean

        Try
            Dim nv As String = LineParser.CleanText(directoryPath)

            If Len(nv) = 0 Then
                'No value
                Return False
            End If

            If InStr(nv, StringTable2.GetText(181313)) > 0 Then
                Return False
            End If

            If InStr(nv, StringTable2.GetText(269294)) > 0 Then
                Return False
            End If

            Dim np As Integer = 0

            nv = PathHelpers.NormalizePathPrefix(np, nv)

            Dim yf As New System.IO.DirectoryInfo(nv)

            If yf.Exists = True Then
                Return True
            Else
                Return False
            End If

        Catch b As Exception

            If Err.Number = 55 Then
                'Allow the directory information function to pick up other errors
                Return True
            End If

            Return False
        End Try

    End Function

    Public Function ShowFileDialog(ByRef fileName As String, ByRef filterIndex As Int32, ByVal filter As String, ByVal defaultExt As String, _
    ByVal title As String) As DialogResult

        Dim nNewDir As String
        Dim nFileName As String

        Try

            ReportSettings.OpenDialog.DereferenceLinks = True
            ReportSettings.OpenDialog.AddExtension = True
            ReportSettings.OpenDialog.CheckFileExists = True
            ReportSettings.OpenDialog.AutoUpgradeEnabled = True
            ReportSettings.OpenDialog.Title = title

            ' The Open file dialog box opens to the first file in the list
            ' Set the file name

            Call SplitPath(fileName, nNewDir, nFileName)
            ReportSettings.OpenDialog.FileName = nFileName

            ' If directory (Windows will typically append a \)
            If IsValidDirectoryPath(nNewDir) Then
                ReportSettings.OpenDialog.InitialDirectory = nNewDir
            Else
                ReportSettings.OpenDialog.InitialDirectory = ReportSettings.DefaultDirectory
            End If

            'Specify the file type
            ReportSettings.OpenDialog.Filter = filter

            ' Set the filter since the user can change this
            ReportSettings.OpenDialog.FilterIndex = filterIndex

            ' Display the open file dialog box
            Dim yt As DialogResult = ReportSettings.OpenDialog.ShowDialog

            ' If the user has not cancelled, save the response and the file name
            If yt = DialogResult.OK Then
                filterIndex = ReportSettings.OpenDialog.FilterIndex
                fileName = LineParser.CleanText(ReportSettings.OpenDialog.FileName)
            End If

            Return yt

        Catch b As Exception
            'Cancel results if canceled or an error occured
            Return DialogResult.Cancel

        End Try

    End Function

    Public Function GetParentPath(ByRef fullPath As String) As String

        Dim Mtstr As String
        Dim y As Int32
        Dim nl As Int32
        Dim nInstr As Int32

        nl = Len(fullPath)
        nInstr = 0

        For y = nl To 1 Step -1

            Mtstr = Mid(fullPath, y, 1)
            If Mtstr = StringTable2.GetText(148695) Or Mtstr = StringTable2.GetText(175667) Or Mtstr = StringTable2.GetText(318739) Then
                nInstr = y
                Exit For
            End If

        Next

        If nInstr > 0 Then
            GetParentPath = Trim(Microsoft.VisualBasic.Left(fullPath, nInstr))
        Else
            GetParentPath = StringTable2.GetText(993)
        End If

        Exit Function

    End Function

    Public Sub ReadVariant(ByRef fileNumber As Int32, ByRef value As Object)

        Dim dblValue As Double
        Dim shortValue As Short
        Dim intValue As Integer
        Dim textLength As Short
        Dim textValue As String
        Dim typeCode As Short

        FileGet(fileNumber, typeCode)
        Select Case typeCode
            Case VariantType.String

                ' Non recursive
                FileGet(fileNumber, textLength)

                If textLength > 0 Then
                    textValue = Space(textLength)  ' Preserve allocated length
                    FileGet(fileNumber, textValue, , False)
                    value = textValue
                Else
                    value = StringTable2.GetText(993)
                End If

            Case VariantType.Short
                FileGet(fileNumber, shortValue)
                value = shortValue

            Case VariantType.Integer
                FileGet(fileNumber, intValue)
                value = intValue

            Case VariantType.Single
                Dim nva As Single
                FileGet(fileNumber, nva)
                value = nva

            Case VariantType.Double
                FileGet(fileNumber, dblValue)
                value = dblValue

            Case VariantType.Currency, VariantType.Date
                FileGet(fileNumber, dblValue)
                value = dblValue

            Case VariantType.Empty
                value = Nothing

            Case VariantType.Null
                value = Nothing

            Case Else
                value = Nothing
        End Select

    End Sub

    Public Sub WriteVariant(ByRef fileNumber As Int32, ByRef value As Object)
        ' This code uses the following approach to writing different subtypes of
        ' Variant to a file:
        '
        ' The Variant subtype is saved to the file to make reading it back easier.
        '
        ' For VT_BSTR subtypes, the string length is saved first, followed by the
        ' string data. When read, the length is used to figure out how many
        ' characters to read to fill the target variable.
        '
        ' For non-string Variants, Put just writes the Variant type information
        ' and the Variant contents to file. The VT_ARRAY type cannot be written to file.

        Dim dblValue As Double
        Dim shortValue As Short
        Dim intValue As Integer
        Dim textLength As Short
        Dim textValue As String
        Dim typeCode As Short
        Dim nva As Single

        typeCode = VarType(value)

        ' Save the type so you'll know what to do when reading it back
        FilePut(fileNumber, typeCode)

        ' Write the contents of the Variant to the file.
        Select Case typeCode

            Case VariantType.String
                textValue = CStr(value)
                textLength = Len(textValue)
                FilePut(fileNumber, textLength)

                If textLength > 0 Then
                    ' Fix string length to avoid embedded length info.
                    FilePut(fileNumber, textValue, , False)
                End If

            Case VariantType.Short

                shortValue = CShort(value)
                FilePut(fileNumber, shortValue)

            Case VariantType.Integer

                intValue = CInt(value)
                FilePut(fileNumber, intValue)

            Case VariantType.Single

                nva = CSng(value)
                FilePut(fileNumber, nva)

            Case VariantType.Double

                dblValue = CDbl(value)
                FilePut(fileNumber, dblValue)

            Case VariantType.Currency, VariantType.Date

                If typeCode = VariantType.Date Then
                    dblValue = CDate(value).ToOADate
                Else
                    dblValue = CDbl(value)
                End If
                FilePut(fileNumber, dblValue)

            Case VariantType.Empty
                ' no data allowed

            Case VariantType.Null
                ' no data allowed

            Case VariantType.Object
                ' not allowed

        End Select

    End Sub

    Public Sub ReadTextField(ByRef fileNumber As Int32, ByRef field As String)

        Dim np As String
        Dim nchar As String

        field = StringTable2.GetText(993)

        Do While Not EOF(fileNumber)

            np = InputString(fileNumber, 1)

            If np = StringTable2.GetText(313260) Then
                If Not EOF(fileNumber) Then
                    nchar = InputString(fileNumber, 1)

                    If nchar = StringTable2.GetText(175664) Then

                        Exit Do
                    Else
                        Seek(fileNumber, Seek(fileNumber) - 1)
                        Exit Do
                    End If
                End If

            Else

                If np = StringTable2.GetText(175664) Then
                    Exit Do
                Else
                    field = field & np
                End If

            End If

        Loop

    End Sub

    Public Function WrapText(ByVal text As String, ByVal maxLength As Integer) As Object

        Dim nStrings(0) As String
        Dim nName As String = text
        Dim nc As Integer

        Try

            If Len(text) > maxLength Then

                nc = LineParser.GetColumnCount(text, StringTable2.GetText(148695), nStrings)

                If nc >= 2 Then

                    nName = StringTable2.GetText(993)

                    ' Try to leave out names until the result fits
                    For y = 2 To nc - 2

                        nName = nStrings(1) & StringTable2.GetText(497975)

                        For z = y + 1 To nc - 1
                            nName = nName & nStrings(z) & StringTable2.GetText(148695)
                        Next

                        nName = nName & nStrings(nc)

                        If Len(nName) <= maxLength Then
                            Exit Try
                        End If

                    Next

                    Return StringTable2.GetText(497966) & nStrings(nc)
                Else
                    Return text
                End If

            End If

        Catch d23 As Exception

            ' If anything goes wrong, display the original string
            Return text

        End Try

        Return nName

    End Function

    Public Sub ReadDataFileVariant(ByRef source As DataFile, ByRef value As Object)

        If Not source.IsEndOfFile() Then
            Select Case source.ReadByte()
                Case VariantType.Empty
                    value = Nothing
                Case VariantType.Short
                    value = source.ReadShort()
                Case VariantType.Integer
                    value = source.ReadInteger()
                Case VariantType.Long
                    value = source.ReadLong()
                Case VariantType.Single
                    value = source.ReadSingle()
                Case VariantType.Double
                    value = source.ReadDouble()
                Case VariantType.Date
                    value = Date.FromOADate(source.ReadDouble())
                Case VariantType.String
                    value = source.ReadString()
                Case Else
                    value = source.ReadString()
            End Select

        End If

    End Sub

    Public Sub WriteDataFileVariant(ByRef target As DataFile, ByRef value As Object)

        If value IsNot Nothing Then

            Dim g As VariantType = VarType(value)

            target.Write(CByte(g))

            Select Case g
                Case VariantType.Short
                    target.Write(CShort(value))
                Case VariantType.Integer
                    target.Write(CInt(value))
                Case VariantType.Long
                    target.Write(CLng(value))
                Case VariantType.Single
                    target.Write(CSng(value))
                Case VariantType.Double
                    target.Write(CDbl(value))
                Case VariantType.Date
                    target.Write(CDate(value).ToOADate)
                Case VariantType.String
                    target.Write(CStr(value))
                Case Else
                    target.Write(CStr(value))
            End Select

        Else

            ' Null value
            target.Write(CByte(0))

        End If

    End Sub
End Module
End Namespace
