Namespace Charting

''' <summary>
''' Where the program's code finds its open windows and the computer's services. ChartFormFactory
''' hands out the forms (one instance of each, made when first asked for) and the active data
''' window; ActiveForm is the same host; RegistryAccess gives the clipboard, the file system and
''' the registry.
''' </summary>
Module AppContext

    ''' <summary>
    ''' Hands out the program's forms. A form that was closed is made again on the next request.
    ''' </summary>
    Partial Public Class GrdSheetHost
        Private _gettingStartedFrm As BRAVATRO.GettingStartedFrm

        ''' <summary>The getting-started window; a new one is made when none is open.</summary>
        Public ReadOnly Property GettingStartedFrm As BRAVATRO.GettingStartedFrm
            Get
                If _gettingStartedFrm Is Nothing OrElse _gettingStartedFrm.IsDisposed Then
                    _gettingStartedFrm = New BRAVATRO.GettingStartedFrm
                End If
                Return _gettingStartedFrm
            End Get
        End Property

        ''' <summary>A new fill-defaults dialog for each call.</summary>
        Public Function CreateFillDefaultForm() As BRAVATRO.FillDefaultFrm
            Return New BRAVATRO.FillDefaultFrm
        End Function
    End Class

    Public ReadOnly ChartFormFactory As New GrdSheetHost

    ''' <summary>The host of the active data window: the same object as ChartFormFactory.</summary>
    Public ReadOnly Property ActiveForm As GrdSheetHost
        Get
            Return ChartFormFactory
        End Get
    End Property

    Public ReadOnly RegistryAccess As New Microsoft.VisualBasic.Devices.Computer

End Module
End Namespace
