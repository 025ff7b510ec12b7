Namespace Charting
''' <summary>
''' The kinds of licence state, install and title that the program's messages and menus tell apart.
''' Zero is not Valid, so licence data that was never filled in does not pass as valid.
''' </summary>
Public Module MessageKinds
    Public Enum MessageKind
        NotActivated = 0
        Valid = 1
        TrialExpired = 2
        LicenseExpired = 3
        MaintenanceExpired = 4
        RunLimitReached = 5
        InvalidLicense = 6
        RENLEVO = 7
        ProgramData = 8
        Online = 9
    End Enum
End Module
End Namespace
