Imports Microsoft.VisualBasic.PowerPacks
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports System.IO

Partial Module LabelLayout

    Public Sub AddRecentFile(ByVal filePath$, ByVal panelIndex%)
        Dim foundSlot As Integer, slot As Integer, fileCount As Integer, files$()
        ' Keeps the last 20 recently opened files, newest first.
        If filePath <= "" Then Exit Sub
        If FileChecker.FileExists(filePath) = 0 Then Exit Sub
        ReDim files(0) ' Gets redimmed later.
        ListPanelFiles(fileCount, files, panelIndex)
        ' Determine if this file is already in the keyfile;
        ' and find the order if it is.
        foundSlot = 0
        ' Matching ignores case, and if a name appears twice the later slot wins.
        For slot = 1 To fileCount
            If UCase(files(slot)) = UCase(filePath) Then foundSlot = slot
        Next
        Select Case foundSlot
            Case 0
                ' New file. Move everything down a slot
                For slot = 20 To 2 Step -1
                    ' Slot 20 is overwritten, so files must reach index 20 after ListPanelFiles.
                    files(slot) = files(slot - 1)
                Next
                files(1) = filePath
                fileCount = fileCount + 1
            Case Else
                ' In the file list, but not on top. Move down until we get to the original
                For slot = foundSlot To 2 Step -1
                    files(slot) = files(slot - 1)
                Next
                files(1) = filePath
        End Select
        ' A new file added to a full list makes fileCount 21; this drops the oldest entry.
        If fileCount > 20 Then fileCount = 20 ' never keep a list more than 20 long.
        IniFile.WriteKey(IniFile.IniSections.MRU, ResourceStrings.Lookup(319988) & panelIndex, ResourceStrings.Lookup(319997), CStr(fileCount), True)
        For slot = 1 To fileCount
            IniFile.WriteKey(IniFile.IniSections.MRU, ResourceStrings.Lookup(319988) & panelIndex, ResourceStrings.Lookup(105664) & slot, files(slot), True)
        Next slot
        ApplyFileLabels(fileCount, files, panelIndex)
        Array.Clear(files, 0, files.Length)
    End Sub

    Public Sub CopyPanelValues(ByRef d() As SharedTypes.PanelObjType, ByRef e%, ByRef g As System.Windows.Forms.Form, ByVal i%)
        ' Copies D to V for all objects
        Dim j%, k%, m$
        ' An error on one object does not stop copying the rest.
        On Error Resume Next
        For j = 1 To e
            With d(j)
                ' Type -1 copies nothing, and type 48 skips ApplyTrialDefault.
                Select Case .Type
                    Case -1
                    Case 45
                        If SharedState.CurrentDirId = 0L Then
                            .V(0) = .D(0)
                        Else
                            m = CStr(.D(0))
                            ComplementFormula(m)
                            .V(0) = m
                        End If
                        For k = 1 To .Nd
                            .V(k) = .D(k)
                        Next
                    Case 48
                        For k = 0 To .Nd
                            .V(k) = .D(k)
                        Next
                    Case Else
                        For k = 0 To .Nd
                            .V(k) = .D(k)
                        Next
                        ApplyTrialDefault(d(j), CType(i, PASS_15.Enums.ProcedureId))
                End Select
            End With
        Next
    End Sub

End Module
