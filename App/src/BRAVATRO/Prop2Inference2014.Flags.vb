' Derives the Group1 through Group23 flags of the shared _options object from its Opt1 through
' Opt166 values: each flag is set to 1 when at least one option in its fixed list is nonzero. The
' lists form layers. Group1 to Group6 split all 166 options. Group7, Group8 and Group12 split
' Opt30 onward, with a finer split below them. Eight groups each take one matching position from
' six runs of eight options, and a last three-way split again covers all 166 options. No test
' reads a Group field, so the statements do not depend on one another or on their order; _options
' is the only state touched.
Namespace BRAVATRO
Partial Public NotInheritable Class Prop2Inference2014

   ''' <summary>
   ''' Each test ORs its options together and compares the result with zero. For integer values the
   ''' OR is nonzero exactly when some operand has a bit set, so each test means "any of these is
   ''' nonzero". The method only ever writes 1: a group whose options are all zero keeps whatever
   ''' value it held before the call. VB's Or does not short-circuit, so every listed field is read
   ''' on each test.
   ''' </summary>
   Private Sub ComputeFlags()

      ' Group1 to Group6 take consecutive runs (Opt1-3, Opt4-5, Opt6-8, Opt9-29, Opt30-94,
      ' Opt95-166), so each option raises exactly one of these six flags; e.g. Opt5 = 2 with every
      ' other option zero sets only Group2 in this block.
      If (_options.Opt1 Or _options.Opt2 Or _options.Opt3) <> 0 Then
         _options.Group1 = 1
      End If

      If (_options.Opt4 Or _options.Opt5) <> 0 Then
         _options.Group2 = 1
      End If

      If (_options.Opt6 Or _options.Opt7 Or _options.Opt8) <> 0 Then
         _options.Group3 = 1
      End If

      If (_options.Opt9 Or _options.Opt10 Or _options.Opt11 Or _options.Opt12 Or _options.Opt13 Or _options.Opt14 Or _options.Opt15 Or _options.Opt16 Or _options.Opt17 Or _options.Opt18 Or _options.Opt19 Or _options.Opt20 Or _options.Opt21 Or _options.Opt22 Or _options.Opt23 Or _options.Opt24 Or _options.Opt25 Or _options.Opt26 Or _options.Opt27 Or _options.Opt28 Or _options.Opt29) <> 0 Then
         _options.Group4 = 1
      End If

      If (_options.Opt30 Or _options.Opt31 Or _options.Opt32 Or _options.Opt33 Or _options.Opt34 Or _options.Opt35 Or _options.Opt36 Or _options.Opt37 Or _options.Opt38 Or _options.Opt39 Or _options.Opt40 Or _options.Opt41 Or _options.Opt42 Or _options.Opt43 Or _options.Opt44 Or _options.Opt45 Or _options.Opt46 Or _options.Opt47 Or _options.Opt48 Or _options.Opt49 Or _options.Opt50 Or _options.Opt51 Or _options.Opt52 Or _options.Opt53 Or _options.Opt54 Or _options.Opt55 Or _options.Opt56 Or _options.Opt57 Or _options.Opt58 Or _options.Opt59 Or _options.Opt60 Or _options.Opt61 Or _options.Opt62 Or _options.Opt63 Or _options.Opt64 Or _options.Opt65 Or _options.Opt66 Or _options.Opt67 Or _options.Opt68 Or _options.Opt69 Or _options.Opt70 Or _options.Opt71 Or _options.Opt72 Or _options.Opt73 Or _options.Opt74 Or _options.Opt75 Or _options.Opt76 Or _options.Opt77 Or _options.Opt78 Or _options.Opt79 Or _options.Opt80 Or _options.Opt81 Or _options.Opt82 Or _options.Opt83 Or _options.Opt84 Or _options.Opt85 Or _options.Opt86 Or _options.Opt87 Or _options.Opt88 Or _options.Opt89 Or _options.Opt90 Or _options.Opt91 Or _options.Opt92 Or _options.Opt93 Or _options.Opt94) <> 0 Then
         _options.Group5 = 1
      End If

      ' Listing Opt99 twice leaves the OR unchanged, so this test is simply whether any of Opt95
      ' through Opt166 is nonzero.
      If (_options.Opt95 Or _options.Opt96 Or _options.Opt97 Or _options.Opt98 Or _options.Opt99 Or _options.Opt99 Or _options.Opt100 Or _options.Opt101 Or _options.Opt102 Or _options.Opt103 Or _options.Opt104 Or _options.Opt105 Or _options.Opt106 Or _options.Opt107 Or _options.Opt108 Or _options.Opt109 Or _options.Opt110 Or _options.Opt111 Or _options.Opt112 Or _options.Opt113 Or _options.Opt114 Or _options.Opt115 Or _options.Opt116 Or _options.Opt117 Or _options.Opt118 Or _options.Opt119 Or _options.Opt120 Or _options.Opt121 Or _options.Opt122 Or _options.Opt123 Or _options.Opt124 Or _options.Opt125 Or _options.Opt126 Or _options.Opt127 Or _options.Opt128 Or _options.Opt129 Or _options.Opt130 Or _options.Opt131 Or _options.Opt132 Or _options.Opt133 Or _options.Opt134 Or _options.Opt135 Or _options.Opt136 Or _options.Opt137 Or _options.Opt138 Or _options.Opt139 Or _options.Opt140 Or _options.Opt141 Or _options.Opt142 Or _options.Opt143 Or _options.Opt144 Or _options.Opt145 Or _options.Opt146 Or _options.Opt147 Or _options.Opt148 Or _options.Opt149 Or _options.Opt150 Or _options.Opt151 Or _options.Opt152 Or _options.Opt153 Or _options.Opt154 Or _options.Opt155 Or _options.Opt156 Or _options.Opt157 Or _options.Opt158 Or _options.Opt159 Or _options.Opt160 Or _options.Opt161 Or _options.Opt162 Or _options.Opt163 Or _options.Opt164 Or _options.Opt165 Or _options.Opt166) <> 0 Then
         _options.Group6 = 1
      End If

      ' Group7, Group8 and Group12 together take every option from Opt30 through Opt166, each
      ' exactly once. Group7 draws Opt30-40, Opt57-62, Opt95-109 and Opt126-134, so it draws from
      ' both Group5's and Group6's ranges.
      If (_options.Opt95 Or _options.Opt96 Or _options.Opt97 Or _options.Opt98 Or _options.Opt99 Or _options.Opt100 Or _options.Opt101 Or _options.Opt30 Or _options.Opt31 Or _options.Opt32 Or _options.Opt33 Or _options.Opt34 Or _options.Opt102 Or _options.Opt103 Or _options.Opt104 Or _options.Opt105 Or _options.Opt35 Or _options.Opt36 Or _options.Opt37 Or _options.Opt106 Or _options.Opt107 Or _options.Opt108 Or _options.Opt109 Or _options.Opt38 Or _options.Opt39 Or _options.Opt40 Or _options.Opt126 Or _options.Opt57 Or _options.Opt127 Or _options.Opt128 Or _options.Opt60 Or _options.Opt129 Or _options.Opt58 Or _options.Opt130 Or _options.Opt131 Or _options.Opt61 Or _options.Opt132 Or _options.Opt59 Or _options.Opt133 Or _options.Opt134 Or _options.Opt62) <> 0 Then
         _options.Group7 = 1
      End If

      ' Group8 takes Opt41-48, Opt63-94, Opt110-117 and Opt135-166, none of which Group7 uses.
      If (_options.Opt110 Or _options.Opt111 Or _options.Opt112 Or _options.Opt41 Or _options.Opt42 Or _options.Opt43 Or _options.Opt113 Or _options.Opt114 Or _options.Opt115 Or _options.Opt44 Or _options.Opt45 Or _options.Opt46 Or _options.Opt116 Or _options.Opt117 Or _options.Opt47 Or _options.Opt48 Or _options.Opt63 Or _options.Opt64 Or _options.Opt65 Or _options.Opt66 Or _options.Opt67 Or _options.Opt68 Or _options.Opt69 Or _options.Opt70 Or _options.Opt71 Or _options.Opt72 Or _options.Opt73 Or _options.Opt74 Or _options.Opt75 Or _options.Opt76 Or _options.Opt77 Or _options.Opt78 Or _options.Opt79 Or _options.Opt80 Or _options.Opt81 Or _options.Opt82 Or _options.Opt83 Or _options.Opt84 Or _options.Opt85 Or _options.Opt86 Or _options.Opt87 Or _options.Opt88 Or _options.Opt89 Or _options.Opt90 Or _options.Opt91 Or _options.Opt92 Or _options.Opt93 Or _options.Opt94 Or _options.Opt135 Or _options.Opt136 Or _options.Opt137 Or _options.Opt138 Or _options.Opt139 Or _options.Opt140 Or _options.Opt141 Or _options.Opt142 Or _options.Opt143 Or _options.Opt144 Or _options.Opt145 Or _options.Opt146 Or _options.Opt147 Or _options.Opt148 Or _options.Opt149 Or _options.Opt150 Or _options.Opt151 Or _options.Opt152 Or _options.Opt153 Or _options.Opt154 Or _options.Opt155 Or _options.Opt156 Or _options.Opt157 Or _options.Opt158 Or _options.Opt159 Or _options.Opt160 Or _options.Opt161 Or _options.Opt162 Or _options.Opt163 Or _options.Opt164 Or _options.Opt165 Or _options.Opt166) <> 0 Then
         _options.Group8 = 1
      End If

      ' Group9, Group10 and Group11 split the options of Group7 and Group8 between them, each
      ' falling in exactly one. Group9 takes Opt30-34, Opt41-48, Opt57, Opt60, Opt95-101,
      ' Opt110-117 and Opt126-128.
      If (_options.Opt95 Or _options.Opt96 Or _options.Opt97 Or _options.Opt98 Or _options.Opt99 Or _options.Opt100 Or _options.Opt101 Or _options.Opt30 Or _options.Opt31 Or _options.Opt32 Or _options.Opt33 Or _options.Opt34 Or _options.Opt110 Or _options.Opt111 Or _options.Opt112 Or _options.Opt41 Or _options.Opt42 Or _options.Opt43 Or _options.Opt126 Or _options.Opt57 Or _options.Opt113 Or _options.Opt114 Or _options.Opt115 Or _options.Opt44 Or _options.Opt45 Or _options.Opt46 Or _options.Opt116 Or _options.Opt117 Or _options.Opt47 Or _options.Opt48 Or _options.Opt127 Or _options.Opt128 Or _options.Opt60) <> 0 Then
         _options.Group9 = 1
      End If

      ' Group10 and Group11 mirror each other: Group10 takes Opt63-70, Opt79-86, Opt135-142 and
      ' Opt151-158 while Group11 takes the following eight of each (Opt71-78, Opt87-94,
      ' Opt143-150, Opt159-166), and each also gets its own pieces of Opt35-40, Opt58-62,
      ' Opt102-109 and Opt129-134.
      If (_options.Opt102 Or _options.Opt103 Or _options.Opt104 Or _options.Opt105 Or _options.Opt35 Or _options.Opt36 Or _options.Opt37 Or _options.Opt129 Or _options.Opt58 Or _options.Opt130 Or _options.Opt131 Or _options.Opt61 Or _options.Opt63 Or _options.Opt64 Or _options.Opt65 Or _options.Opt66 Or _options.Opt67 Or _options.Opt68 Or _options.Opt69 Or _options.Opt70 Or _options.Opt79 Or _options.Opt80 Or _options.Opt81 Or _options.Opt82 Or _options.Opt83 Or _options.Opt84 Or _options.Opt85 Or _options.Opt86 Or _options.Opt135 Or _options.Opt136 Or _options.Opt137 Or _options.Opt138 Or _options.Opt139 Or _options.Opt140 Or _options.Opt141 Or _options.Opt142 Or _options.Opt151 Or _options.Opt152 Or _options.Opt153 Or _options.Opt154 Or _options.Opt155 Or _options.Opt156 Or _options.Opt157 Or _options.Opt158) <> 0 Then
         _options.Group10 = 1
      End If

      If (_options.Opt106 Or _options.Opt107 Or _options.Opt108 Or _options.Opt109 Or _options.Opt38 Or _options.Opt39 Or _options.Opt40 Or _options.Opt132 Or _options.Opt59 Or _options.Opt133 Or _options.Opt134 Or _options.Opt62 Or _options.Opt71 Or _options.Opt72 Or _options.Opt73 Or _options.Opt74 Or _options.Opt75 Or _options.Opt76 Or _options.Opt77 Or _options.Opt78 Or _options.Opt87 Or _options.Opt88 Or _options.Opt89 Or _options.Opt90 Or _options.Opt91 Or _options.Opt92 Or _options.Opt93 Or _options.Opt94 Or _options.Opt143 Or _options.Opt144 Or _options.Opt145 Or _options.Opt146 Or _options.Opt147 Or _options.Opt148 Or _options.Opt149 Or _options.Opt150 Or _options.Opt159 Or _options.Opt160 Or _options.Opt161 Or _options.Opt162 Or _options.Opt163 Or _options.Opt164 Or _options.Opt165 Or _options.Opt166) <> 0 Then
         _options.Group11 = 1
      End If

      ' Group12 holds what Group7 and Group8 leave of Opt30-166, namely Opt49-56 and Opt118-125;
      ' neither run appears in Group9, Group10 or Group11.
      If (_options.Opt118 Or _options.Opt119 Or _options.Opt120 Or _options.Opt49 Or _options.Opt50 Or _options.Opt51 Or _options.Opt121 Or _options.Opt122 Or _options.Opt123 Or _options.Opt52 Or _options.Opt53 Or _options.Opt54 Or _options.Opt124 Or _options.Opt125 Or _options.Opt55 Or _options.Opt56) <> 0 Then
         _options.Group12 = 1
      End If

      ' Group13 through Group20 each take position k (0 to 7) from the six eight-option runs
      ' Opt41-48, Opt49-56, Opt63-70, Opt71-78, Opt79-86 and Opt87-94. For k = 0 that is Opt41,
      ' Opt49, Opt63, Opt71, Opt79 and Opt87, any of which raises Group13. Opt44, at position 3,
      ' raises Group16 and no other flag in this block.
      If (_options.Opt41 Or _options.Opt79 Or _options.Opt87 Or _options.Opt63 Or _options.Opt71 Or _options.Opt49) <> 0 Then
         _options.Group13 = 1
      End If

      If (_options.Opt42 Or _options.Opt80 Or _options.Opt88 Or _options.Opt64 Or _options.Opt72 Or _options.Opt50) <> 0 Then
         _options.Group14 = 1
      End If

      If (_options.Opt43 Or _options.Opt81 Or _options.Opt89 Or _options.Opt65 Or _options.Opt73 Or _options.Opt51) <> 0 Then
         _options.Group15 = 1
      End If

      If (_options.Opt44 Or _options.Opt82 Or _options.Opt90 Or _options.Opt66 Or _options.Opt74 Or _options.Opt52) <> 0 Then
         _options.Group16 = 1
      End If

      If (_options.Opt45 Or _options.Opt83 Or _options.Opt91 Or _options.Opt67 Or _options.Opt75 Or _options.Opt53) <> 0 Then
         _options.Group17 = 1
      End If

      If (_options.Opt46 Or _options.Opt84 Or _options.Opt92 Or _options.Opt68 Or _options.Opt76 Or _options.Opt54) <> 0 Then
         _options.Group18 = 1
      End If

      If (_options.Opt47 Or _options.Opt85 Or _options.Opt93 Or _options.Opt69 Or _options.Opt77 Or _options.Opt55) <> 0 Then
         _options.Group19 = 1
      End If

      ' Last position, k = 7: Opt48, Opt56, Opt70, Opt78, Opt86, Opt94. Options outside the six
      ' runs never touch Group13 to Group20.
      If (_options.Opt48 Or _options.Opt86 Or _options.Opt94 Or _options.Opt70 Or _options.Opt78 Or _options.Opt56) <> 0 Then
         _options.Group20 = 1
      End If

      ' Group21, Group22 and Group23 again split all of Opt1 through Opt166, each option in
      ' exactly one, by taking the first, middle and last slice of many small runs. For Opt41-48,
      ' Group21 gets Opt41-43, Group22 Opt44-46 and Group23 Opt47-48. Group21 also takes Opt1,
      ' Opt4, Opt6, Opt9-15 and all of Opt30-40 and Opt95-112.
      If (_options.Opt30 Or _options.Opt31 Or _options.Opt32 Or _options.Opt33 Or _options.Opt34 Or _options.Opt35 Or _options.Opt36 Or _options.Opt37 Or _options.Opt38 Or _options.Opt39 Or _options.Opt40 Or _options.Opt41 Or _options.Opt42 Or _options.Opt43 Or _options.Opt49 Or _options.Opt50 Or _options.Opt51 Or _options.Opt63 Or _options.Opt64 Or _options.Opt65 Or _options.Opt71 Or _options.Opt72 Or _options.Opt73 Or _options.Opt79 Or _options.Opt80 Or _options.Opt81 Or _options.Opt87 Or _options.Opt88 Or _options.Opt89 Or _options.Opt95 Or _options.Opt96 Or _options.Opt97 Or _options.Opt98 Or _options.Opt99 Or _options.Opt99 Or _options.Opt100 Or _options.Opt101 Or _options.Opt102 Or _options.Opt103 Or _options.Opt104 Or _options.Opt105 Or _options.Opt106 Or _options.Opt107 Or _options.Opt108 Or _options.Opt109 Or _options.Opt110 Or _options.Opt111 Or _options.Opt112 Or _options.Opt118 Or _options.Opt119 Or _options.Opt120 Or _options.Opt135 Or _options.Opt136 Or _options.Opt137 Or _options.Opt144 Or _options.Opt145 Or _options.Opt151 Or _options.Opt152 Or _options.Opt143 Or _options.Opt153 Or _options.Opt159 Or _options.Opt160 Or _options.Opt161 Or _options.Opt9 Or _options.Opt10 Or _options.Opt11 Or _options.Opt12 Or _options.Opt13 Or _options.Opt14 Or _options.Opt15 Or _options.Opt1 Or _options.Opt4 Or _options.Opt6) <> 0 Then
         _options.Group21 = 1
      End If

      ' Group22 takes Opt2, Opt5, Opt7, Opt16-21, the middle slice of each run, and Opt57-59 plus
      ' Opt126, Opt129 and Opt132 from Opt126-134.
      If (_options.Opt44 Or _options.Opt45 Or _options.Opt46 Or _options.Opt52 Or _options.Opt53 Or _options.Opt54 Or _options.Opt57 Or _options.Opt58 Or _options.Opt59 Or _options.Opt66 Or _options.Opt67 Or _options.Opt68 Or _options.Opt74 Or _options.Opt75 Or _options.Opt76 Or _options.Opt82 Or _options.Opt83 Or _options.Opt84 Or _options.Opt90 Or _options.Opt91 Or _options.Opt92 Or _options.Opt113 Or _options.Opt114 Or _options.Opt115 Or _options.Opt121 Or _options.Opt122 Or _options.Opt123 Or _options.Opt126 Or _options.Opt129 Or _options.Opt132 Or _options.Opt138 Or _options.Opt139 Or _options.Opt140 Or _options.Opt146 Or _options.Opt147 Or _options.Opt148 Or _options.Opt154 Or _options.Opt155 Or _options.Opt156 Or _options.Opt162 Or _options.Opt163 Or _options.Opt164 Or _options.Opt16 Or _options.Opt17 Or _options.Opt18 Or _options.Opt19 Or _options.Opt20 Or _options.Opt21 Or _options.Opt2 Or _options.Opt5 Or _options.Opt7) <> 0 Then
         _options.Group22 = 1
      End If

      ' Group23 takes Opt3, Opt8, Opt22-29, the last slice of each run, Opt60-62 and the remaining
      ' pairs of Opt127-134. Tracing Opt130 nonzero with every other option zero, from cleared
      ' groups, the method ends with exactly Group6, Group7, Group10 and Group23 set to 1.
      If (_options.Opt47 Or _options.Opt48 Or _options.Opt55 Or _options.Opt56 Or _options.Opt60 Or _options.Opt61 Or _options.Opt62 Or _options.Opt69 Or _options.Opt70 Or _options.Opt77 Or _options.Opt78 Or _options.Opt85 Or _options.Opt86 Or _options.Opt93 Or _options.Opt94 Or _options.Opt116 Or _options.Opt117 Or _options.Opt124 Or _options.Opt125 Or _options.Opt127 Or _options.Opt128 Or _options.Opt130 Or _options.Opt131 Or _options.Opt133 Or _options.Opt134 Or _options.Opt141 Or _options.Opt142 Or _options.Opt149 Or _options.Opt150 Or _options.Opt157 Or _options.Opt158 Or _options.Opt165 Or _options.Opt166 Or _options.Opt22 Or _options.Opt23 Or _options.Opt24 Or _options.Opt25 Or _options.Opt26 Or _options.Opt27 Or _options.Opt28 Or _options.Opt29 Or _options.Opt3 Or _options.Opt8) <> 0 Then
         _options.Group23 = 1
      End If

   End Sub

End Class
End Namespace
