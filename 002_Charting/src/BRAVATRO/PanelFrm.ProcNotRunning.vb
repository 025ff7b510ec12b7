Namespace BRAVATRO
Partial Public NotInheritable Class PanelFrm

    ''' <summary>False while a procedure of this panel writes its report (ReportPrinter.ProcedureForm).</summary>
    Public ProcNotRunning As Boolean = True

End Class
End Namespace
