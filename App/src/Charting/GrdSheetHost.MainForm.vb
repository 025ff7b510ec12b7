Namespace Charting
Partial Module AppContext
    Partial Public Class GrdSheetHost
        ''' <summary>The program's main window: the data grid form.</summary>
        Public Function GetMainForm() As BRAVATRO.GridForm
            Return My.Forms.GridForm
        End Function

        ''' <summary>The active data window: the program has one, the main grid form.</summary>
        Public Function ActiveForm() As BRAVATRO.GridForm
            Return GetMainForm()
        End Function
    End Class
End Module
Partial Module ReportSettings
    ''' <summary>The window whose menus are disabled while a procedure runs: the main window.</summary>
    Public ReadOnly Property MenuForm As BRAVATRO.GridForm
        Get
            Return AppContext.ChartFormFactory.GetMainForm()
        End Get
    End Property
End Module
End Namespace
