Imports System.Windows.Forms

Namespace Charting
''' <summary>The codes and window-menu steps that the data window and the procedure panels share.</summary>
Partial Module Constants

    ''' <summary>A procedure's panel category and video kind: None (no video), Help (a help page, not a procedure).</summary>
    Public Enum StatusCodes
        None = 0
        Help = 1
    End Enum

    ''' <summary>
    ''' Fills the window's MnuWindow slots (the caller sizes them) with the items of its Window
    ''' menu in order, separators left out; slots past the last item stay empty.
    ''' </summary>
    Public Sub InitializeWindowMenu(ByVal windowMenu As ToolStripMenuItem, ByVal slots() As ToolStripMenuItem)
        Dim slot As Integer = 0
        For Each item As ToolStripItem In windowMenu.DropDownItems
            If TypeOf item Is ToolStripMenuItem Then
                If slot > UBound(slots) Then Exit For
                slots(slot) = item
                slot += 1
            End If
        Next
    End Sub

    ''' <summary>Shows the video of a procedure (its video kind names the video's help document); kind None shows nothing.</summary>
    Public Sub PlayVideo(ByVal kind As Integer)
        If kind = StatusCodes.None Then Exit Sub
        Commands.DoHelpSystem(CStr(kind), 0)
    End Sub

    ''' <summary>A variable-information item of the Data menu: opens the help topic the item names (its Tag, else its Name).</summary>
    Public Sub VariableInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim item As ToolStripItem = CType(sender, ToolStripItem)
        Commands.DoHelpSystem(If(item.Tag IsNot Nothing AndAlso CStr(item.Tag) <> "", CStr(item.Tag), item.Name), 0)
    End Sub

End Module
End Namespace
