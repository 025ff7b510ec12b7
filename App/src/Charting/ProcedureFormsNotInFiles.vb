Option Strict Off
Option Explicit On

' The procedures listed below have their own windows instead of a procedure panel
' (FrameNavigator.ShowProcedure opens them through the main window's GrdSheetHost; PanelFrm
' switches them on and off under other names), but no file holds those windows or any other code
' of the procedures. Each window here is a plain stand-in: an empty window with the procedure's
' name, as ProceduresNotInFiles.vb has plain stand-ins for procedures whose classes are missing.
Namespace Charting

    Friend NotInheritable Class ProcedureFormNotInFiles
        Inherits System.Windows.Forms.Form
        Public Sub New(ByVal ProcId As Integer)
            If ReportSettings.Entries IsNot Nothing AndAlso ProcId <= UBound(ReportSettings.Entries) AndAlso ReportSettings.Entries(ProcId) IsNot Nothing Then Text = ReportSettings.Entries(ProcId).ProcName
        End Sub
    End Class

    Partial Module AppContext
        Partial Public Class GrdSheetHost
            Private ReadOnly _procedureForms As New Dictionary(Of Integer, System.Windows.Forms.Form)

            ''' <summary>The window of procedure ProcId; a new one when none is open.</summary>
            Private Function ProcedureForm(ByVal ProcId As Integer) As System.Windows.Forms.Form
                If Not _procedureForms.ContainsKey(ProcId) OrElse _procedureForms(ProcId).IsDisposed Then _procedureForms(ProcId) = New ProcedureFormNotInFiles(ProcId)
                Return _procedureForms(ProcId)
            End Function

            Public ReadOnly Property ProbCalcFrm As System.Windows.Forms.Form ' id 72
                Get
                    Return ProcedureForm(72)
                End Get
            End Property
            Public ReadOnly Property SigmaFrm As System.Windows.Forms.Form ' id 137
                Get
                    Return ProcedureForm(137)
                End Get
            End Property
            Public ReadOnly Property ChiSquareFrm As System.Windows.Forms.Form ' id 138
                Get
                    Return ProcedureForm(138)
                End Get
            End Property
            Public ReadOnly Property SurviveFrm As System.Windows.Forms.Form ' id 139
                Get
                    Return ProcedureForm(139)
                End Get
            End Property
            Public ReadOnly Property OddsRatioFrm As System.Windows.Forms.Form ' id 144
                Get
                    Return ProcedureForm(144)
                End Get
            End Property
            Public ReadOnly Property MacroFrm As System.Windows.Forms.Form ' id 200
                Get
                    Return ProcedureForm(200)
                End Get
            End Property
        End Class
    End Module

End Namespace
