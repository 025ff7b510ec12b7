' Copies integer settings from fixed positions in _cellRows into matching fields of _options,
' always taking the first item of each row. Group one and group two each read three blocks of
' rows. For each block, one selector row decides whether the values go to the Zero-suffixed fields
' or the Other-suffixed fields, and the set not chosen keeps its earlier value. The trailer reader
' copies sixteen rows with no selector. The three Subs write separate fields and do not depend on
' the order they run in, but each needs _cellRows filled first.
Namespace BRAVATRO
Partial Public NotInheritable Class Prop2Inference2014

#Region "Group One Settings Sub"
    ''' <summary>
    ''' Each block writes either its Zero fields or its Other fields, never both. For example, if
    ''' row 415 holds 0 and row 461 holds 2, rows 344 to 349 fill GroupOneFirstZero1 to 6, while
    ''' rows 354 to 359 fill GroupOneSecondOther1 to 6.
    ''' </summary>
    Private Sub ReadGroupOne()

        Dim firstSpec As Object = _cellRows(415).Items(0)
        ' The selector is an Object, so the comparison with 0 is late-bound. A number or numeric
        ' text equal to zero takes the Zero branch, and anything that compares as nonzero takes
        ' the Other branch.
        If firstSpec = 0 Then
            ' CInt rounds a fractional cell value to the nearest whole number, with ties going to
            ' the even number, so 2.5 becomes 2 and 3.5 becomes 4. Non-numeric text or a value
            ' outside the Integer range throws instead of being stored.
            _options.GroupOneFirstZero1 = CInt(_cellRows(344).Items(0))
            _options.GroupOneFirstZero2 = CInt(_cellRows(345).Items(0))
            _options.GroupOneFirstZero3 = CInt(_cellRows(346).Items(0))
            _options.GroupOneFirstZero4 = CInt(_cellRows(347).Items(0))
            _options.GroupOneFirstZero5 = CInt(_cellRows(348).Items(0))
            _options.GroupOneFirstZero6 = CInt(_cellRows(349).Items(0))
        Else
            _options.GroupOneFirstOther1 = CInt(_cellRows(344).Items(0))
            _options.GroupOneFirstOther2 = CInt(_cellRows(345).Items(0))
            _options.GroupOneFirstOther3 = CInt(_cellRows(346).Items(0))
            _options.GroupOneFirstOther4 = CInt(_cellRows(347).Items(0))
            _options.GroupOneFirstOther5 = CInt(_cellRows(348).Items(0))
            _options.GroupOneFirstOther6 = CInt(_cellRows(349).Items(0))
        End If

        Dim secondSpec As Object = _cellRows(461).Items(0)
        If secondSpec = 0 Then
            _options.GroupOneSecondZero1 = CInt(_cellRows(354).Items(0))
            _options.GroupOneSecondZero2 = CInt(_cellRows(355).Items(0))
            _options.GroupOneSecondZero3 = CInt(_cellRows(356).Items(0))
            _options.GroupOneSecondZero4 = CInt(_cellRows(357).Items(0))
            _options.GroupOneSecondZero5 = CInt(_cellRows(358).Items(0))
            _options.GroupOneSecondZero6 = CInt(_cellRows(359).Items(0))
        Else
            _options.GroupOneSecondOther1 = CInt(_cellRows(354).Items(0))
            _options.GroupOneSecondOther2 = CInt(_cellRows(355).Items(0))
            _options.GroupOneSecondOther3 = CInt(_cellRows(356).Items(0))
            _options.GroupOneSecondOther4 = CInt(_cellRows(357).Items(0))
            _options.GroupOneSecondOther5 = CInt(_cellRows(358).Items(0))
            _options.GroupOneSecondOther6 = CInt(_cellRows(359).Items(0))
        End If

        ' This block has only four values, rows 364 to 367, where the first two blocks have six.
        Dim thirdSpec As Object = _cellRows(471).Items(0)
        If thirdSpec = 0 Then
            _options.GroupOneThirdZero1 = CInt(_cellRows(364).Items(0))
            _options.GroupOneThirdZero2 = CInt(_cellRows(365).Items(0))
            _options.GroupOneThirdZero3 = CInt(_cellRows(366).Items(0))
            _options.GroupOneThirdZero4 = CInt(_cellRows(367).Items(0))
        Else
            _options.GroupOneThirdOther1 = CInt(_cellRows(364).Items(0))
            _options.GroupOneThirdOther2 = CInt(_cellRows(365).Items(0))
            _options.GroupOneThirdOther3 = CInt(_cellRows(366).Items(0))
            _options.GroupOneThirdOther4 = CInt(_cellRows(367).Items(0))
        End If

    End Sub
#End Region

#Region "Group Two Settings Sub"
    ''' <summary>
    ''' Follows the same pattern as ReadGroupOne, with selectors in rows 417, 467 and 473. The first
    ''' block's data rows, 196 to 201, are far from the other two blocks at 307 to 312 and 317 to
    ''' 320.
    ''' </summary>
    Private Sub ReadGroupTwo()

        Dim firstSpec As Object = _cellRows(417).Items(0)
        If firstSpec = 0 Then
            _options.GroupTwoFirstZero1 = CInt(_cellRows(196).Items(0))
            _options.GroupTwoFirstZero2 = CInt(_cellRows(197).Items(0))
            _options.GroupTwoFirstZero3 = CInt(_cellRows(198).Items(0))
            _options.GroupTwoFirstZero4 = CInt(_cellRows(199).Items(0))
            _options.GroupTwoFirstZero5 = CInt(_cellRows(200).Items(0))
            _options.GroupTwoFirstZero6 = CInt(_cellRows(201).Items(0))
        Else
            _options.GroupTwoFirstOther1 = CInt(_cellRows(196).Items(0))
            _options.GroupTwoFirstOther2 = CInt(_cellRows(197).Items(0))
            _options.GroupTwoFirstOther3 = CInt(_cellRows(198).Items(0))
            _options.GroupTwoFirstOther4 = CInt(_cellRows(199).Items(0))
            _options.GroupTwoFirstOther5 = CInt(_cellRows(200).Items(0))
            _options.GroupTwoFirstOther6 = CInt(_cellRows(201).Items(0))
        End If

        Dim secondSpec As Object = _cellRows(467).Items(0)
        If secondSpec = 0 Then
            _options.GroupTwoSecondZero1 = CInt(_cellRows(307).Items(0))
            _options.GroupTwoSecondZero2 = CInt(_cellRows(308).Items(0))
            _options.GroupTwoSecondZero3 = CInt(_cellRows(309).Items(0))
            _options.GroupTwoSecondZero4 = CInt(_cellRows(310).Items(0))
            _options.GroupTwoSecondZero5 = CInt(_cellRows(311).Items(0))
            _options.GroupTwoSecondZero6 = CInt(_cellRows(312).Items(0))
        Else
            _options.GroupTwoSecondOther1 = CInt(_cellRows(307).Items(0))
            _options.GroupTwoSecondOther2 = CInt(_cellRows(308).Items(0))
            _options.GroupTwoSecondOther3 = CInt(_cellRows(309).Items(0))
            _options.GroupTwoSecondOther4 = CInt(_cellRows(310).Items(0))
            _options.GroupTwoSecondOther5 = CInt(_cellRows(311).Items(0))
            _options.GroupTwoSecondOther6 = CInt(_cellRows(312).Items(0))
        End If

        Dim thirdSpec As Object = _cellRows(473).Items(0)
        If thirdSpec = 0 Then
            _options.GroupTwoThirdZero1 = CInt(_cellRows(317).Items(0))
            _options.GroupTwoThirdZero2 = CInt(_cellRows(318).Items(0))
            _options.GroupTwoThirdZero3 = CInt(_cellRows(319).Items(0))
            _options.GroupTwoThirdZero4 = CInt(_cellRows(320).Items(0))
        Else
            _options.GroupTwoThirdOther1 = CInt(_cellRows(317).Items(0))
            _options.GroupTwoThirdOther2 = CInt(_cellRows(318).Items(0))
            _options.GroupTwoThirdOther3 = CInt(_cellRows(319).Items(0))
            _options.GroupTwoThirdOther4 = CInt(_cellRows(320).Items(0))
        End If

    End Sub
#End Region

#Region "Trailer Settings Sub"
    ''' <summary>
    ''' Copies sixteen rows in four runs: 193 to 195, 61 to 63, 289 to 294 and 298 to 301. The
    ''' TrailerValue numbering therefore does not follow row order, and rows 295 to 297 are skipped.
    ''' </summary>
    Private Sub ReadTrailerValues()

        _options.TrailerValue1 = CInt(_cellRows(193).Items(0))
        _options.TrailerValue2 = CInt(_cellRows(194).Items(0))
        _options.TrailerValue3 = CInt(_cellRows(195).Items(0))
        _options.TrailerValue4 = CInt(_cellRows(61).Items(0))
        _options.TrailerValue5 = CInt(_cellRows(62).Items(0))
        _options.TrailerValue6 = CInt(_cellRows(63).Items(0))
        _options.TrailerValue7 = CInt(_cellRows(289).Items(0))
        _options.TrailerValue8 = CInt(_cellRows(290).Items(0))
        _options.TrailerValue9 = CInt(_cellRows(291).Items(0))
        _options.TrailerValue10 = CInt(_cellRows(292).Items(0))
        _options.TrailerValue11 = CInt(_cellRows(293).Items(0))
        _options.TrailerValue12 = CInt(_cellRows(294).Items(0))
        _options.TrailerValue13 = CInt(_cellRows(298).Items(0))
        _options.TrailerValue14 = CInt(_cellRows(299).Items(0))
        _options.TrailerValue15 = CInt(_cellRows(300).Items(0))
        _options.TrailerValue16 = CInt(_cellRows(301).Items(0))

    End Sub
#End Region

End Class
End Namespace
