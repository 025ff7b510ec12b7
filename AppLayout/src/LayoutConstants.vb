''' <summary>Constants of the panel layouts.</summary>
Module LayoutConstants

    ''' <summary>How dropout is entered; the files name no value yet.</summary>
    Public Enum DropoutType
        NotSet = 0
    End Enum

    ''' <summary>
    ''' The option row a layout asks LabelLayout.LoadEntryValues for. Each value is a page kind of
    ''' Layouts.PageKinds, which is what LoadEntryValues takes: Highlight is a three-combo row (its
    ''' callers fill scope slot 106), the others one-combo rows (their callers fill slots 102, 104
    ''' and 107).
    ''' </summary>
    Public Enum SectionKind
        Standard = Layouts.PageKinds.Footer
        Highlight = Layouts.PageKinds.Header
        Warning = Layouts.PageKinds.Warning
        ScreenIds = Layouts.PageKinds.ScreenIds
        GroupScreenIds = Layouts.PageKinds.GroupScreens
    End Enum

End Module
