Namespace Charting
Partial Friend NotInheritable Class ImportForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The imports of other programs' file formats (tables, sheets, the standard file) read them
    ''' through the transfer library that StatTransferNative declares. Where that library or one
    ''' of its entries is not installed, the import says so with the runtime's message, which names
    ''' the library; the caller then stops as on any other read error.
    ''' </summary>
    Private Sub ReportMissingLibrary(ByVal ex As Exception)
        If TypeOf ex Is DllNotFoundException OrElse TypeOf ex Is EntryPointNotFoundException OrElse TypeOf ex Is BadImageFormatException Then
            System.Windows.Forms.Cursor.Current = Cursors.Default
            MsgBox(ex.Message, MsgBoxStyle.OkOnly)
        End If
    End Sub

End Class
End Namespace
