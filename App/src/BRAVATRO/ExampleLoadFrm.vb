Imports System.Windows.Forms

Namespace BRAVATRO
''' <summary>
''' The dialog that picks an example file from the program's example folder
''' (ReportSettings.ExampleDirectory): for a procedure panel the files of that procedure (their
''' extension ends with its id, as the panel's File Open filter names them), for the data window
''' every file. OK returns the chosen file in Selection (and tfilename) and its name in
''' Exampletitle.
''' </summary>
Partial Public Class ExampleLoadFrm
    Inherits Form

    Public Selection As String = ""
    Public tfilename As String = ""
    Public Exampletitle As String = ""

    Private ReadOnly FileList As New ListBox With {.Dock = DockStyle.Fill}
    Private ReadOnly OKBtn As New Button With {.Text = Charting.StringTable2.GetText(44178), .DialogResult = DialogResult.OK, .Dock = DockStyle.Right}
    Private ReadOnly CancelBtn As New Button With {.Text = Charting.StringTable2.GetText(44143), .DialogResult = DialogResult.Cancel, .Dock = DockStyle.Right}
    Private ReadOnly Files As New List(Of String)

    Public Sub New(Optional ByVal ProcId As Integer = 0)
        Dim Buttons As New Panel With {.Dock = DockStyle.Bottom, .Height = 30}
        Buttons.Controls.Add(OKBtn)
        Buttons.Controls.Add(CancelBtn)
        Controls.Add(FileList)
        Controls.Add(Buttons)
        AcceptButton = OKBtn
        CancelButton = CancelBtn
        FormBorderStyle = FormBorderStyle.SizableToolWindow
        StartPosition = FormStartPosition.CenterParent
        Dim Folder As String = Charting.ReportSettings.ExampleDirectory
        If Folder <> "" AndAlso System.IO.Directory.Exists(Folder) Then
            For Each F As String In System.IO.Directory.GetFiles(Folder)
                If ProcId = 0 OrElse System.IO.Path.GetExtension(F).EndsWith(CStr(ProcId)) Then
                    Files.Add(F)
                    FileList.Items.Add(System.IO.Path.GetFileNameWithoutExtension(F))
                End If
            Next
        End If
        AddHandler FileList.DoubleClick, Sub() If FileList.SelectedIndex >= 0 Then DialogResult = DialogResult.OK
        AddHandler FormClosing, AddressOf OnClosing
    End Sub

    Private Sub OnClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs)
        If DialogResult = DialogResult.OK AndAlso FileList.SelectedIndex >= 0 Then
            Selection = Files(FileList.SelectedIndex)
            tfilename = Selection
            Exampletitle = CStr(FileList.SelectedItem)
        End If
    End Sub
End Class
End Namespace
