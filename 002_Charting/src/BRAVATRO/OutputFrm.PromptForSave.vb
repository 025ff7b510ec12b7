Namespace BRAVATRO
''' <summary>
''' The output window is public: AppLayout keeps its output windows in its shared state and asks
''' each to save before the program closes.
''' </summary>
Partial Public Class OutputFrm

    ''' <summary>
    ''' Asks whether the report in the window is to be saved (the window's caption is the question's
    ''' subject). No when the window holds no report or the answer is no; Yes once it is saved as
    ''' rich text to the file chosen; Cancel when the question or the file choice is cancelled.
    ''' </summary>
    Public Function PromptForSave() As DialogResult
        If textControl1.Text = "" Then Return DialogResult.No
        Dim answer As DialogResult = MessageBox.Show(Me, Text, Text, MessageBoxButtons.YesNoCancel)
        If answer <> DialogResult.Yes Then Return answer
        Using dlg As New SaveFileDialog
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Return DialogResult.Cancel
            textControl1.Save(dlg.FileName, TXTextControl.StreamType.RichTextFormat)
        End Using
        Return DialogResult.Yes
    End Function

End Class
End Namespace
