Option Strict On
''' <summary>
''' Each Gammes routine fills caller-supplied R, G and B arrays for one ramp. Index 0 is set to
''' white, then indices 1 to Nclasses get the ramp for that class count, light at 1 and dark at
''' Nclasses. Each class count has its own list of values rather than a subset of the ten-class
''' list, so a class does not keep a fixed colour when the count changes.
''' </summary>
Module GammesCouleurs

    ' Fonctions utilisées dans le cas où les données sont de type homotope

    Public Sub GammesOlive(ByVal Nclasses As Integer, ByRef Couleur_R() As Integer, ByRef Couleur_G() As Integer, ByRef Couleur_B() As Integer)

        ' Entry 0 is written before the Select so that it is set even when Nclasses matches no
        ' case.
        Couleur_R(0) = 255
        ' The arrays are taken ByRef but are never reassigned or resized here; only their elements
        ' are written, so the caller must allocate them first. For a count from 1 to 10, index
        ' Nclasses is the highest one written, so each array needs at least Nclasses + 1 elements
        ' or the write throws an IndexOutOfRangeException.
        Couleur_G(0) = 255
        Couleur_B(0) = 255

        ' An Nclasses outside 1 to 10 matches no case. Only entry 0 is then written, and the
        ' caller's other values stay as they were. The ten-class case writes index 10, so the
        ' arrays need eleven elements for it. In this ramp R and G are equal in every entry and B
        ' is lower, which keeps the olive hue.
        Select Case Nclasses
            ' In the ten-class olive list, R and G fall from 255 to 100 while B falls from 230 to
            ' 20, so the gap between them and B grows from 25 at entry 1 to 80 at entry 10.
            ' Entries 4 and 5 share R and G at 230 and differ only in B, 170 against 130.
            Case 10
                Couleur_R(1) = 255 : Couleur_G(1) = 255 : Couleur_B(1) = 230
                Couleur_R(2) = 250 : Couleur_G(2) = 250 : Couleur_B(2) = 190
                Couleur_R(3) = 240 : Couleur_G(3) = 240 : Couleur_B(3) = 180
                Couleur_R(4) = 230 : Couleur_G(4) = 230 : Couleur_B(4) = 170
                Couleur_R(5) = 230 : Couleur_G(5) = 230 : Couleur_B(5) = 130
                Couleur_R(6) = 210 : Couleur_G(6) = 210 : Couleur_B(6) = 120
                Couleur_R(7) = 190 : Couleur_G(7) = 190 : Couleur_B(7) = 80
                Couleur_R(8) = 160 : Couleur_G(8) = 160 : Couleur_B(8) = 60
                Couleur_R(9) = 140 : Couleur_G(9) = 140 : Couleur_B(9) = 50
                Couleur_R(10) = 100 : Couleur_G(10) = 100 : Couleur_B(10) = 20

            ' The nine-class list ends on the same darkest colour as the ten-class one,
            ' (100,100,20), but starts darker, at (250,250,210) instead of (255,255,230). Apart
            ' from that darkest entry, none of its values appears in the ten-class list.
            Case 9
                Couleur_R(1) = 250 : Couleur_G(1) = 250 : Couleur_B(1) = 210
                Couleur_R(2) = 250 : Couleur_G(2) = 250 : Couleur_B(2) = 180
                Couleur_R(3) = 240 : Couleur_G(3) = 240 : Couleur_B(3) = 170
                Couleur_R(4) = 230 : Couleur_G(4) = 230 : Couleur_B(4) = 150
                Couleur_R(5) = 220 : Couleur_G(5) = 220 : Couleur_B(5) = 130
                Couleur_R(6) = 190 : Couleur_G(6) = 190 : Couleur_B(6) = 100
                Couleur_R(7) = 170 : Couleur_G(7) = 170 : Couleur_B(7) = 60
                Couleur_R(8) = 150 : Couleur_G(8) = 150 : Couleur_B(8) = 50
                Couleur_R(9) = 100 : Couleur_G(9) = 100 : Couleur_B(9) = 20

            ' The eight-class list is assembled from the two above: entries 1 to 5 equal ten-class
            ' entries 2 to 6, and entries 6 to 8 equal nine-class entries 7 to 9. Editing a shared
            ' value in one list leaves its copies in the other lists unchanged, so matching
            ' colours across class counts has to be kept up by hand.
            Case 8
                Couleur_R(1) = 250 : Couleur_G(1) = 250 : Couleur_B(1) = 190
                Couleur_R(2) = 240 : Couleur_G(2) = 240 : Couleur_B(2) = 180
                Couleur_R(3) = 230 : Couleur_G(3) = 230 : Couleur_B(3) = 170
                Couleur_R(4) = 230 : Couleur_G(4) = 230 : Couleur_B(4) = 130
                Couleur_R(5) = 210 : Couleur_G(5) = 210 : Couleur_B(5) = 120
                Couleur_R(6) = 170 : Couleur_G(6) = 170 : Couleur_B(6) = 60
                Couleur_R(7) = 150 : Couleur_G(7) = 150 : Couleur_B(7) = 50
                Couleur_R(8) = 100 : Couleur_G(8) = 100 : Couleur_B(8) = 20

            ' From seven classes down to three, the darkest olive is (120,120,25) rather than the
            ' (100,100,20) used at eight to ten classes, so the dark end of the ramp gets lighter
            ' once the count drops below eight.
            Case 7
                Couleur_R(1) = 250 : Couleur_G(1) = 250 : Couleur_B(1) = 190
                Couleur_R(2) = 240 : Couleur_G(2) = 240 : Couleur_B(2) = 180
                Couleur_R(3) = 230 : Couleur_G(3) = 230 : Couleur_B(3) = 150
                Couleur_R(4) = 220 : Couleur_G(4) = 220 : Couleur_B(4) = 130
                Couleur_R(5) = 190 : Couleur_G(5) = 190 : Couleur_B(5) = 100
                Couleur_R(6) = 160 : Couleur_G(6) = 160 : Couleur_B(6) = 60
                Couleur_R(7) = 120 : Couleur_G(7) = 120 : Couleur_B(7) = 25

            Case 6
                Couleur_R(1) = 250 : Couleur_G(1) = 250 : Couleur_B(1) = 180
                Couleur_R(2) = 230 : Couleur_G(2) = 230 : Couleur_B(2) = 170
                Couleur_R(3) = 230 : Couleur_G(3) = 230 : Couleur_B(3) = 130
                Couleur_R(4) = 210 : Couleur_G(4) = 210 : Couleur_B(4) = 120
                Couleur_R(5) = 170 : Couleur_G(5) = 170 : Couleur_B(5) = 60
                Couleur_R(6) = 120 : Couleur_G(6) = 120 : Couleur_B(6) = 25

            Case 5
                Couleur_R(1) = 250 : Couleur_G(1) = 250 : Couleur_B(1) = 180
                Couleur_R(2) = 230 : Couleur_G(2) = 230 : Couleur_B(2) = 150
                Couleur_R(3) = 210 : Couleur_G(3) = 210 : Couleur_B(3) = 120
                Couleur_R(4) = 170 : Couleur_G(4) = 170 : Couleur_B(4) = 60
                Couleur_R(5) = 120 : Couleur_G(5) = 120 : Couleur_B(5) = 25

            Case 4
                Couleur_R(1) = 240 : Couleur_G(1) = 240 : Couleur_B(1) = 170
                Couleur_R(2) = 220 : Couleur_G(2) = 220 : Couleur_B(2) = 130
                Couleur_R(3) = 170 : Couleur_G(3) = 170 : Couleur_B(3) = 60
                Couleur_R(4) = 120 : Couleur_G(4) = 120 : Couleur_B(4) = 25

            Case 3
                Couleur_R(1) = 230 : Couleur_G(1) = 230 : Couleur_B(1) = 150
                Couleur_R(2) = 190 : Couleur_G(2) = 190 : Couleur_B(2) = 100
                Couleur_R(3) = 120 : Couleur_G(3) = 120 : Couleur_B(3) = 25

            ' With two classes the olive runs from (230,230,150) to (140,140,50), the latter equal
            ' to ten-class entry 9. A single class is drawn with (210,210,120), ten-class entry 6,
            ' which is a middle tone rather than either end of the ramp.
            Case 2
                Couleur_R(1) = 230 : Couleur_G(1) = 230 : Couleur_B(1) = 150
                Couleur_R(2) = 140 : Couleur_G(2) = 140 : Couleur_B(2) = 50

            Case 1
                Couleur_R(1) = 210 : Couleur_G(1) = 210 : Couleur_B(1) = 120

        End Select

    End Sub

    ''' <summary>
    ''' Runs from pale cyan to dark blue. GammesBleuRouge holds its own copy of these values in R2,
    ''' G2 and B2, so edits here are not picked up there.
    ''' </summary>
    Public Sub GammesBleu(ByVal Nclasses As Integer, ByRef Couleur_R() As Integer, ByRef Couleur_G() As Integer, ByRef Couleur_B() As Integer)

        ' Every routine in this module writes the same white into index 0 before choosing a case,
        ' so switching a caller from one ramp to another never changes slot 0.
        Couleur_R(0) = 255
        Couleur_G(0) = 255
        Couleur_B(0) = 255

        ' As in the olive ramp, counts outside 1 to 10 leave entries 1 onward untouched.
        Select Case Nclasses
            ' In the ten-class blue list the channels drop in turn. R falls from 240 to 90 over
            ' entries 1 to 4 while G and B stay at 255. G then falls from 220 to 50 over entries 5
            ' to 9, and B stays at 255 through entry 8. Only entries 9 and 10 lower B, to 190 and
            ' then 140.
            Case 10
                Couleur_R(1) = 240 : Couleur_G(1) = 255 : Couleur_B(1) = 255
                Couleur_R(2) = 200 : Couleur_G(2) = 255 : Couleur_B(2) = 255
                Couleur_R(3) = 160 : Couleur_G(3) = 255 : Couleur_B(3) = 255
                Couleur_R(4) = 90 : Couleur_G(4) = 255 : Couleur_B(4) = 255
                Couleur_R(5) = 80 : Couleur_G(5) = 220 : Couleur_B(5) = 255
                Couleur_R(6) = 70 : Couleur_G(6) = 190 : Couleur_B(6) = 255
                Couleur_R(7) = 60 : Couleur_G(7) = 140 : Couleur_B(7) = 255
                Couleur_R(8) = 50 : Couleur_G(8) = 80 : Couleur_B(8) = 255
                Couleur_R(9) = 35 : Couleur_G(9) = 50 : Couleur_B(9) = 190
                Couleur_R(10) = 35 : Couleur_G(10) = 50 : Couleur_B(10) = 140

            ' The nine-class list repeats ten-class entries 1 to 5 exactly and differs at entry 6
            ' only in G, 200 against 190. It then reaches the darkest blue in fewer steps and ends
            ' on the same (35,50,140).
            Case 9
                Couleur_R(1) = 240 : Couleur_G(1) = 255 : Couleur_B(1) = 255
                Couleur_R(2) = 200 : Couleur_G(2) = 255 : Couleur_B(2) = 255
                Couleur_R(3) = 160 : Couleur_G(3) = 255 : Couleur_B(3) = 255
                Couleur_R(4) = 90 : Couleur_G(4) = 255 : Couleur_B(4) = 255
                Couleur_R(5) = 80 : Couleur_G(5) = 220 : Couleur_B(5) = 255
                Couleur_R(6) = 70 : Couleur_G(6) = 200 : Couleur_B(6) = 255
                Couleur_R(7) = 50 : Couleur_G(7) = 110 : Couleur_B(7) = 255
                Couleur_R(8) = 35 : Couleur_G(8) = 50 : Couleur_B(8) = 220
                Couleur_R(9) = 35 : Couleur_G(9) = 50 : Couleur_B(9) = 140

            ' Entries 3 to 8 of the eight-class list are nine-class entries 4 to 9 shifted down
            ' one place; only the two lightest, (220,255,255) and (180,255,255), are its own.
            ' Those same two also open the seven- and six-class lists.
            Case 8
                Couleur_R(1) = 220 : Couleur_G(1) = 255 : Couleur_B(1) = 255
                Couleur_R(2) = 180 : Couleur_G(2) = 255 : Couleur_B(2) = 255
                Couleur_R(3) = 90 : Couleur_G(3) = 255 : Couleur_B(3) = 255
                Couleur_R(4) = 80 : Couleur_G(4) = 220 : Couleur_B(4) = 255
                Couleur_R(5) = 70 : Couleur_G(5) = 200 : Couleur_B(5) = 255
                Couleur_R(6) = 50 : Couleur_G(6) = 110 : Couleur_B(6) = 255
                Couleur_R(7) = 35 : Couleur_G(7) = 50 : Couleur_B(7) = 220
                Couleur_R(8) = 35 : Couleur_G(8) = 50 : Couleur_B(8) = 140

            ' The seven- and six-class lists share their first four entries and differ at the dark
            ' end: seven classes end on (35,50,170), six on (35,50,190), and five also end on
            ' (35,50,190).
            Case 7
                Couleur_R(1) = 220 : Couleur_G(1) = 255 : Couleur_B(1) = 255
                Couleur_R(2) = 180 : Couleur_G(2) = 255 : Couleur_B(2) = 255
                Couleur_R(3) = 80 : Couleur_G(3) = 240 : Couleur_B(3) = 255
                Couleur_R(4) = 70 : Couleur_G(4) = 200 : Couleur_B(4) = 255
                Couleur_R(5) = 60 : Couleur_G(5) = 140 : Couleur_B(5) = 255
                Couleur_R(6) = 50 : Couleur_G(6) = 80 : Couleur_B(6) = 255
                Couleur_R(7) = 35 : Couleur_G(7) = 50 : Couleur_B(7) = 170

            Case 6
                Couleur_R(1) = 220 : Couleur_G(1) = 255 : Couleur_B(1) = 255
                Couleur_R(2) = 180 : Couleur_G(2) = 255 : Couleur_B(2) = 255
                Couleur_R(3) = 80 : Couleur_G(3) = 240 : Couleur_B(3) = 255
                Couleur_R(4) = 70 : Couleur_G(4) = 200 : Couleur_B(4) = 255
                Couleur_R(5) = 50 : Couleur_G(5) = 110 : Couleur_B(5) = 255
                Couleur_R(6) = 35 : Couleur_G(6) = 50 : Couleur_B(6) = 190

            Case 5
                Couleur_R(1) = 200 : Couleur_G(1) = 255 : Couleur_B(1) = 255
                Couleur_R(2) = 90 : Couleur_G(2) = 255 : Couleur_B(2) = 255
                Couleur_R(3) = 70 : Couleur_G(3) = 200 : Couleur_B(3) = 255
                Couleur_R(4) = 50 : Couleur_G(4) = 110 : Couleur_B(4) = 255
                Couleur_R(5) = 35 : Couleur_G(5) = 50 : Couleur_B(5) = 190

            ' The four-class list reuses the first three five-class entries but ends on
            ' (35,50,220) instead of (35,50,190). That same (35,50,220) closes the three- and
            ' two-class lists.
            Case 4
                Couleur_R(1) = 200 : Couleur_G(1) = 255 : Couleur_B(1) = 255
                Couleur_R(2) = 90 : Couleur_G(2) = 255 : Couleur_B(2) = 255
                Couleur_R(3) = 70 : Couleur_G(3) = 200 : Couleur_B(3) = 255
                Couleur_R(4) = 35 : Couleur_G(4) = 50 : Couleur_B(4) = 220

            Case 3
                Couleur_R(1) = 140 : Couleur_G(1) = 255 : Couleur_B(1) = 255
                Couleur_R(2) = 70 : Couleur_G(2) = 200 : Couleur_B(2) = 255
                Couleur_R(3) = 35 : Couleur_G(3) = 50 : Couleur_B(3) = 220

            Case 2
                Couleur_R(1) = 140 : Couleur_G(1) = 255 : Couleur_B(1) = 255
                Couleur_R(2) = 35 : Couleur_G(2) = 50 : Couleur_B(2) = 220

            ' A single blue class therefore takes the dark end of the ramp, not a pale shade.
            ' GammesBleuRouge holds the same value for its one-class row, which is what a lone
            ' blue class gets there when KTot is 1, for example Nclasses = 2 with one negative
            ' class.
            Case 1
                Couleur_R(1) = 35 : Couleur_G(1) = 50 : Couleur_B(1) = 220

        End Select

    End Sub

    ''' <summary>
    ''' Runs from pale yellow through orange to dark red rather than staying on one red hue.
    ''' GammesBleuRouge copies these values into R1, G1 and B1, differing only in the three-class
    ''' entry 2.
    ''' </summary>
    Public Sub GammesRouge(ByVal Nclasses As Integer, ByRef Couleur_R() As Integer, ByRef Couleur_G() As Integer, ByRef Couleur_B() As Integer)

        Couleur_R(0) = 255
        Couleur_G(0) = 255
        Couleur_B(0) = 255

        Select Case Nclasses
            ' In the ten-class red list B drops first, 179 then 102 then 0 from entry 3 on. G
            ' falls from 255 to 0 between entries 2 and 7, and R leaves 255 only from entry 7,
            ' going 240, 191, 115 and 70. From entry 3 onward there is no blue component at all.
            Case 10
                Couleur_R(1) = 255 : Couleur_G(1) = 255 : Couleur_B(1) = 179
                Couleur_R(2) = 255 : Couleur_G(2) = 255 : Couleur_B(2) = 102
                Couleur_R(3) = 255 : Couleur_G(3) = 230 : Couleur_B(3) = 0
                Couleur_R(4) = 255 : Couleur_G(4) = 179 : Couleur_B(4) = 0
                Couleur_R(5) = 255 : Couleur_G(5) = 127 : Couleur_B(5) = 0
                Couleur_R(6) = 255 : Couleur_G(6) = 85 : Couleur_B(6) = 0
                Couleur_R(7) = 240 : Couleur_G(7) = 0 : Couleur_B(7) = 0
                Couleur_R(8) = 191 : Couleur_G(8) = 0 : Couleur_B(8) = 0
                Couleur_R(9) = 115 : Couleur_G(9) = 0 : Couleur_B(9) = 0
                Couleur_R(10) = 70 : Couleur_G(10) = 0 : Couleur_B(10) = 0

            ' The nine-class list is the ten-class list with entry 6, (255,85,0), taken out; every
            ' other value and the order are the same.
            Case 9
                Couleur_R(1) = 255 : Couleur_G(1) = 255 : Couleur_B(1) = 179
                Couleur_R(2) = 255 : Couleur_G(2) = 255 : Couleur_B(2) = 102
                Couleur_R(3) = 255 : Couleur_G(3) = 230 : Couleur_B(3) = 0
                Couleur_R(4) = 255 : Couleur_G(4) = 179 : Couleur_B(4) = 0
                Couleur_R(5) = 255 : Couleur_G(5) = 127 : Couleur_B(5) = 0
                Couleur_R(6) = 240 : Couleur_G(6) = 0 : Couleur_B(6) = 0
                Couleur_R(7) = 191 : Couleur_G(7) = 0 : Couleur_B(7) = 0
                Couleur_R(8) = 115 : Couleur_G(8) = 0 : Couleur_B(8) = 0
                Couleur_R(9) = 70 : Couleur_G(9) = 0 : Couleur_B(9) = 0

            ' The eight- and seven-class lists are the first eight and first seven nine-class
            ' entries, so they cut the darkest reds rather than spreading the ramp: eight classes
            ' end on (115,0,0) and seven on (191,0,0). Six classes, with a list of their own, also
            ' end on (191,0,0).
            Case 8
                Couleur_R(1) = 255 : Couleur_G(1) = 255 : Couleur_B(1) = 179
                Couleur_R(2) = 255 : Couleur_G(2) = 255 : Couleur_B(2) = 102
                Couleur_R(3) = 255 : Couleur_G(3) = 230 : Couleur_B(3) = 0
                Couleur_R(4) = 255 : Couleur_G(4) = 179 : Couleur_B(4) = 0
                Couleur_R(5) = 255 : Couleur_G(5) = 127 : Couleur_B(5) = 0
                Couleur_R(6) = 240 : Couleur_G(6) = 0 : Couleur_B(6) = 0
                Couleur_R(7) = 191 : Couleur_G(7) = 0 : Couleur_B(7) = 0
                Couleur_R(8) = 115 : Couleur_G(8) = 0 : Couleur_B(8) = 0

            Case 7
                Couleur_R(1) = 255 : Couleur_G(1) = 255 : Couleur_B(1) = 179
                Couleur_R(2) = 255 : Couleur_G(2) = 255 : Couleur_B(2) = 102
                Couleur_R(3) = 255 : Couleur_G(3) = 230 : Couleur_B(3) = 0
                Couleur_R(4) = 255 : Couleur_G(4) = 179 : Couleur_B(4) = 0
                Couleur_R(5) = 255 : Couleur_G(5) = 127 : Couleur_B(5) = 0
                Couleur_R(6) = 240 : Couleur_G(6) = 0 : Couleur_B(6) = 0
                Couleur_R(7) = 191 : Couleur_G(7) = 0 : Couleur_B(7) = 0

            ' The six- and five-class lists share entries 1 to 4, with B at 110 in entry 2 instead
            ' of the 102 used from seven classes up, and G stepping 204 then 127 in entries 3 and
            ' 4. They differ at the dark end: six classes end on (191,0,0), five on (240,0,0).
            Case 6
                Couleur_R(1) = 255 : Couleur_G(1) = 255 : Couleur_B(1) = 179
                Couleur_R(2) = 255 : Couleur_G(2) = 255 : Couleur_B(2) = 110
                Couleur_R(3) = 255 : Couleur_G(3) = 204 : Couleur_B(3) = 0
                Couleur_R(4) = 255 : Couleur_G(4) = 127 : Couleur_B(4) = 0
                Couleur_R(5) = 255 : Couleur_G(5) = 0 : Couleur_B(5) = 0
                Couleur_R(6) = 191 : Couleur_G(6) = 0 : Couleur_B(6) = 0

            Case 5
                Couleur_R(1) = 255 : Couleur_G(1) = 255 : Couleur_B(1) = 179
                Couleur_R(2) = 255 : Couleur_G(2) = 255 : Couleur_B(2) = 110
                Couleur_R(3) = 255 : Couleur_G(3) = 204 : Couleur_B(3) = 0
                Couleur_R(4) = 255 : Couleur_G(4) = 127 : Couleur_B(4) = 0
                Couleur_R(5) = 240 : Couleur_G(5) = 0 : Couleur_B(5) = 0

            Case 4
                Couleur_R(1) = 255 : Couleur_G(1) = 255 : Couleur_B(1) = 110
                Couleur_R(2) = 255 : Couleur_G(2) = 204 : Couleur_B(2) = 0
                Couleur_R(3) = 255 : Couleur_G(3) = 127 : Couleur_B(3) = 0
                Couleur_R(4) = 240 : Couleur_G(4) = 0 : Couleur_B(4) = 0

            ' The three-class entry 2 here is (255,204,0), while GammesBleuRouge uses (255,127,0)
            ' for the same slot.
            Case 3
                Couleur_R(1) = 255 : Couleur_G(1) = 255 : Couleur_B(1) = 110
                Couleur_R(2) = 255 : Couleur_G(2) = 204 : Couleur_B(2) = 0
                Couleur_R(3) = 240 : Couleur_G(3) = 0 : Couleur_B(3) = 0

            ' At two classes the lighter entry is (255,255,0) with no blue, while every larger
            ' count keeps some B in entry 1, 179 or 110. The single-class colour (255,26,0) is the
            ' two-class dark entry, so a lone class is drawn at the red end.
            Case 2
                Couleur_R(1) = 255 : Couleur_G(1) = 255 : Couleur_B(1) = 0
                Couleur_R(2) = 255 : Couleur_G(2) = 26 : Couleur_B(2) = 0

            Case 1
                Couleur_R(1) = 255 : Couleur_G(1) = 26 : Couleur_B(1) = 0

        End Select

    End Sub
    ''' <summary>
    ''' Runs from pale yellow-green to dark green. No other routine here copies these values.
    ''' </summary>
    Public Sub GammesVert(ByVal Nclasses As Integer, ByRef Couleur_R() As Integer, ByRef Couleur_G() As Integer, ByRef Couleur_B() As Integer)

        Couleur_R(0) = 255
        Couleur_G(0) = 255
        Couleur_B(0) = 255

        Select Case Nclasses
            ' In every entry of this routine G is the largest channel, tied with R only in
            ' ten-class entry 1, (255,255,170). At ten classes R falls from 255 to 0 while G only
            ' drops from 255 to 70, so the ramp moves from yellow-green to a deep green ending on
            ' (0,70,30).
            Case 10
                Couleur_R(1) = 255 : Couleur_G(1) = 255 : Couleur_B(1) = 170
                Couleur_R(2) = 230 : Couleur_G(2) = 250 : Couleur_B(2) = 120
                Couleur_R(3) = 210 : Couleur_G(3) = 240 : Couleur_B(3) = 110
                Couleur_R(4) = 180 : Couleur_G(4) = 220 : Couleur_B(4) = 110
                Couleur_R(5) = 150 : Couleur_G(5) = 200 : Couleur_B(5) = 100
                Couleur_R(6) = 110 : Couleur_G(6) = 200 : Couleur_B(6) = 100
                Couleur_R(7) = 70 : Couleur_G(7) = 170 : Couleur_B(7) = 70
                Couleur_R(8) = 30 : Couleur_G(8) = 130 : Couleur_B(8) = 30
                Couleur_R(9) = 10 : Couleur_G(9) = 90 : Couleur_B(9) = 30
                Couleur_R(10) = 0 : Couleur_G(10) = 70 : Couleur_B(10) = 30

            ' The nine-class list is its own set of values and ends on (0,80,30), one step lighter
            ' in G than the ten-class (0,70,30).
            Case 9
                Couleur_R(1) = 240 : Couleur_G(1) = 255 : Couleur_B(1) = 150
                Couleur_R(2) = 220 : Couleur_G(2) = 240 : Couleur_B(2) = 130
                Couleur_R(3) = 200 : Couleur_G(3) = 240 : Couleur_B(3) = 110
                Couleur_R(4) = 170 : Couleur_G(4) = 210 : Couleur_B(4) = 100
                Couleur_R(5) = 130 : Couleur_G(5) = 200 : Couleur_B(5) = 100
                Couleur_R(6) = 100 : Couleur_G(6) = 190 : Couleur_B(6) = 100
                Couleur_R(7) = 30 : Couleur_G(7) = 150 : Couleur_B(7) = 50
                Couleur_R(8) = 20 : Couleur_G(8) = 110 : Couleur_B(8) = 30
                Couleur_R(9) = 0 : Couleur_G(9) = 80 : Couleur_B(9) = 30

            ' The eight-class list is exactly ten-class entries 2 to 9: it drops the pale
            ' (255,255,170) at the start and (0,70,30) at the end. Its darkest entry, (10,90,30),
            ' is also the darkest at seven, six and five classes.
            Case 8
                Couleur_R(1) = 230 : Couleur_G(1) = 250 : Couleur_B(1) = 120
                Couleur_R(2) = 210 : Couleur_G(2) = 240 : Couleur_B(2) = 110
                Couleur_R(3) = 180 : Couleur_G(3) = 220 : Couleur_B(3) = 110
                Couleur_R(4) = 150 : Couleur_G(4) = 200 : Couleur_B(4) = 100
                Couleur_R(5) = 110 : Couleur_G(5) = 200 : Couleur_B(5) = 100
                Couleur_R(6) = 70 : Couleur_G(6) = 170 : Couleur_B(6) = 70
                Couleur_R(7) = 30 : Couleur_G(7) = 130 : Couleur_B(7) = 30
                Couleur_R(8) = 10 : Couleur_G(8) = 90 : Couleur_B(8) = 30

            ' Seven classes keep the first two eight-class entries, (230,250,120) and
            ' (210,240,110), then take (170,210,100) and (130,200,100) from the nine-class list,
            ' and end with the last three eight-class entries.
            Case 7
                Couleur_R(1) = 230 : Couleur_G(1) = 250 : Couleur_B(1) = 120
                Couleur_R(2) = 210 : Couleur_G(2) = 240 : Couleur_B(2) = 110
                Couleur_R(3) = 170 : Couleur_G(3) = 210 : Couleur_B(3) = 100
                Couleur_R(4) = 130 : Couleur_G(4) = 200 : Couleur_B(4) = 100
                Couleur_R(5) = 70 : Couleur_G(5) = 170 : Couleur_B(5) = 70
                Couleur_R(6) = 30 : Couleur_G(6) = 130 : Couleur_B(6) = 30
                Couleur_R(7) = 10 : Couleur_G(7) = 90 : Couleur_B(7) = 30

            Case 6
                Couleur_R(1) = 230 : Couleur_G(1) = 250 : Couleur_B(1) = 120
                Couleur_R(2) = 200 : Couleur_G(2) = 240 : Couleur_B(2) = 110
                Couleur_R(3) = 150 : Couleur_G(3) = 200 : Couleur_B(3) = 100
                Couleur_R(4) = 100 : Couleur_G(4) = 190 : Couleur_B(4) = 100
                Couleur_R(5) = 30 : Couleur_G(5) = 130 : Couleur_B(5) = 30
                Couleur_R(6) = 10 : Couleur_G(6) = 90 : Couleur_B(6) = 30

            Case 5
                Couleur_R(1) = 220 : Couleur_G(1) = 240 : Couleur_B(1) = 130
                Couleur_R(2) = 170 : Couleur_G(2) = 210 : Couleur_B(2) = 100
                Couleur_R(3) = 110 : Couleur_G(3) = 200 : Couleur_B(3) = 100
                Couleur_R(4) = 30 : Couleur_G(4) = 150 : Couleur_B(4) = 50
                Couleur_R(5) = 10 : Couleur_G(5) = 90 : Couleur_B(5) = 30

            Case 4
                Couleur_R(1) = 200 : Couleur_G(1) = 240 : Couleur_B(1) = 110
                Couleur_R(2) = 150 : Couleur_G(2) = 200 : Couleur_B(2) = 100
                Couleur_R(3) = 100 : Couleur_G(3) = 190 : Couleur_B(3) = 100
                Couleur_R(4) = 30 : Couleur_G(4) = 130 : Couleur_B(4) = 30

            Case 3
                Couleur_R(1) = 200 : Couleur_G(1) = 240 : Couleur_B(1) = 110
                Couleur_R(2) = 130 : Couleur_G(2) = 200 : Couleur_B(2) = 100
                Couleur_R(3) = 30 : Couleur_G(3) = 150 : Couleur_B(3) = 50

            Case 2
                Couleur_R(1) = 180 : Couleur_G(1) = 220 : Couleur_B(1) = 110
                Couleur_R(2) = 30 : Couleur_G(2) = 150 : Couleur_B(2) = 50

            ' The lone class gets (100,190,100), which is also nine-class entry 6, six-class entry
            ' 4 and four-class entry 3, a middle green rather than an end of the ramp.
            Case 1
                Couleur_R(1) = 100 : Couleur_G(1) = 190 : Couleur_B(1) = 100

        End Select

    End Sub
    ''' <summary>
    ''' Runs from pale cream to dark brown. Many entries recur across class counts, for example
    ''' (230,160,65) and (190,100,60) at four classes and up, so changing one leaves the others as
    ''' they were.
    ''' </summary>
    Public Sub GammesMarron(ByVal Nclasses As Integer, ByRef Couleur_R() As Integer, ByRef Couleur_G() As Integer, ByRef Couleur_B() As Integer)

        Couleur_R(0) = 255
        Couleur_G(0) = 255
        Couleur_B(0) = 255

        Select Case Nclasses
            ' Every brown entry used at any class count is one of these ten values, so this list
            ' is the pool the shorter lists draw from. Each case writes its own literals, though,
            ' so editing a value here changes only the ten-class ramp.
            Case 10
                Couleur_R(1) = 255 : Couleur_G(1) = 255 : Couleur_B(1) = 210
                Couleur_R(2) = 255 : Couleur_G(2) = 240 : Couleur_B(2) = 150
                Couleur_R(3) = 255 : Couleur_G(3) = 220 : Couleur_B(3) = 120
                Couleur_R(4) = 240 : Couleur_G(4) = 190 : Couleur_B(4) = 90
                Couleur_R(5) = 230 : Couleur_G(5) = 160 : Couleur_B(5) = 65
                Couleur_R(6) = 220 : Couleur_G(6) = 130 : Couleur_B(6) = 60
                Couleur_R(7) = 190 : Couleur_G(7) = 100 : Couleur_B(7) = 60
                Couleur_R(8) = 150 : Couleur_G(8) = 75 : Couleur_B(8) = 40
                Couleur_R(9) = 100 : Couleur_G(9) = 45 : Couleur_B(9) = 35
                Couleur_R(10) = 65 : Couleur_G(10) = 45 : Couleur_B(10) = 35

            ' From ten classes down to four, each list is the one above with one entry removed and
            ' the order kept: nine drops (255,255,210), eight (240,190,90), seven (220,130,60),
            ' six (150,75,40), five (65,45,35) and four (255,220,120).
            Case 9
                Couleur_R(1) = 255 : Couleur_G(1) = 240 : Couleur_B(1) = 150
                Couleur_R(2) = 255 : Couleur_G(2) = 220 : Couleur_B(2) = 120
                Couleur_R(3) = 240 : Couleur_G(3) = 190 : Couleur_B(3) = 90
                Couleur_R(4) = 230 : Couleur_G(4) = 160 : Couleur_B(4) = 65
                Couleur_R(5) = 220 : Couleur_G(5) = 130 : Couleur_B(5) = 60
                Couleur_R(6) = 190 : Couleur_G(6) = 100 : Couleur_B(6) = 60
                Couleur_R(7) = 150 : Couleur_G(7) = 75 : Couleur_B(7) = 40
                Couleur_R(8) = 100 : Couleur_G(8) = 45 : Couleur_B(8) = 35
                Couleur_R(9) = 65 : Couleur_G(9) = 45 : Couleur_B(9) = 35

            Case 8
                Couleur_R(1) = 255 : Couleur_G(1) = 240 : Couleur_B(1) = 150
                Couleur_R(2) = 255 : Couleur_G(2) = 220 : Couleur_B(2) = 120
                Couleur_R(3) = 230 : Couleur_G(3) = 160 : Couleur_B(3) = 65
                Couleur_R(4) = 220 : Couleur_G(4) = 130 : Couleur_B(4) = 60
                Couleur_R(5) = 190 : Couleur_G(5) = 100 : Couleur_B(5) = 60
                Couleur_R(6) = 150 : Couleur_G(6) = 75 : Couleur_B(6) = 40
                Couleur_R(7) = 100 : Couleur_G(7) = 45 : Couleur_B(7) = 35
                Couleur_R(8) = 65 : Couleur_G(8) = 45 : Couleur_B(8) = 35

            Case 7
                Couleur_R(1) = 255 : Couleur_G(1) = 240 : Couleur_B(1) = 150
                Couleur_R(2) = 255 : Couleur_G(2) = 220 : Couleur_B(2) = 120
                Couleur_R(3) = 230 : Couleur_G(3) = 160 : Couleur_B(3) = 65
                Couleur_R(4) = 190 : Couleur_G(4) = 100 : Couleur_B(4) = 60
                Couleur_R(5) = 150 : Couleur_G(5) = 75 : Couleur_B(5) = 40
                Couleur_R(6) = 100 : Couleur_G(6) = 45 : Couleur_B(6) = 35
                Couleur_R(7) = 65 : Couleur_G(7) = 45 : Couleur_B(7) = 35

            Case 6
                Couleur_R(1) = 255 : Couleur_G(1) = 240 : Couleur_B(1) = 150
                Couleur_R(2) = 255 : Couleur_G(2) = 220 : Couleur_B(2) = 120
                Couleur_R(3) = 230 : Couleur_G(3) = 160 : Couleur_B(3) = 65
                Couleur_R(4) = 190 : Couleur_G(4) = 100 : Couleur_B(4) = 60
                Couleur_R(5) = 100 : Couleur_G(5) = 45 : Couleur_B(5) = 35
                Couleur_R(6) = 65 : Couleur_G(6) = 45 : Couleur_B(6) = 35

            Case 5
                Couleur_R(1) = 255 : Couleur_G(1) = 240 : Couleur_B(1) = 150
                Couleur_R(2) = 255 : Couleur_G(2) = 220 : Couleur_B(2) = 120
                Couleur_R(3) = 230 : Couleur_G(3) = 160 : Couleur_B(3) = 65
                Couleur_R(4) = 190 : Couleur_G(4) = 100 : Couleur_B(4) = 60
                Couleur_R(5) = 100 : Couleur_G(5) = 45 : Couleur_B(5) = 35

            Case 4
                Couleur_R(1) = 255 : Couleur_G(1) = 240 : Couleur_B(1) = 150
                Couleur_R(2) = 230 : Couleur_G(2) = 160 : Couleur_B(2) = 65
                Couleur_R(3) = 190 : Couleur_G(3) = 100 : Couleur_B(3) = 60
                Couleur_R(4) = 100 : Couleur_G(4) = 45 : Couleur_B(4) = 35

            ' Three classes break that pattern. The middle entry is (220,130,60), which the
            ' four-class list does not contain, in place of that list's (230,160,65) and
            ' (190,100,60).
            Case 3
                Couleur_R(1) = 255 : Couleur_G(1) = 240 : Couleur_B(1) = 150
                Couleur_R(2) = 220 : Couleur_G(2) = 130 : Couleur_B(2) = 60
                Couleur_R(3) = 100 : Couleur_G(3) = 45 : Couleur_B(3) = 35

            ' Two classes start at (240,190,90) rather than the (255,240,150) that opens every
            ' list from three to nine classes, and they end on (150,75,40). A single class uses
            ' that same (150,75,40), the darker of the two-class colours.
            Case 2
                Couleur_R(1) = 240 : Couleur_G(1) = 190 : Couleur_B(1) = 90
                Couleur_R(2) = 150 : Couleur_G(2) = 75 : Couleur_B(2) = 40

            Case 1
                Couleur_R(1) = 150 : Couleur_G(1) = 75 : Couleur_B(1) = 40

        End Select

    End Sub
    ''' <summary>
    ''' In the lightest entries G and B are above R, so the light end leans toward blue-grey before
    ''' turning violet.
    ''' </summary>
    Public Sub GammesViolet(ByVal Nclasses As Integer, ByRef Couleur_R() As Integer, ByRef Couleur_G() As Integer, ByRef Couleur_B() As Integer)

        Couleur_R(0) = 255
        Couleur_G(0) = 255
        Couleur_B(0) = 255

        Select Case Nclasses
            ' B is never below R or G in any violet entry, and in the lightest entries G equals B.
            ' At ten classes R and G meet at entry 5, (180,180,220). After it R stays above G, and
            ' G falls from 150 to 40 while R only falls from 160 to 80.
            Case 10
                Couleur_R(1) = 230 : Couleur_G(1) = 250 : Couleur_B(1) = 250
                Couleur_R(2) = 220 : Couleur_G(2) = 250 : Couleur_B(2) = 250
                Couleur_R(3) = 210 : Couleur_G(3) = 230 : Couleur_B(3) = 240
                Couleur_R(4) = 200 : Couleur_G(4) = 210 : Couleur_B(4) = 230
                Couleur_R(5) = 180 : Couleur_G(5) = 180 : Couleur_B(5) = 220
                Couleur_R(6) = 160 : Couleur_G(6) = 150 : Couleur_B(6) = 190
                Couleur_R(7) = 160 : Couleur_G(7) = 120 : Couleur_B(7) = 190
                Couleur_R(8) = 150 : Couleur_G(8) = 90 : Couleur_B(8) = 170
                Couleur_R(9) = 120 : Couleur_G(9) = 60 : Couleur_B(9) = 130
                Couleur_R(10) = 80 : Couleur_G(10) = 40 : Couleur_B(10) = 110

            ' Nine and eight classes end on the same (80,40,110) as ten. Below that the darkest
            ' entry gets lighter as the count drops: (100,50,120) at seven, (120,60,130) at six
            ' and five, and (130,70,150) at four, three and two.
            Case 9
                Couleur_R(1) = 230 : Couleur_G(1) = 250 : Couleur_B(1) = 250
                Couleur_R(2) = 220 : Couleur_G(2) = 240 : Couleur_B(2) = 240
                Couleur_R(3) = 200 : Couleur_G(3) = 220 : Couleur_B(3) = 230
                Couleur_R(4) = 190 : Couleur_G(4) = 200 : Couleur_B(4) = 220
                Couleur_R(5) = 170 : Couleur_G(5) = 170 : Couleur_B(5) = 200
                Couleur_R(6) = 160 : Couleur_G(6) = 140 : Couleur_B(6) = 190
                Couleur_R(7) = 150 : Couleur_G(7) = 90 : Couleur_B(7) = 190
                Couleur_R(8) = 130 : Couleur_G(8) = 70 : Couleur_B(8) = 150
                Couleur_R(9) = 80 : Couleur_G(9) = 40 : Couleur_B(9) = 110

            Case 8
                Couleur_R(1) = 230 : Couleur_G(1) = 250 : Couleur_B(1) = 250
                Couleur_R(2) = 220 : Couleur_G(2) = 240 : Couleur_B(2) = 240
                Couleur_R(3) = 200 : Couleur_G(3) = 210 : Couleur_B(3) = 230
                Couleur_R(4) = 180 : Couleur_G(4) = 180 : Couleur_B(4) = 220
                Couleur_R(5) = 160 : Couleur_G(5) = 150 : Couleur_B(5) = 190
                Couleur_R(6) = 150 : Couleur_G(6) = 90 : Couleur_B(6) = 190
                Couleur_R(7) = 130 : Couleur_G(7) = 70 : Couleur_B(7) = 150
                Couleur_R(8) = 80 : Couleur_G(8) = 40 : Couleur_B(8) = 110

            Case 7
                Couleur_R(1) = 230 : Couleur_G(1) = 250 : Couleur_B(1) = 250
                Couleur_R(2) = 210 : Couleur_G(2) = 230 : Couleur_B(2) = 240
                Couleur_R(3) = 190 : Couleur_G(3) = 200 : Couleur_B(3) = 220
                Couleur_R(4) = 170 : Couleur_G(4) = 170 : Couleur_B(4) = 200
                Couleur_R(5) = 160 : Couleur_G(5) = 120 : Couleur_B(5) = 190
                Couleur_R(6) = 150 : Couleur_G(6) = 90 : Couleur_B(6) = 170
                Couleur_R(7) = 100 : Couleur_G(7) = 50 : Couleur_B(7) = 120

            Case 6
                Couleur_R(1) = 220 : Couleur_G(1) = 250 : Couleur_B(1) = 250
                Couleur_R(2) = 200 : Couleur_G(2) = 220 : Couleur_B(2) = 230
                Couleur_R(3) = 180 : Couleur_G(3) = 180 : Couleur_B(3) = 220
                Couleur_R(4) = 160 : Couleur_G(4) = 150 : Couleur_B(4) = 190
                Couleur_R(5) = 150 : Couleur_G(5) = 90 : Couleur_B(5) = 190
                Couleur_R(6) = 120 : Couleur_G(6) = 60 : Couleur_B(6) = 130

            Case 5
                Couleur_R(1) = 220 : Couleur_G(1) = 250 : Couleur_B(1) = 250
                Couleur_R(2) = 200 : Couleur_G(2) = 210 : Couleur_B(2) = 230
                Couleur_R(3) = 170 : Couleur_G(3) = 170 : Couleur_B(3) = 200
                Couleur_R(4) = 150 : Couleur_G(4) = 90 : Couleur_B(4) = 190
                Couleur_R(5) = 120 : Couleur_G(5) = 60 : Couleur_B(5) = 130

            Case 4
                Couleur_R(1) = 210 : Couleur_G(1) = 230 : Couleur_B(1) = 240
                Couleur_R(2) = 190 : Couleur_G(2) = 200 : Couleur_B(2) = 220
                Couleur_R(3) = 160 : Couleur_G(3) = 140 : Couleur_B(3) = 190
                Couleur_R(4) = 130 : Couleur_G(4) = 70 : Couleur_B(4) = 150

            Case 3
                Couleur_R(1) = 200 : Couleur_G(1) = 220 : Couleur_B(1) = 230
                Couleur_R(2) = 160 : Couleur_G(2) = 150 : Couleur_B(2) = 190
                Couleur_R(3) = 130 : Couleur_G(3) = 70 : Couleur_B(3) = 150

            Case 2
                Couleur_R(1) = 200 : Couleur_G(1) = 210 : Couleur_B(1) = 230
                Couleur_R(2) = 130 : Couleur_G(2) = 70 : Couleur_B(2) = 150

            ' The single violet class is (160,120,190), which is ten-class entry 7.
            Case 1
                Couleur_R(1) = 160 : Couleur_G(1) = 120 : Couleur_B(1) = 190

        End Select

    End Sub
    ''' <summary>
    ''' R, G and B are equal in every entry. A change to one channel has to be matched in the other
    ''' two to stay a neutral grey.
    ''' </summary>
    Public Sub GammesGris(ByVal Nclasses As Integer, ByRef Couleur_R() As Integer, ByRef Couleur_G() As Integer, ByRef Couleur_B() As Integer)

        Couleur_R(0) = 255
        Couleur_G(0) = 255
        Couleur_B(0) = 255

        Select Case Nclasses
            ' The steps between neighbouring ten-class greys are 5, 10, 15, 15, 20, 20, 20, 20 and
            ' 40, so the levels bunch at the light end and the last step down to 80 is the
            ' largest. Nine, eight and seven classes also end on 80.
            Case 10
                Couleur_R(1) = 245 : Couleur_G(1) = 245 : Couleur_B(1) = 245
                Couleur_R(2) = 240 : Couleur_G(2) = 240 : Couleur_B(2) = 240
                Couleur_R(3) = 230 : Couleur_G(3) = 230 : Couleur_B(3) = 230
                Couleur_R(4) = 215 : Couleur_G(4) = 215 : Couleur_B(4) = 215
                Couleur_R(5) = 200 : Couleur_G(5) = 200 : Couleur_B(5) = 200
                Couleur_R(6) = 180 : Couleur_G(6) = 180 : Couleur_B(6) = 180
                Couleur_R(7) = 160 : Couleur_G(7) = 160 : Couleur_B(7) = 160
                Couleur_R(8) = 140 : Couleur_G(8) = 140 : Couleur_B(8) = 140
                Couleur_R(9) = 120 : Couleur_G(9) = 120 : Couleur_B(9) = 120
                Couleur_R(10) = 80 : Couleur_G(10) = 80 : Couleur_B(10) = 80

            Case 9
                Couleur_R(1) = 245 : Couleur_G(1) = 245 : Couleur_B(1) = 245
                Couleur_R(2) = 235 : Couleur_G(2) = 235 : Couleur_B(2) = 235
                Couleur_R(3) = 225 : Couleur_G(3) = 225 : Couleur_B(3) = 225
                Couleur_R(4) = 210 : Couleur_G(4) = 210 : Couleur_B(4) = 210
                Couleur_R(5) = 190 : Couleur_G(5) = 190 : Couleur_B(5) = 190
                Couleur_R(6) = 170 : Couleur_G(6) = 170 : Couleur_B(6) = 170
                Couleur_R(7) = 150 : Couleur_G(7) = 150 : Couleur_B(7) = 150
                Couleur_R(8) = 130 : Couleur_G(8) = 130 : Couleur_B(8) = 130
                Couleur_R(9) = 80 : Couleur_G(9) = 80 : Couleur_B(9) = 80

            Case 8
                Couleur_R(1) = 240 : Couleur_G(1) = 240 : Couleur_B(1) = 240
                Couleur_R(2) = 230 : Couleur_G(2) = 230 : Couleur_B(2) = 230
                Couleur_R(3) = 215 : Couleur_G(3) = 215 : Couleur_B(3) = 215
                Couleur_R(4) = 200 : Couleur_G(4) = 200 : Couleur_B(4) = 200
                Couleur_R(5) = 180 : Couleur_G(5) = 180 : Couleur_B(5) = 180
                Couleur_R(6) = 150 : Couleur_G(6) = 150 : Couleur_B(6) = 150
                Couleur_R(7) = 130 : Couleur_G(7) = 130 : Couleur_B(7) = 130
                Couleur_R(8) = 80 : Couleur_G(8) = 80 : Couleur_B(8) = 80

            Case 7
                Couleur_R(1) = 240 : Couleur_G(1) = 240 : Couleur_B(1) = 240
                Couleur_R(2) = 230 : Couleur_G(2) = 230 : Couleur_B(2) = 230
                Couleur_R(3) = 210 : Couleur_G(3) = 210 : Couleur_B(3) = 210
                Couleur_R(4) = 190 : Couleur_G(4) = 190 : Couleur_B(4) = 190
                Couleur_R(5) = 170 : Couleur_G(5) = 170 : Couleur_B(5) = 170
                Couleur_R(6) = 140 : Couleur_G(6) = 140 : Couleur_B(6) = 140
                Couleur_R(7) = 80 : Couleur_G(7) = 80 : Couleur_B(7) = 80

            ' From six classes down the darkest grey is lighter: 100 at six, five and four
            ' classes, and 120 at three and two. The lightest level falls from 245 at ten and nine
            ' classes to 210 at three and two, and a single class is 180.
            Case 6
                Couleur_R(1) = 235 : Couleur_G(1) = 235 : Couleur_B(1) = 235
                Couleur_R(2) = 225 : Couleur_G(2) = 225 : Couleur_B(2) = 225
                Couleur_R(3) = 200 : Couleur_G(3) = 200 : Couleur_B(3) = 200
                Couleur_R(4) = 180 : Couleur_G(4) = 180 : Couleur_B(4) = 180
                Couleur_R(5) = 150 : Couleur_G(5) = 150 : Couleur_B(5) = 150
                Couleur_R(6) = 100 : Couleur_G(6) = 100 : Couleur_B(6) = 100

            Case 5
                Couleur_R(1) = 235 : Couleur_G(1) = 235 : Couleur_B(1) = 235
                Couleur_R(2) = 215 : Couleur_G(2) = 215 : Couleur_B(2) = 215
                Couleur_R(3) = 190 : Couleur_G(3) = 190 : Couleur_B(3) = 190
                Couleur_R(4) = 150 : Couleur_G(4) = 150 : Couleur_B(4) = 150
                Couleur_R(5) = 100 : Couleur_G(5) = 100 : Couleur_B(5) = 100

            Case 4
                Couleur_R(1) = 225 : Couleur_G(1) = 225 : Couleur_B(1) = 225
                Couleur_R(2) = 200 : Couleur_G(2) = 200 : Couleur_B(2) = 200
                Couleur_R(3) = 150 : Couleur_G(3) = 150 : Couleur_B(3) = 150
                Couleur_R(4) = 100 : Couleur_G(4) = 100 : Couleur_B(4) = 100

            Case 3
                Couleur_R(1) = 210 : Couleur_G(1) = 210 : Couleur_B(1) = 210
                Couleur_R(2) = 170 : Couleur_G(2) = 170 : Couleur_B(2) = 170
                Couleur_R(3) = 120 : Couleur_G(3) = 120 : Couleur_B(3) = 120

            Case 2
                Couleur_R(1) = 210 : Couleur_G(1) = 210 : Couleur_B(1) = 210
                Couleur_R(2) = 120 : Couleur_G(2) = 120 : Couleur_B(2) = 120

            Case 1
                Couleur_R(1) = 180 : Couleur_G(1) = 180 : Couleur_B(1) = 180

        End Select

    End Sub
    ''' <summary>
    ''' The darkest ten-class entry (80,40,110) is also the darkest ten-class violet, so these two
    ''' ramps end on the same colour at ten classes.
    ''' </summary>
    Public Sub GammesRose(ByVal Nclasses As Integer, ByRef Couleur_R() As Integer, ByRef Couleur_G() As Integer, ByRef Couleur_B() As Integer)

        Couleur_R(0) = 255
        Couleur_G(0) = 255
        Couleur_B(0) = 255

        Select Case Nclasses
            ' In the ten-class pink list R holds at 255 for entries 1 to 5 while G falls from 240
            ' to 140 and B stays between 220 and 255. In every pink entry whose R is below 255, at
            ' any class count, G is exactly half of R, for example 120 with 240 down to 40 with
            ' 80.
            Case 10
                Couleur_R(1) = 255 : Couleur_G(1) = 240 : Couleur_B(1) = 250
                Couleur_R(2) = 255 : Couleur_G(2) = 215 : Couleur_B(2) = 255
                Couleur_R(3) = 255 : Couleur_G(3) = 190 : Couleur_B(3) = 250
                Couleur_R(4) = 255 : Couleur_G(4) = 160 : Couleur_B(4) = 250
                Couleur_R(5) = 255 : Couleur_G(5) = 140 : Couleur_B(5) = 220
                Couleur_R(6) = 240 : Couleur_G(6) = 120 : Couleur_B(6) = 200
                Couleur_R(7) = 200 : Couleur_G(7) = 100 : Couleur_B(7) = 170
                Couleur_R(8) = 160 : Couleur_G(8) = 80 : Couleur_B(8) = 150
                Couleur_R(9) = 120 : Couleur_G(9) = 60 : Couleur_B(9) = 130
                Couleur_R(10) = 80 : Couleur_G(10) = 40 : Couleur_B(10) = 110

            ' The nine-class list shares no entry with the ten-class list. Its values sit between
            ' the ten-class ones: G steps 230, 200, 175 and 145 where ten classes use 240, 215,
            ' 190 and 160.
            Case 9
                Couleur_R(1) = 255 : Couleur_G(1) = 230 : Couleur_B(1) = 255
                Couleur_R(2) = 255 : Couleur_G(2) = 200 : Couleur_B(2) = 255
                Couleur_R(3) = 255 : Couleur_G(3) = 175 : Couleur_B(3) = 255
                Couleur_R(4) = 255 : Couleur_G(4) = 145 : Couleur_B(4) = 250
                Couleur_R(5) = 255 : Couleur_G(5) = 130 : Couleur_B(5) = 210
                Couleur_R(6) = 220 : Couleur_G(6) = 110 : Couleur_B(6) = 180
                Couleur_R(7) = 180 : Couleur_G(7) = 90 : Couleur_B(7) = 160
                Couleur_R(8) = 140 : Couleur_G(8) = 70 : Couleur_B(8) = 140
                Couleur_R(9) = 100 : Couleur_G(9) = 50 : Couleur_B(9) = 120

            ' The eight-class list is exactly ten-class entries 2 to 9. It drops (255,240,250) and
            ' (80,40,110), so its darkest entry is (120,60,130).
            Case 8
                Couleur_R(1) = 255 : Couleur_G(1) = 215 : Couleur_B(1) = 255
                Couleur_R(2) = 255 : Couleur_G(2) = 190 : Couleur_B(2) = 250
                Couleur_R(3) = 255 : Couleur_G(3) = 160 : Couleur_B(3) = 250
                Couleur_R(4) = 255 : Couleur_G(4) = 140 : Couleur_B(4) = 220
                Couleur_R(5) = 240 : Couleur_G(5) = 120 : Couleur_B(5) = 200
                Couleur_R(6) = 200 : Couleur_G(6) = 100 : Couleur_B(6) = 170
                Couleur_R(7) = 160 : Couleur_G(7) = 80 : Couleur_B(7) = 150
                Couleur_R(8) = 120 : Couleur_G(8) = 60 : Couleur_B(8) = 130

            ' Seven classes mix the two longer lists. Entries 1, 2 and 5 to 7 are ten-class
            ' entries 2, 3, 7, 8 and 9, while entries 3 and 4 are nine-class entries 4 and 5.
            Case 7
                Couleur_R(1) = 255 : Couleur_G(1) = 215 : Couleur_B(1) = 255
                Couleur_R(2) = 255 : Couleur_G(2) = 190 : Couleur_B(2) = 250
                Couleur_R(3) = 255 : Couleur_G(3) = 145 : Couleur_B(3) = 250
                Couleur_R(4) = 255 : Couleur_G(4) = 130 : Couleur_B(4) = 210
                Couleur_R(5) = 200 : Couleur_G(5) = 100 : Couleur_B(5) = 170
                Couleur_R(6) = 160 : Couleur_G(6) = 80 : Couleur_B(6) = 150
                Couleur_R(7) = 120 : Couleur_G(7) = 60 : Couleur_B(7) = 130

            Case 6
                Couleur_R(1) = 255 : Couleur_G(1) = 215 : Couleur_B(1) = 255
                Couleur_R(2) = 255 : Couleur_G(2) = 190 : Couleur_B(2) = 250
                Couleur_R(3) = 255 : Couleur_G(3) = 145 : Couleur_B(3) = 250
                Couleur_R(4) = 240 : Couleur_G(4) = 120 : Couleur_B(4) = 200
                Couleur_R(5) = 180 : Couleur_G(5) = 90 : Couleur_B(5) = 160
                Couleur_R(6) = 140 : Couleur_G(6) = 70 : Couleur_B(6) = 140

            Case 5
                Couleur_R(1) = 255 : Couleur_G(1) = 200 : Couleur_B(1) = 255
                Couleur_R(2) = 255 : Couleur_G(2) = 160 : Couleur_B(2) = 250
                Couleur_R(3) = 255 : Couleur_G(3) = 130 : Couleur_B(3) = 210
                Couleur_R(4) = 180 : Couleur_G(4) = 90 : Couleur_B(4) = 160
                Couleur_R(5) = 140 : Couleur_G(5) = 70 : Couleur_B(5) = 140

            Case 4
                Couleur_R(1) = 255 : Couleur_G(1) = 190 : Couleur_B(1) = 250
                Couleur_R(2) = 255 : Couleur_G(2) = 145 : Couleur_B(2) = 250
                Couleur_R(3) = 200 : Couleur_G(3) = 100 : Couleur_B(3) = 170
                Couleur_R(4) = 140 : Couleur_G(4) = 70 : Couleur_B(4) = 140

            Case 3
                Couleur_R(1) = 255 : Couleur_G(1) = 175 : Couleur_B(1) = 255
                Couleur_R(2) = 220 : Couleur_G(2) = 110 : Couleur_B(2) = 180
                Couleur_R(3) = 160 : Couleur_G(3) = 80 : Couleur_B(3) = 150

            Case 2
                Couleur_R(1) = 255 : Couleur_G(1) = 145 : Couleur_B(1) = 250
                Couleur_R(2) = 160 : Couleur_G(2) = 80 : Couleur_B(2) = 150

            ' A single pink class is (240,120,200), ten-class entry 6.
            Case 1
                Couleur_R(1) = 240 : Couleur_G(1) = 120 : Couleur_B(1) = 200

        End Select

    End Sub

    ' ********************************************************************** GammesBleuRouge *****************************************************************************

    Public Sub GammesBleuRouge(ByVal Nclasses As Integer,
                                ByRef Couleur_R() As Integer, ByRef Couleur_G() As Integer, ByRef Couleur_B() As Integer,
                                ByVal NclassesNegatives As Integer, ByVal InversionGammeCouleurs As Boolean)

        ' Builds a diverging ramp with NclassesNegatives classes on one side of zero and the rest
        ' on the other. One side is blue and the other runs from yellow to red, and the lightest
        ' shades meet in the middle. InversionGammeCouleurs puts red on the negative side instead
        ' of blue. R1, G1 and B1 hold the red ramp and R2, G2 and B2 the blue ramp, both built for
        ' KTot classes.
        Dim R1() As Integer, G1() As Integer, B1() As Integer
        Dim R2() As Integer, G2() As Integer, B2() As Integer
        ' K1 and K2 are not changed after the If below, and every later step reads them: KTot, the
        ' choice of table row and the bounds of both copy loops.
        Dim K1 As Integer, K2 As Integer, KTot As Integer
        ' k1Max and k2Max are offsets, not counts in their own right. Each is set to the size of
        ' the side written at the low indices, so the forward loop for the other side starts just
        ' after it. Only one of the two is set on any call, depending on the flag.
        Dim k1Max As Integer, k2Max As Integer
        ' The loop counters are Long and are turned back into Integer with CInt for indexing. They
        ' stay within Integer range because their bounds are Integer values.
        Dim i As Long, j As Long, KCoulTot As Long

        ' NclassesNegatives must lie between 0 and Nclasses. K1 always ends up as the number of
        ' blue classes and K2 as the number of red classes. The flag only decides which of the two
        ' counts NclassesNegatives supplies. A value above Nclasses makes the other count
        ' negative, and the fill below then writes indices above Nclasses.
        If InversionGammeCouleurs = False Then
            ' With the flag off, NclassesNegatives counts the blue side. For Nclasses = 6 and 3
            ' negative classes, K1 = 3 and K2 = 3. A count of 0 gives K1 = 0 and K2 = Nclasses, so
            ' every class is red and the blue loop below runs no iterations.
            K1 = NclassesNegatives
            K2 = Nclasses - K1
        Else
            ' With the flag on, the same NclassesNegatives counts the red side instead. For
            ' Nclasses = 6 and 2 negative classes, K2 = 2 and K1 = 4, so the low indices get two
            ' reds and the high indices four blues.
            K2 = NclassesNegatives
            K1 = Nclasses - K2
        End If

        ' Both ramps are taken for the larger side, so a class k steps from the middle gets the
        ' same ramp entry on either side. For example, Nclasses = 7 with 3 negative classes gives
        ' K1 = 3, K2 = 4 and KTot = 4. The blue side then uses only entries 1 to 3 of the
        ' four-class blue ramp.
        If K1 > K2 Then
            KTot = K1
        Else
            ' When the two sides are equal the Else branch runs and KTot = K2, which is the same
            ' value. For Nclasses = 6 with 3 negative classes, KTot = 3 and both tables are filled
            ' from their three-class rows.
            KTot = K2
        End If

        ' ReDim gives indices 0 to Nclasses, all zero. When 0 ≤ NclassesNegatives ≤ Nclasses, KTot
        ' never exceeds Nclasses, so the Select below stays in range. A KTot outside 1 to 10
        ' matches no case and leaves entries 1 onward at zero, which is black once copied out.
        ReDim R1(Nclasses), G1(Nclasses), B1(Nclasses)

        ' Génération du tableau R1(), G1(), B1()
        ' **************************************

        R1(0) = 255
        ' Entry 0 of R1 is never read by the merge below. It only mirrors the layout of the
        ' single-hue ramps.
        G1(0) = 255
        B1(0) = 255

        ' These are the same values as GammesRouge except for the three-class entry 2, which is
        ' (255,127,0) here and (255,204,0) there. Editing one table does not change the other.
        Select Case KTot
            Case 10
                R1(1) = 255 : G1(1) = 255 : B1(1) = 179
                R1(2) = 255 : G1(2) = 255 : B1(2) = 102
                R1(3) = 255 : G1(3) = 230 : B1(3) = 0
                R1(4) = 255 : G1(4) = 179 : B1(4) = 0
                R1(5) = 255 : G1(5) = 127 : B1(5) = 0
                R1(6) = 255 : G1(6) = 85 : B1(6) = 0
                R1(7) = 240 : G1(7) = 0 : B1(7) = 0
                R1(8) = 191 : G1(8) = 0 : B1(8) = 0
                R1(9) = 115 : G1(9) = 0 : B1(9) = 0
                R1(10) = 70 : G1(10) = 0 : B1(10) = 0

            Case 9
                R1(1) = 255 : G1(1) = 255 : B1(1) = 179
                R1(2) = 255 : G1(2) = 255 : B1(2) = 102
                R1(3) = 255 : G1(3) = 230 : B1(3) = 0
                R1(4) = 255 : G1(4) = 179 : B1(4) = 0
                R1(5) = 255 : G1(5) = 127 : B1(5) = 0
                R1(6) = 240 : G1(6) = 0 : B1(6) = 0
                R1(7) = 191 : G1(7) = 0 : B1(7) = 0
                R1(8) = 115 : G1(8) = 0 : B1(8) = 0
                R1(9) = 70 : G1(9) = 0 : B1(9) = 0

            Case 8
                R1(1) = 255 : G1(1) = 255 : B1(1) = 179
                R1(2) = 255 : G1(2) = 255 : B1(2) = 102
                R1(3) = 255 : G1(3) = 230 : B1(3) = 0
                R1(4) = 255 : G1(4) = 179 : B1(4) = 0
                R1(5) = 255 : G1(5) = 127 : B1(5) = 0
                R1(6) = 240 : G1(6) = 0 : B1(6) = 0
                R1(7) = 191 : G1(7) = 0 : B1(7) = 0
                R1(8) = 115 : G1(8) = 0 : B1(8) = 0

            Case 7
                R1(1) = 255 : G1(1) = 255 : B1(1) = 179
                R1(2) = 255 : G1(2) = 255 : B1(2) = 102
                R1(3) = 255 : G1(3) = 230 : B1(3) = 0
                R1(4) = 255 : G1(4) = 179 : B1(4) = 0
                R1(5) = 255 : G1(5) = 127 : B1(5) = 0
                R1(6) = 240 : G1(6) = 0 : B1(6) = 0
                R1(7) = 191 : G1(7) = 0 : B1(7) = 0

            Case 6
                R1(1) = 255 : G1(1) = 255 : B1(1) = 179
                R1(2) = 255 : G1(2) = 255 : B1(2) = 110
                R1(3) = 255 : G1(3) = 204 : B1(3) = 0
                R1(4) = 255 : G1(4) = 127 : B1(4) = 0
                R1(5) = 255 : G1(5) = 0 : B1(5) = 0
                R1(6) = 191 : G1(6) = 0 : B1(6) = 0

            Case 5
                R1(1) = 255 : G1(1) = 255 : B1(1) = 179
                R1(2) = 255 : G1(2) = 255 : B1(2) = 110
                R1(3) = 255 : G1(3) = 204 : B1(3) = 0
                R1(4) = 255 : G1(4) = 127 : B1(4) = 0
                R1(5) = 240 : G1(5) = 0 : B1(5) = 0

            Case 4
                R1(1) = 255 : G1(1) = 255 : B1(1) = 110
                R1(2) = 255 : G1(2) = 204 : B1(2) = 0
                R1(3) = 255 : G1(3) = 127 : B1(3) = 0
                R1(4) = 240 : G1(4) = 0 : B1(4) = 0

            Case 3
                R1(1) = 255 : G1(1) = 255 : B1(1) = 110
                R1(2) = 255 : G1(2) = 127 : B1(2) = 0
                R1(3) = 240 : G1(3) = 0 : B1(3) = 0

            Case 2
                R1(1) = 255 : G1(1) = 255 : B1(1) = 0
                R1(2) = 255 : G1(2) = 26 : B1(2) = 0

            Case 1
                R1(1) = 255 : G1(1) = 26 : B1(1) = 0
        End Select

        ' R2, G2 and B2 are sized like R1, G1 and B1 and filled from the same KTot row. A blue
        ' class and a red class the same number of steps from the middle therefore come from ramps
        ' built for the same class count.
        ReDim R2(Nclasses), G2(Nclasses), B2(Nclasses)

        ' Génération du tableau R2(), G2(), B2()
        ' **************************************

        R2(0) = 255
        G2(0) = 255
        B2(0) = 255

        ' These are the same values as GammesBleu for every class count. The two tables are held
        ' separately, so a change to one has to be copied to the other by hand.
        Select Case KTot
            Case 10
                R2(1) = 240 : G2(1) = 255 : B2(1) = 255
                R2(2) = 200 : G2(2) = 255 : B2(2) = 255
                R2(3) = 160 : G2(3) = 255 : B2(3) = 255
                R2(4) = 90 : G2(4) = 255 : B2(4) = 255
                R2(5) = 80 : G2(5) = 220 : B2(5) = 255
                R2(6) = 70 : G2(6) = 190 : B2(6) = 255
                R2(7) = 60 : G2(7) = 140 : B2(7) = 255
                R2(8) = 50 : G2(8) = 80 : B2(8) = 255
                R2(9) = 35 : G2(9) = 50 : B2(9) = 190
                R2(10) = 35 : G2(10) = 50 : B2(10) = 140

            Case 9
                R2(1) = 240 : G2(1) = 255 : B2(1) = 255
                R2(2) = 200 : G2(2) = 255 : B2(2) = 255
                R2(3) = 160 : G2(3) = 255 : B2(3) = 255
                R2(4) = 90 : G2(4) = 255 : B2(4) = 255
                R2(5) = 80 : G2(5) = 220 : B2(5) = 255
                R2(6) = 70 : G2(6) = 200 : B2(6) = 255
                R2(7) = 50 : G2(7) = 110 : B2(7) = 255
                R2(8) = 35 : G2(8) = 50 : B2(8) = 220
                R2(9) = 35 : G2(9) = 50 : B2(9) = 140

            Case 8
                R2(1) = 220 : G2(1) = 255 : B2(1) = 255
                R2(2) = 180 : G2(2) = 255 : B2(2) = 255
                R2(3) = 90 : G2(3) = 255 : B2(3) = 255
                R2(4) = 80 : G2(4) = 220 : B2(4) = 255
                R2(5) = 70 : G2(5) = 200 : B2(5) = 255
                R2(6) = 50 : G2(6) = 110 : B2(6) = 255
                R2(7) = 35 : G2(7) = 50 : B2(7) = 220
                R2(8) = 35 : G2(8) = 50 : B2(8) = 140

            Case 7
                R2(1) = 220 : G2(1) = 255 : B2(1) = 255
                R2(2) = 180 : G2(2) = 255 : B2(2) = 255
                R2(3) = 80 : G2(3) = 240 : B2(3) = 255
                R2(4) = 70 : G2(4) = 200 : B2(4) = 255
                R2(5) = 60 : G2(5) = 140 : B2(5) = 255
                R2(6) = 50 : G2(6) = 80 : B2(6) = 255
                R2(7) = 35 : G2(7) = 50 : B2(7) = 170

            Case 6
                R2(1) = 220 : G2(1) = 255 : B2(1) = 255
                R2(2) = 180 : G2(2) = 255 : B2(2) = 255
                R2(3) = 80 : G2(3) = 240 : B2(3) = 255
                R2(4) = 70 : G2(4) = 200 : B2(4) = 255
                R2(5) = 50 : G2(5) = 110 : B2(5) = 255
                R2(6) = 35 : G2(6) = 50 : B2(6) = 190

            Case 5
                R2(1) = 200 : G2(1) = 255 : B2(1) = 255
                R2(2) = 90 : G2(2) = 255 : B2(2) = 255
                R2(3) = 70 : G2(3) = 200 : B2(3) = 255
                R2(4) = 50 : G2(4) = 110 : B2(4) = 255
                R2(5) = 35 : G2(5) = 50 : B2(5) = 190

            Case 4
                R2(1) = 200 : G2(1) = 255 : B2(1) = 255
                R2(2) = 90 : G2(2) = 255 : B2(2) = 255
                R2(3) = 70 : G2(3) = 200 : B2(3) = 255
                R2(4) = 35 : G2(4) = 50 : B2(4) = 220

            Case 3
                R2(1) = 140 : G2(1) = 255 : B2(1) = 255
                R2(2) = 70 : G2(2) = 200 : B2(2) = 255
                R2(3) = 35 : G2(3) = 50 : B2(3) = 220
            Case 2
                R2(1) = 140 : G2(1) = 255 : B2(1) = 255
                R2(2) = 35 : G2(2) = 50 : B2(2) = 220

            Case 1
                R2(1) = 35 : G2(1) = 50 : B2(1) = 220
        End Select

        ' Génération du tableau Couleur_R(), Couleur_G(), Couleur_B().
        '*************************************************************

        Couleur_R(0) = 255
        ' Entry 0 of the result is white, as in every other ramp, and the classes occupy indices 1
        ' to Nclasses. Couleur_R, Couleur_G and Couleur_B must each have at least Nclasses + 1
        ' elements.
        Couleur_G(0) = 255
        Couleur_B(0) = 255

        ' Whatever the direction, the K1 classes get blue shades and the K2 classes get red ones.
        ' Only which side sits at the low indices changes. Without inversion, blue fills indices 1
        ' to K1 with the darkest first, and red fills K1 + 1 to Nclasses with the lightest first.
        ' The colour therefore deepens away from the middle on both sides.
        If InversionGammeCouleurs = False Then

            ' On copie les R1() G1() B1() dans les Couleur_R() Couleur_G() Couleur_B()
            ' dans l'ordre normal.

            k2Max = K1

            ' Red side, lightest first: index K1 + i takes red entry i. With Nclasses = 5 and 2
            ' negative classes (K1 = 2, K2 = 3, KTot = 3), indices 3, 4 and 5 get (255,255,110),
            ' (255,127,0) and (240,0,0).
            For i = 1 To K2
                ' The red copy runs before the blue one, but the two write separate index ranges,
                ' K1 + 1 to Nclasses and 1 to K1, so their order does not change the result. If
                ' NclassesNegatives equals Nclasses, K2 is 0, this loop is skipped and every class
                ' is blue, with the darkest at index 1.
                Couleur_R(CInt(i + k2Max)) = R1(CInt(i))
                Couleur_G(CInt(i + k2Max)) = G1(CInt(i))
                Couleur_B(CInt(i + k2Max)) = B1(CInt(i))
            Next i

            ' KCoulTot is the output index for the backward copy. It rises from 1 to K1 while j
            ' falls from K1 to 1, so the two always add up to K1 + 1.
            KCoulTot = 0
            ' The blue side is written backwards, so index 1 holds the deepest blue used and index
            ' K1 the lightest, next to the middle. In the same example, index 1 gets (70,200,255)
            ' and index 2 gets (140,255,255). The darkest three-class blue (35,50,220) goes unused
            ' because K1 is smaller than KTot.
            For j = K1 To 1 Step -1
                ' Incrementing before the write makes the first target index 1, never 0, so the
                ' white in slot 0 is kept. For Nclasses = 6 with 3 negative classes, indices 1, 2
                ' and 3 receive (35,50,220), (70,200,255) and (140,255,255). The red loop has
                ' already put (255,255,110), (255,127,0) and (240,0,0) at 4, 5 and 6.
                KCoulTot = KCoulTot + 1
                Couleur_R(CInt(KCoulTot)) = R2(CInt(j))
                Couleur_G(CInt(KCoulTot)) = G2(CInt(j))
                Couleur_B(CInt(KCoulTot)) = B2(CInt(j))
            Next j

        Else
            ' Dans l'ordre inverse ?
            k1Max = K2

            ' Inverted layout: blue sits at the high indices, lightest first. Index K2 + i takes
            ' blue entry i, for i = 1 to K1.
            For i = 1 To K1
                ' With the flag on and NclassesNegatives = 0, K1 is Nclasses and this loop fills
                ' every class from the blue table from light to dark, the same order as
                ' GammesBleu. With NclassesNegatives = Nclasses it is skipped, and the backward
                ' red loop fills everything with the darkest red at index 1.
                Couleur_R(CInt(i + k1Max)) = R2(CInt(i))
                Couleur_G(CInt(i + k1Max)) = G2(CInt(i))
                Couleur_B(CInt(i + k1Max)) = B2(CInt(i))
            Next i

            ' KCoulTot starts from zero here too, so the first backward write lands on index 1 and
            ' the last on K2, next to the first blue class at K2 + 1.
            KCoulTot = 0
            ' The red side is written backwards into indices 1 to K2, so the negative classes run
            ' from the deepest red used at index 1 to the lightest next to the middle. With
            ' Nclasses = 5 and 2 negative classes (K2 = 2, K1 = 3, KTot = 3), index 1 gets
            ' (255,127,0) and index 2 gets (255,255,110). Indices 3 to 5 get (140,255,255),
            ' (70,200,255) and (35,50,220).
            For j = K2 To 1 Step -1
                ' As in the other branch, j reads the red table from its darkest used entry down
                ' to entry 1. When K2 is smaller than KTot, the darkest reds of the row go unused,
                ' for example (240,0,0) in the three-class row when K2 = 2.
                KCoulTot = KCoulTot + 1
                Couleur_R(CInt(KCoulTot)) = R1(CInt(j))
                Couleur_G(CInt(KCoulTot)) = G1(CInt(j))
                Couleur_B(CInt(KCoulTot)) = B1(CInt(j))
            Next j

        End If


    End Sub

End Module
