Imports Microsoft.VisualBasic.PowerPacks
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports System.IO

Partial Module LabelLayout

    Public Sub AddRecentFile(ByVal d$, ByVal e%)
        Dim f As Integer, g As Integer, i As Integer, j$()
        ' Keeps the last 20 recently opened files, newest first.
        If d <= "" Then Exit Sub
        If FileChecker.FileExists(d) = 0 Then Exit Sub
        ReDim j(0) ' Gets redimmed later.
        ListPanelFiles(i, j, e)
        ' Determine if this file is already in the keyfile;
        ' and find the order if it is.
        f = 0
        ' Matching ignores case, and if a name appears twice the later slot wins.
        For g = 1 To i
            If UCase(j(g)) = UCase(d) Then f = g
        Next
        Select Case f
            Case 0
                ' New file. Move everything down a slot
                For g = 20 To 2 Step -1
                    ' Slot 20 is overwritten, so j must reach index 20 after ListPanelFiles.
                    j(g) = j(g - 1)
                Next
                j(1) = d
                i = i + 1
            Case Else
                ' In the file list, but not on top. Move down until we get to the original
                For g = f To 2 Step -1
                    j(g) = j(g - 1)
                Next
                j(1) = d
        End Select
        ' A new file added to a full list makes i 21; this drops the oldest entry.
        If i > 20 Then i = 20 ' never keep a list more than 20 long.
        IniFile.WriteKey(IniFile.IniSections.MRU, ResourceStrings.Lookup(319988) & e, ResourceStrings.Lookup(319997), CStr(i), True)
        For g = 1 To i
            IniFile.WriteKey(IniFile.IniSections.MRU, ResourceStrings.Lookup(319988) & e, ResourceStrings.Lookup(105664) & g, j(g), True)
        Next g
        ApplyFileLabels(i, j, e)
        Array.Clear(j, 0, j.Length)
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
