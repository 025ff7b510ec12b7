Namespace Charting
Partial Module ReportSettings

    ''' <summary>
    ''' The licence state the procedures check before they run. Nothing here reads or makes a
    ''' key: without licence data the program is not registered, not purchased, not a trial and its
    ''' status is NotActivated.
    ''' </summary>
    Public Class LicenseInfoType
        Public IsRegistered As Boolean
        Public IsPurchased As Boolean
        Public Status As MessageKinds.MessageKind = MessageKinds.MessageKind.NotActivated
        Public ServerKind As MessageKinds.MessageKind = MessageKinds.MessageKind.NotActivated
        ''' <summary>The end of the licence or trial, as an OLE Automation date number.</summary>
        Public ExpiryDate As Double
    End Class

    ''' <summary>Whether the program is registered, and the kind of system directory it uses.</summary>
    Public Class ProgramSettingsType
        Public Registered As Boolean
        Public SysDir As MessageKinds.MessageKind
    End Class

    ''' <summary>Which optional pages the installed package has.</summary>
    Public Class PackageType
        Public Page_Help_PurchaseInfo As Boolean
    End Class

    ''' <summary>Whether this copy runs as a trial.</summary>
    Public Class ProgramInfoType
        Public IsTrial As Boolean
    End Class

    Public LicenseInfo As New LicenseInfoType
    Public Settings As New ProgramSettingsType
    Public Package As New PackageType
    Public ProgramInfo As New ProgramInfoType

End Module
End Namespace
