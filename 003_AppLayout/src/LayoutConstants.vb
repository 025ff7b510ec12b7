''' <summary>Constants of the panel layouts.</summary>
Module LayoutConstants

    ''' <summary>How dropout is entered; the files name no value yet.</summary>
    Public Enum DropoutType
        NotSet = 0
    End Enum

    ''' <summary>
    ''' The option row a layout asks LabelLayout.LoadEntryValues for. Each value is a page kind of
    ''' Layouts.PageKinds, which is what LoadEntryValues takes.
    ''' </summary>
    Public Enum SectionKind
        Standard = Layouts.PageKinds.Footer
        Highlight = Layouts.PageKinds.Header
        Warning = Layouts.PageKinds.Warning
        ScreenIds = Layouts.PageKinds.ScreenIds
        GroupScreenIds = Layouts.PageKinds.GroupScreens
    End Enum

End Module
