Namespace BRAVATRO
Partial Public NotInheritable Class ARIMA11


    ''' <summary>
    ''' Allocates a fresh array and fills it by index. ReDim runs without Preserve, so a second call
    ''' discards every earlier entry and rebuilds the same 68 values; any change made to LabelTexts
    ''' between calls is lost.
    ''' </summary>
    Private Sub InitializeStrings()
        ' ReDim with upper bound 69 gives indices 0 through 69; only 1 to 68 are filled, so 0 and
        ' 69 stay Nothing.
        ReDim LabelTexts(69)

        ' Each slot is assigned once, as a literal, and only its index identifies it. Inserting or
        ' renumbering an entry changes which text every reader of that slot gets.
        LabelTexts(1) = "?mt'"
        LabelTexts(2) = "C7>&M"
        LabelTexts(3) = "mhsx}"
        LabelTexts(4) = "uh@vp"
        LabelTexts(5) = "?wF{`"
        LabelTexts(6) = "xR@s#"
        LabelTexts(7) = "?~ a`"
        LabelTexts(8) = "C7!!F"
        LabelTexts(9) = "r{|/J"
        LabelTexts(10) = "~]T'M"
        LabelTexts(11) = "?~(u>"
        LabelTexts(12) = "?~2c3"
        LabelTexts(13) = "ty#L}"
        LabelTexts(14) = "of.b*"
        LabelTexts(15) = "of/$E"
        LabelTexts(16) = "?~4%("
        LabelTexts(17) = "wpz]["
        LabelTexts(18) = "sA5x\"
        LabelTexts(19) = "?~5mt'"
        ' Entries vary in length, from three characters here to eight at entry 60, so no code may
        ' assume a fixed width.
        LabelTexts(20) = "u}O"
        LabelTexts(21) = "BAsp+"
        LabelTexts(22) = "BE!-("
        LabelTexts(23) = "BJ&&>"
        LabelTexts(24) = "u,a4m"
        LabelTexts(25) = "nhoKe"
        LabelTexts(26) = "} u?~"
        LabelTexts(27) = "B6J8:"
        LabelTexts(28) = "p'^z~"
        LabelTexts(29) = "?~8f0!"
        LabelTexts(30) = "?~9i2K"
        LabelTexts(31) = "?~ <3I"
        LabelTexts(32) = "sA:+K"
        LabelTexts(33) = "w?w>>"

        LabelTexts(34) = "? A@$"
        LabelTexts(35) = "? Dg:"
        LabelTexts(36) = "? IV_)"

        LabelTexts(37) = "BAd4$"
        LabelTexts(38) = "?~ a`"
        LabelTexts(39) = "? OCf"

        LabelTexts(40) = "? S;t&"
        LabelTexts(41) = "? Vl2i"
        ' The trailing space belongs to the value; trimming it would store a different string.
        LabelTexts(42) = "? Y7# "
        LabelTexts(43) = "? \1xa"


        LabelTexts(44) = "uynUI"
        LabelTexts(45) = "v(8&#"
        LabelTexts(46) = "? `t1&"
        LabelTexts(47) = "? _&nW"

        LabelTexts(48) = "CB&h?"
        LabelTexts(49) = "BBl{'"
        ' Same text as entry 24, just as 51 repeats 25 and 38 repeats 7; a change to one copy does
        ' not reach the other.
        LabelTexts(50) = "u,a4m"
        LabelTexts(51) = "nhoKe"
        LabelTexts(52) = "qP~)"
        LabelTexts(53) = "qX>xv"
        LabelTexts(54) = "? d[Ec"
        LabelTexts(55) = "? db`x"


        LabelTexts(56) = "vE@?$"

        LabelTexts(57) = "? e|D+"
        LabelTexts(58) = "? g?Son"
        LabelTexts(59) = "? iAGsk"
        LabelTexts(60) = "? j8gXdW"
        LabelTexts(61) = "? lC|X{"
        LabelTexts(62) = "? mO1*"
        LabelTexts(63) = "? o%^M2"
        LabelTexts(64) = "? p?>j!"
        LabelTexts(65) = "? rkS,R"
        LabelTexts(66) = "? s@ot;"
        ' Visual Basic strings have no backslash escapes, so both backslashes are stored
        ' literally.
        LabelTexts(67) = "? u\\$'"
        ' A Visual Basic literal escapes only a doubled quote, and no entry here contains one, so
        ' every character between the quotes is stored as written.
        LabelTexts(68) = "? w1ZZ<"
    End Sub
End Class
End Namespace
