''' <summary>
''' Shared routines that classify numeric data into ascending class bounds, assign colour ranges,
''' and draw thematic maps and their legends onto a GDI+ Graphics surface, for ratio choropleths,
''' nominal choropleths, proportional circles and layer outlines. CarteChoroRapport takes class
''' bounds Born(0..Nclasses) of the kind InitialiserDiscrétisation fills, colour arrays from
''' InitialiserGammeCouleurs and the per-class table from StatistiquesParClasse, paints the
''' polygons, then calls LegendeRapport and HistogrammeInitialiser. Data, colour and statistics
''' arrays are read from index 1, while Born starts at index 0. The public LegendeLastY passes the
''' lowest y reached by one legend element to the next, so a choropleth legend must be drawn before
''' the circle legend or histogram that reads it. Colours given as packed integers are split by
''' Decimal_RGB.
''' </summary>
Module SubPartagees
    ''' <summary>
    ''' Y position where the latest legend element ended; LegendeModalites and LegendeRapport set
    ''' it, LegendeCerclesCombin starts its title 20 px below it, and HistogrammeTracer moves it
    ''' down by 130 px in total.
    ''' </summary>
    Public LegendeLastY As Integer

    ''' <summary>
    ''' Draws the nominal-variable legend: a bold title, then one swatch per category from
    ''' Modalites(1..nModalites) with its count in brackets, plus an outlined no-data box labelled
    ''' in the chosen language when ValeurManquante is True. ModalitesCouleurs holds packed colours
    ''' that Decimal_RGB decodes.
    ''' </summary>
    Public Sub LegendeModalites(ByRef affichageCarte As Graphics, ByVal NomVarNominal As String, ByVal ValeurManquante As Boolean, ByVal nModalites As Long, ByVal Modalites() As String, ByVal ModalitesEffectifs() As Double, ByVal ModalitesCouleurs() As Double, ByVal Langue As String)
        'Tracer la légende pour une carte choroplèthe de variable nominale

        Dim Contours As New Pen(Color.Black, 0.5)
        Dim Remplissage As New SolidBrush(Color.White)
        Dim PoliceVar As New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.Pixel)
        Dim PoliceModal As New Font("Arial", 8, FontStyle.Regular, GraphicsUnit.Pixel)
        Dim BrushLettre As New SolidBrush(Color.Black)
        Dim R As Integer, G As Integer, B As Integer, txtAbsenceInfo As String
        Dim ColorVal As Long, xLegende As Double, yLegende As Double
        Dim LegendeWidth As Integer = 665, PosXLegende As Integer, PosYLegende As Integer
        Dim RectangleXRemplir As Integer = 650

        'Dimensions des symboles de légende
        Dim rectWidth As Double = LegendeWidth / 100 * 4
        ' Swatch size is 665/100*4 = 26.6 px wide and 26.6/5*2 = 10.64 px high; positions built
        ' from them are rounded when stored in the Integer variables.
        Dim rectHeight As Double = rectWidth / 5 * 2

        'Premier rectangle (Y) à échelle locale
        xLegende = 680 + 4
        ' Fixed legend column origin at x = 684, y = 15.
        yLegende = 10 + 5
        PosXLegende = xLegende
        PosYLegende = yLegende
        'Titre variable
        affichageCarte.DrawString(NomVarNominal, PoliceVar, BrushLettre, PosXLegende, PosYLegende)
        ' Moves below the title: 15 + 10.64*1.2 + 1 ≈ 28.8, stored as 29.
        PosYLegende = PosYLegende + rectHeight * 1.2 + 1
        'Premier rectangle (Y)
        PosXLegende = xLegende + rectWidth * 1.2
        ' TexteRectY is the running cursor: each row puts its swatch half a swatch height below it
        ' and then advances it, so rows are 0.5 + 0.8 = 1.3 swatch heights (about 14 px) apart.
        Dim TexteRectY As Integer = PosYLegende
        For i As Long = 1 To nModalites
            PosXLegende = xLegende
            PosYLegende = TexteRectY + rectHeight * 0.5
            ' Colour, name and count of a category share the same index, starting at 1.
            ColorVal = ModalitesCouleurs(i)
            R = 0 : G = 0 : B = 0
            SubPartagees.Decimal_RGB(ColorVal, R, G, B)
            Remplissage.Color = Color.FromArgb(R, G, B)
            affichageCarte.FillRectangle(Remplissage, New Rectangle(PosXLegende, PosYLegende, rectWidth, rectHeight))
            affichageCarte.DrawRectangle(Contours, New Rectangle(PosXLegende, PosYLegende, rectWidth, rectHeight))
            TexteRectY = PosYLegende + rectHeight * 0.8
            ' Text goes at the new cursor minus one swatch height plus 4 px, which places its top
            ' about 2 px below the swatch top.
            PosYLegende = TexteRectY - rectHeight * 1 + 4
            PosXLegende = xLegende + rectWidth * 1.2
            ' Str puts a leading space before a non-negative number and Mid(...,2) removes it, so
            ' a count of 12 shows as "Name   [12]".
            affichageCarte.DrawString(Modalites(i) + "   [" + Mid(Str(ModalitesEffectifs(i)), 2) + "]", PoliceModal, BrushLettre, PosXLegende, PosYLegende)
        Next i

        'valeur manquante
        If ValeurManquante = True Then
            PosXLegende = xLegende
            PosYLegende = TexteRectY + rectHeight * 0.5
            affichageCarte.DrawRectangle(Contours, New Rectangle(PosXLegende, PosYLegende, rectWidth, rectHeight))
            TexteRectY = PosYLegende + (rectHeight * 1.2)
            PosYLegende = TexteRectY - rectHeight * 0.8
            PosXLegende = xLegende + rectWidth * 1.2
            txtAbsenceInfo = AbsenceInfo(Langue)
            affichageCarte.DrawString(txtAbsenceInfo, PoliceModal, BrushLettre, PosXLegende, PosYLegende)
        End If
        ' Records the last text y so the next legend element is stacked below this one.
        LegendeLastY = PosYLegende
        Contours.Dispose() : Remplissage.Dispose() : PoliceVar.Dispose() : PoliceModal.Dispose() : BrushLettre.Dispose()
    End Sub

    ''' <summary>
    ''' Splits a packed colour whose lowest byte is red, the next green and the third blue: integer
    ''' division shifts each byte down and And 255 keeps it. For example 16777215 gives 255, 255,
    ''' 255 (white) and 255 gives pure red; bits above the third byte are ignored.
    ''' </summary>
    Public Sub Decimal_RGB(ByVal ColorVal As Long, ByRef RGB_R As Integer, ByRef RGB_G As Integer, ByRef RGB_B As Integer)
        'Cette sub Decimal_RGB transforme une valeur de couleur en décimal (ex: 13016231) en une valeur
        'de couleur en RGB (ex: R=247, G=144, B=39)
        RGB_R = (ColorVal \ 1) And 255
        RGB_G = (ColorVal \ 256) And 255
        RGB_B = (ColorVal \ 65536) And 255
    End Sub

    ''' <summary>
    ''' Draws the proportional-circle legend: a title, then up to six reference circles for the
    ''' values chosen by DiscretJenksCercles, largest first, each with its data value right-aligned
    ''' at x+110 and its name at x+120. Radii use the same square-root scaling as
    ''' CalculerRayonCercles, so a legend circle matches a map circle of the same value. ValCercles
    ''' and NomCercles are read as 1-based arrays in ascending order of value.
    ''' </summary>
    Public Sub LegendeCerclesCombin(ByRef affichageCarte As Graphics, ByVal NomVarCercle As String, ByVal nLignes_Q_ As Long, ByVal RayonsCercles() As Integer, ByVal ValCercles() As Double, ByVal NomCercles() As String, ByVal CouleurDisque As Long, ByVal CouleurCirconf As Long, ByVal PixelsMaximum As Double, ByVal VmaxCercle As Double, ByVal YaPositifNegatif As Boolean, ByVal TypeCombin As String)
        'Tracer la légende pour une carte avec des symboles cercles annotés ou ratios

        LegendeLastY = LegendeLastY - 20

        ' Outline and fill colours come from the packed CouleurCirconf and CouleurDisque; the
        ' TYPEB and positive/negative branches below overwrite them.
        Dim Contours As New Pen(Color.Black, 0.2)
        Dim Remplissage As New SolidBrush(Color.LightGray)
        Dim PoliceVar As New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.Pixel)
        Dim PoliceModal As New Font("Arial", 8, FontStyle.Regular, GraphicsUnit.Pixel)

        Dim R As Integer = 0, G As Integer = 0, B As Integer = 0
        SubPartagees.Decimal_RGB(CouleurCirconf, R, G, B)
        Contours.Color = Color.FromArgb(R, G, B)
        R = 0 : G = 0 : B = 0
        SubPartagees.Decimal_RGB(CouleurDisque, R, G, B)
        Remplissage.Color = Color.FromArgb(R, G, B)
        Dim BrushLettre As New SolidBrush(Color.Black)

        ' Indices 0..5 receive the bounds; slots that are not used for short series stay 0 and
        ' zeros are skipped when drawing.
        Dim ValCercles_c(5) As Double
        SubPartagees.DiscretJenksCercles(ValCercles, nLignes_Q_, 5, ValCercles_c) 'déterminer les valeurs arrondies pour les 5 cercles de légende

        'Premier cercle à échelle locale
        Dim xLegende As Double, yLegende As Double, PosXLegende As Integer, PosYLegende As Integer
        Dim LegendeWidth As Integer = 665, ValeurTexte As String
        Dim RectangleXRemplir As Integer = 650
        xLegende = 680 + 4
        ' The title sits 20 px below the previous legend end (minus 20, then plus 40).
        yLegende = LegendeLastY + 40
        'Titre variable
        PosXLegende = xLegende : PosYLegende = yLegende
        affichageCarte.DrawString(NomVarCercle, PoliceVar, BrushLettre, PosXLegende, PosYLegende)
        Dim xCercle As Point
        Dim rayon_c As Double, diametre As Integer, rayon As Integer
        xCercle.X = xLegende + 35
        ' The cursor moves PixelsMaximum below the title before the first circle is placed.
        yLegende = yLegende + CInt(PixelsMaximum)

        Dim maxCercle As Double
        If (VmaxCercle = 0) Then
            ' With ValCercles in ascending order, the largest absolute value is at one of its two
            ' ends; an imposed VmaxCercle is used instead so the legend keeps the map's scale.
            maxCercle = Math.Sqrt(Math.Max(Math.Abs(ValCercles(1)), Math.Abs(ValCercles(nLignes_Q_))))
        Else
            maxCercle = Math.Sqrt(Math.Abs(VmaxCercle))
        End If
        If (maxCercle = 0) Then
            ' A zero maximum would divide by zero in the radius formula; with 1, radii become
            ' sqrt(|v|)*PixelsMaximum.
            maxCercle = 1
        End If

        ' Index 5 holds the largest bound, so circles go from largest to smallest and the smaller
        ' ones are drawn on top.
        For i As Long = 5 To 0 Step -1 'de la plus grande à la plus petite valeur pour tracer les cercles
            If (i < 5) Then 'ajustement de position pour cercles de légende distincts
                ' Equal neighbouring bounds, which repeated or few values can produce, would draw
                ' the same circle twice, so only the upper one is kept.
                If (ValCercles_c(i) = ValCercles_c(i + 1)) Then Continue For
            End If

            ' Zero marks an unused slot from JenksNo or the all-zero result after an error, and a
            ' zero circle would have no size.
            If (ValCercles_c(i) = 0) Then Continue For

            ValeurTexte = ""
            Dim ValeurLegende As String = ""
            ' Finds the first data row equal to the bound to get its exact text and name; Jenks
            ' bounds are copied from data values, so an exact match is expected. Without a match
            ' both texts stay empty.
            For n As Long = 1 To nLignes_Q_ 'pour avoir la bonne valeur et le bon nom pour la légende
                If (ValCercles_c(i) = ValCercles(n)) Then
                    ValeurTexte = ValCercles(n)
                    ValeurLegende = NomCercles(n)
                    Exit For
                End If
            Next n

            'positionnement du curseur yLegende
            rayon_c = Math.Sqrt(Math.Abs(ValCercles_c(i)))
            ' Area is proportional to the value: radius = sqrt(|v|)/sqrt(max)*PixelsMaximum, so
            ' with max 100 and PixelsMaximum 30 a value of 25 gives 5/10*30 = 15 px.
            rayon_c = rayon_c / maxCercle
            rayon_c = rayon_c * PixelsMaximum
            rayon = rayon_c
            ' The centre moves down by the radius and, after the label, by another half radius, so
            ' circles overlap: with radii 30 then 15 and PixelsMaximum 30, the centres are 60 and
            ' 90 px below the title.
            yLegende = yLegende + rayon_c
            xCercle.Y = yLegende
            diametre = rayon * 2
            ' Same-sign data: TYPEA uses the given disc and outline colours; TYPEB uses a
            ' light-gray disc with a 1 px outline in the outline colour.
            If (YaPositifNegatif = False) Then
                If (TypeCombin = "TYPEA") Then
                    affichageCarte.FillEllipse(Remplissage, xCercle.X - rayon, xCercle.Y - rayon, diametre, diametre)
                    affichageCarte.DrawEllipse(Contours, xCercle.X - rayon, xCercle.Y - rayon, diametre, diametre)
                End If
                If (TypeCombin = "TYPEB") Then
                    Remplissage.Color = Color.LightGray
                    affichageCarte.FillEllipse(Remplissage, xCercle.X - rayon, xCercle.Y - rayon, diametre, diametre)
                    Contours.Width = 1
                    affichageCarte.DrawEllipse(Contours, xCercle.X - rayon, xCercle.Y - rayon, diametre, diametre)
                End If
            End If
            ' Mixed signs with TYPEA: the fill encodes the sign, red for zero or positive and blue
            ' for negative, read from the matched value text.
            If (YaPositifNegatif = True And TypeCombin = "TYPEA") Then
                If (Val(ValeurTexte) >= 0) Then
                    Remplissage.Color = Color.Red
                    affichageCarte.FillEllipse(Remplissage, xCercle.X - rayon, xCercle.Y - rayon, diametre, diametre)
                Else
                    Remplissage.Color = Color.Blue
                    affichageCarte.FillEllipse(Remplissage, xCercle.X - rayon, xCercle.Y - rayon, diametre, diametre)
                End If
                affichageCarte.DrawEllipse(Contours, xCercle.X - rayon, xCercle.Y - rayon, diametre, diametre)
            End If
            ' Mixed signs with TYPEB: the disc stays light gray and the 1 px outline colour
            ' encodes the sign; each branch sets Contours.Color before drawing, so the change
            ' carried into later iterations does no harm.
            If (YaPositifNegatif = True And TypeCombin = "TYPEB") Then
                Remplissage.Color = Color.LightGray
                affichageCarte.FillEllipse(Remplissage, xCercle.X - rayon, xCercle.Y - rayon, diametre, diametre)
                Contours.Width = 1
                If (Val(ValeurTexte)) >= 0 Then
                    Contours.Color = Color.Red
                    affichageCarte.DrawEllipse(Contours, xCercle.X - rayon, xCercle.Y - rayon, diametre, diametre)
                Else
                    Contours.Color = Color.Blue
                    affichageCarte.DrawEllipse(Contours, xCercle.X - rayon, xCercle.Y - rayon, diametre, diametre)
                End If
            End If

            PosYLegende = yLegende
            PosXLegende = xLegende + 110
            ' Measuring the text lets its right edge end at x+110, right-aligning the numbers in
            ' one column; the name column starts 10 px further right.
            Dim txt_TailleCorrecte As SizeF = affichageCarte.MeasureString(ValeurTexte, PoliceModal)
            PosXLegende = PosXLegende - txt_TailleCorrecte.Width
            ' Lifting by 4 px brings the middle of the 8 px text roughly level with the circle
            ' centre.
            affichageCarte.DrawString(ValeurTexte, PoliceModal, BrushLettre, PosXLegende, PosYLegende - 4)
            PosXLegende = xLegende + 120
            affichageCarte.DrawString(ValeurLegende, PoliceModal, BrushLettre, PosXLegende, PosYLegende - 4)
            yLegende = yLegende + rayon_c / 2
        Next i
        Contours.Dispose() : Remplissage.Dispose() : PoliceVar.Dispose() : PoliceModal.Dispose() : BrushLettre.Dispose()
    End Sub

    ''' <summary>
    ''' Chooses five reference values for the circle legend by Jenks natural breaks on a sorted copy
    ''' of the data and returns them ascending in Born(0..5), which must have at least six slots.
    ''' Series of fewer than five values go to JenksNo instead. Any exception leaves Born(0..5) all
    ''' zero, which LegendeCerclesCombin skips, so no circle is drawn.
    ''' </summary>
    Public Sub DiscretJenksCercles(ByVal ValCercles() As Double, ByVal NlignesStat As Long, ByVal Nclasses As Integer, ByRef Born() As Double)
        'Cette procedure sert à discrétiser un vecteur sur une maille Jenks à NClasses classes
        Dim Vecteur(), InputCrit(,), Critère(,), VecteurCopie() As Double
        Dim i As Long, Ligne1 As Long, PivotCrit As Long, _
            j As Long, Colonne As Long, k As Long, Classe As Long, ColTemp As Long, _
            PivotTemp As Long
        Dim Rang As Integer
        Dim Limite As Long
        Try
            ' Rows count leading values (1..NlignesStat), columns count classes (1..5).
            ReDim InputCrit(NlignesStat, 5)
            ReDim Critère(NlignesStat, 5)
            ReDim Vecteur(NlignesStat)
            ReDim VecteurCopie(NlignesStat)
            For i = 1 To NlignesStat
                VecteurCopie(i) = ValCercles(i)
            Next i

            ' Sorts the 1-based copy ascending from index 1 over NlignesStat elements, leaving
            ' index 0 out.
            Array.Sort(VecteurCopie, 1, CInt(NlignesStat))

            If (NlignesStat < 5) Then
                SubPartagees.JenksNo(NlignesStat, VecteurCopie, Born)
                Exit Sub
            End If

            ' Descending order for the dynamic programme, so class 1 takes the largest values.
            Array.Reverse(VecteurCopie, 1, NlignesStat)

            For i = 1 To NlignesStat
                ' Every observation gets weight 1, so the weighted sums below reduce to plain
                ' sums.
                Vecteur(i) = 1
            Next i

            For j = 1 To Nclasses
                Critère(1, j) = 1
                InputCrit(1, j) = 0
                For i = 2 To NlignesStat
                    InputCrit(i, j) = 1.0E+99
                Next i
            Next j
            ' Same dynamic programme as DiscretJenks, with five columns; the comments there trace
            ' it.
            For Limite = 2 To NlignesStat
                Dim Effectif As Double, Somme As Double, SummedS As Double
                Dim CriteriaCalc As Double
                Dim Val As Double
                Dim IC As Long
                Effectif = 0
                Somme = 0
                SummedS = 0
                For i = 1 To Limite
                    Ligne1 = Limite - i + 1
                    Val = VecteurCopie(Ligne1)
                    SummedS = SummedS + Val * Val * Vecteur(Ligne1)
                    Somme = Somme + Val * Vecteur(Ligne1)
                    Effectif = Effectif + Vecteur(Ligne1)
                    PivotCrit = i
                    CriteriaCalc = SummedS - (Somme * Somme) / Effectif
                    IC = Ligne1 - 1
                    If (IC <> 0) Then
                        For Classe = 1 To Nclasses
                            If (Classe <> 1) Then
                                If (InputCrit(Limite, Classe) < CriteriaCalc + InputCrit(IC, Classe - 1)) Then Continue For
                                Critère(Limite, Classe) = Ligne1
                                InputCrit(Limite, Classe) = CriteriaCalc + InputCrit(IC, Classe - 1)
                            End If
                            If ((Classe - 1) = 0) Then InputCrit(IC, Classe - 1) = 0
                        Next Classe
                    End If
                Next i
                Critère(Limite, 1) = 1
                InputCrit(Limite, 1) = CriteriaCalc
            Next Limite
            ' Backtracking from the last row recovers each class start, and the bounds are then
            ' reversed into ascending order.
            Colonne = Nclasses
            ColTemp = NlignesStat + 1
            For Rang = 1 To Colonne
                k = Nclasses - Rang + 1
                PivotTemp = ColTemp - 1
                If (PivotTemp <= 0) Then Exit Sub
                ColTemp = Critère(PivotTemp, k)
                Born(k - 1) = VecteurCopie(ColTemp - 1)
            Next Rang
            Born(Nclasses) = VecteurCopie(NlignesStat)
            Born(0) = VecteurCopie(1)
            Array.Reverse(Born, 0, Nclasses + 1)
        Catch
            ' On failure all six slots are zeroed.
            For i = 0 To 5
                Born(i) = 0
            Next i
        End Try

    End Sub

    ''' <summary>
    ''' Handles one to four values, already sorted ascending, by using the values themselves as
    ''' bounds in the top slots and 0 below: values 3, 7, 9 give Born(3..5) = 3, 7, 9 and Born(1),
    ''' Born(2) = 0. Born(0) is not written, and any other count leaves Born unchanged.
    ''' </summary>
    Public Sub JenksNo(ByVal NlignesStat As Long, ByVal VecteurCopie() As Double, ByRef Born() As Double)
        'Discrétiser une série de moins de 5 valeurs
        'Le nombre de classes en sortie est égal au nombre de valeurs dans la série par construction

        Select Case (NlignesStat)
            Case 4
                Born(5) = VecteurCopie(4)
                Born(4) = VecteurCopie(3)
                Born(3) = VecteurCopie(2)
                Born(2) = VecteurCopie(1)
                Born(1) = 0
            Case 3
                Born(5) = VecteurCopie(3)
                Born(4) = VecteurCopie(2)
                Born(3) = VecteurCopie(1)
                Born(2) = 0
                Born(1) = 0
            Case 2
                Born(5) = VecteurCopie(2)
                Born(4) = VecteurCopie(1)
                Born(3) = 0
                Born(2) = 0
                Born(1) = 0
            Case 1
                Born(5) = VecteurCopie(1)
                Born(4) = 0
                Born(3) = 0
                Born(2) = 0
                Born(1) = 0
        End Select
    End Sub

    ''' <summary>
    ''' Draws a fixed credit line followed by the current local date and time in 10 px slate-gray
    ''' italic Tahoma at (10, 735), near the bottom left of the image.
    ''' </summary>
    Public Sub FaitAvecCoucouCarto(ByVal AffichageCarte As Graphics)
        '"Fait avec CoucouCarto" et date, affiché sur toutes les cartes générées
        Dim PoliceTexte As New Font("Tahoma", 10, FontStyle.Italic, GraphicsUnit.Pixel)
        Dim Crayon As New SolidBrush(Color.SlateGray)
        Dim strTxt As String = "Fait avec CoucouCarto http://www.atlas.example -  " & DateTime.Now
        AffichageCarte.DrawString(strTxt, PoliceTexte, Crayon, 10, 735)
    End Sub

    ''' <summary>
    ''' Computes circle radii for a proportional-symbol map, all arrays 1-based. Outputs follow
    ''' ascending order of value: RayonsCercles(i) is the radius of the i-th smallest value, and
    ''' ValCercles, IdenCercles and NomCercles hold that value with its identifier and name.
    ''' YaPositifNegatif becomes True only when negative and non-negative values both occur; it is
    ''' never set to False here, so the caller starts it as False.
    ''' </summary>
    Public Sub CalculerRayonCercles(ByVal nLignes_Q_ As Long, ByVal Data_Q_() As Double, ByVal Data_Iden_Q_() As String, ByVal Data_Nom_Q_() As String, ByVal PixelsMaximum As Double, ByVal VmaxCercle As Double, ByRef RayonsCercles() As Integer, ByRef IdenCercles() As String, ByRef NomCercles() As String, ByRef ValCercles() As Double, ByRef YaPositifNegatif As Boolean)
        'calculer les rayons des cercles pour une carte avec des symboles cercles
        'aussi remplir des vecteurs de ValCercles, IdenCercles et NomCercles qui sont triés par ordre croissant
        Dim Rayon_c1 As Double
        Dim YaPositif As Boolean = False, YaNegatif As Boolean = False

        Dim Data_Q_copie() As Double, VecteurTemp() As Double, Data_Q_Positifs() As Double

        ' Three working copies: one to sort, one to map sorted values back to their rows, one of
        ' absolute values to find the largest magnitude.
        ReDim Data_Q_copie(nLignes_Q_), VecteurTemp(nLignes_Q_), Data_Q_Positifs(nLignes_Q_)
        For i As Long = 1 To nLignes_Q_
            Data_Q_copie(i) = Data_Q_(i)
            VecteurTemp(i) = Data_Q_(i)
            Data_Q_Positifs(i) = Math.Abs(Data_Q_(i))
        Next i

        Array.Sort(Data_Q_copie, 1, CInt(nLignes_Q_))
        Array.Sort(Data_Q_Positifs, 1, CInt(nLignes_Q_))
        Dim VmaxInterne As Double
        If (VmaxCercle = 0) Then
            ' The largest magnitude is the last entry of the sorted absolute copy, so negative
            ' values scale by their size too.
            VmaxInterne = Data_Q_Positifs(nLignes_Q_)
        Else
            VmaxInterne = VmaxCercle
        End If

        Dim maxCercles As Double
        maxCercles = Math.Sqrt(Math.Abs(VmaxInterne))
        ' All-zero data would give a zero maximum and a division by zero; 1 is used instead.
        If (maxCercles = 0) Then
            maxCercles = 1
        End If

        Dim ValDataQ As Double
        For i As Long = 1 To nLignes_Q_
            ValDataQ = Data_Q_copie(i)
            ' Zero counts as positive for the sign test.
            If (ValDataQ >= 0) Then
                YaPositif = True
            Else
                YaNegatif = True
            End If
            ' Square-root scaling makes areas proportional to values: with maximum 400 and
            ' PixelsMaximum 40, a value of 100 gets 10/20*40 = 20 px, rounded when stored as
            ' Integer.
            Rayon_c1 = Math.Sqrt(Math.Abs(Data_Q_copie(i)))
            Rayon_c1 = Rayon_c1 / maxCercles
            Rayon_c1 = Rayon_c1 * PixelsMaximum
            RayonsCercles(i) = Rayon_c1
        Next i

        ' Maps each sorted value back to an original row for its identifier and name; the matched
        ' temporary entry is set to -1E+99 so equal values pick distinct rows in order. The scan
        ' is quadratic in the row count.
        For i As Long = 1 To nLignes_Q_
            For j As Long = 1 To nLignes_Q_
                If (Data_Q_copie(i) = VecteurTemp(j)) Then
                    ValCercles(i) = Data_Q_copie(i)
                    IdenCercles(i) = Data_Iden_Q_(j)
                    NomCercles(i) = Data_Nom_Q_(j)
                    VecteurTemp(j) = -1.0E+99
                    Exit For
                End If
            Next j
        Next i

        If YaPositif And YaNegatif Then YaPositifNegatif = True
    End Sub

    ''' <summary>
    ''' Draws the ratio or density choropleth legend: a title prefixed by the classification code in
    ''' brackets, the top bound, then for each class from highest to lowest a swatch followed by its
    ''' lower bound, so each bound label sits between the two swatches it separates. A small line
    ''' with count, mean and standard deviation from Statistiques(i, 1..3) goes beside each swatch,
    ''' and a no-data entry is added when ValeurManquante is True.
    ''' </summary>
    Public Sub LegendeRapport(ByRef affichageCarte As Graphics, ByVal NomVarRapport As String, ByVal Discretisation As String, ByVal Born() As Double, ByVal Nclasses As Integer, ByVal Couleur_R() As Integer, ByVal Couleur_G() As Integer, ByVal Couleur_B() As Integer, ByVal ValeurManquante As Boolean, ByVal Langue As String, ByVal Statistiques(,) As Double)
        'Tracer la légende pour une carte choroplèthe de rapport ou de densité

        Dim Contours As New Pen(Color.Black, 0.5)
        Dim Remplissage As New SolidBrush(Color.White)
        Dim PoliceVar As New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.Pixel)
        Dim PoliceRapport As New Font("Arial", 10, FontStyle.Regular, GraphicsUnit.Pixel)
        Dim PoliceSmall As New Font("Arial", 7, FontStyle.Regular, GraphicsUnit.Pixel)
        Dim BrushLettre As New SolidBrush(Color.Black)

        Dim LegendeWidth As Integer = 665, debutLegendeX As Integer, debutLegendeY As Integer, valRapport As Double
        Dim RectangleXRemplir As Integer = 650, txtAbsenceInfo As String, txtStat As String, txtEffectifs As String, txtMoyenne As String, txtET As String

        'Dimensions des symboles de légende
        Dim rectWidth As Double = LegendeWidth / 100 * 4
        ' Swatches are taller than in the nominal legend: 26.6 * 2/3 ≈ 17.7 px.
        Dim rectHeight As Double = rectWidth / 3 * 2

        'Premier rectangle (Y) à échelle locale
        Dim xLegende As Double = 680 + 4, yLegende As Double = 10 + 5
        debutLegendeX = xLegende
        debutLegendeY = yLegende
        'Titre variable
        affichageCarte.DrawString("[" & Discretisation & "] " & NomVarRapport, PoliceVar, BrushLettre, debutLegendeX, debutLegendeY)
        debutLegendeY = debutLegendeY + rectHeight * 1.2 + 1
        'Prendre valeur maximale
        debutLegendeX = xLegende + rectWidth * 1.2
        ' Born is ascending, so Born(Nclasses) is the maximum and is printed first, at the top.
        valRapport = Born(Nclasses)
        affichageCarte.DrawString(ValeurFormat(valRapport), PoliceRapport, BrushLettre, debutLegendeX, debutLegendeY)
        Dim PositionTexteY As Integer = debutLegendeY
        'Premier rectangle (Y)
        For i As Long = Nclasses To 1 Step -1
            debutLegendeX = xLegende
            debutLegendeY = PositionTexteY + rectHeight * 0.5
            ' CByte raises an error for a component outside 0..255.
            Remplissage.Color = Color.FromArgb(CByte(Couleur_R(i)), CByte(Couleur_G(i)), CByte(Couleur_B(i)))
            affichageCarte.FillRectangle(Remplissage, New Rectangle(debutLegendeX, debutLegendeY, rectWidth, rectHeight))
            affichageCarte.DrawRectangle(Contours, New Rectangle(debutLegendeX, debutLegendeY, rectWidth, rectHeight))
            ' Rows advance 0.5 + 1.2 = 1.7 swatch heights, and the lower-bound label starts at the
            ' swatch's bottom edge (top + 1.2 − 0.2 heights).
            PositionTexteY = debutLegendeY + rectHeight * 1.2
            debutLegendeY = PositionTexteY - (rectHeight * 0.2)
            debutLegendeX = xLegende + rectWidth * 1.2
            valRapport = Born(i - 1)
            affichageCarte.DrawString(ValeurFormat(valRapport), PoliceRapport, BrushLettre, debutLegendeX, debutLegendeY)
            ' -1E+99 is the empty-class marker from StatistiquesParClasse; such classes show dots
            ' instead of numbers.
            If (Statistiques(i, 2) = -1.0E+99) Then
                txtEffectifs = " ."
                txtMoyenne = " ."
                txtET = " ."
            Else
                txtEffectifs = Str(Statistiques(i, 1))
                txtMoyenne = Str(Math.Round(Statistiques(i, 2), 2))
                txtET = Str(Math.Round(Statistiques(i, 3), 2))
            End If
            txtStat = "N=" & txtEffectifs & "   M=" & txtMoyenne & "   SD=" & txtET
            ' The statistics line is moved 12 px up and 10 px right of the bound label, which puts
            ' it inside the swatch's row.
            debutLegendeY = debutLegendeY - 12
            debutLegendeX = debutLegendeX + 10
            affichageCarte.DrawString(txtStat, PoliceSmall, BrushLettre, debutLegendeX, debutLegendeY)
        Next i

        'valeur manquante
        If ValeurManquante = True Then
            debutLegendeX = xLegende
            debutLegendeY = PositionTexteY + rectHeight * 0.5
            affichageCarte.DrawRectangle(Contours, New Rectangle(debutLegendeX, debutLegendeY, rectWidth, rectHeight))
            PositionTexteY = debutLegendeY + rectHeight * 1.2
            debutLegendeY = PositionTexteY - rectHeight * 0.8
            debutLegendeX = xLegende + rectWidth * 1.2
            txtAbsenceInfo = AbsenceInfo(Langue)
            affichageCarte.DrawString(txtAbsenceInfo, PoliceRapport, BrushLettre, debutLegendeX, debutLegendeY)
        End If
        ' Stores the last y so the histogram drawn after this legend starts below it.
        LegendeLastY = debutLegendeY
        Contours.Dispose() : Remplissage.Dispose() : PoliceVar.Dispose() : PoliceRapport.Dispose() : PoliceSmall.Dispose() : BrushLettre.Dispose()
    End Sub

    ''' <summary>
    ''' Rounds to two decimals; below 1 in magnitude the format keeps one integer digit, so 0.456
    ''' prints as "0.46" instead of ".46", and larger values give for example "1234.57" for
    ''' 1234.5678. The decimal separator follows the current culture.
    ''' </summary>
    Public Function ValeurFormat(ByVal ValeurInitiale As Double) As String
        'Formater une valeur pour s'assurer que la longueur et le nombre de chiffres après la virgule est toujours raisonnable

        If (Math.Abs(ValeurInitiale) < 1) Then
            ValeurFormat = Format(Math.Round(ValeurInitiale, 2), "0.#0")
        Else
            ValeurFormat = Format(Math.Round(ValeurInitiale, 2), "#.#0")
        End If
    End Function

    ''' <summary>
    ''' Outlines, without filling, every polygon of the surface layer named NomCalqueHabillage in
    ''' the packed colour CouleurHabillage, with a 1.5 px pen when TracerContours is True and 1 px
    ''' otherwise. An empty name, or one matching no surface layer, draws nothing.
    ''' </summary>
    Public Sub DessinerHabillage(ByVal Fond As Obj_FondCarte, ByVal AffichageCarte As Graphics, ByVal NomCalqueHabillage As String, ByVal CouleurHabillage As Long, ByRef TracerContours As Boolean)
        'Dessine habillage pour une carte avec calque de type surfacique
        If (NomCalqueHabillage = "") Then Exit Sub

        Dim BrushContours As New Pen(Color.Black, 1), R As Integer, G As Integer, B As Integer
        If (TracerContours = True) Then BrushContours.Width = 1.5
        Dim coordEcran() As Point

        'pour couleur contours Habillage
        R = 0 : G = 0 : B = 0
        Decimal_RGB(CouleurHabillage, R, G, B)
        BrushContours.Color = Color.FromArgb(R, G, B)

        For Each Calque In Fond.Calques
            If Calque.TypeCalque = "surfacique" And Calque.NomCalque = NomCalqueHabillage Then
                For Each Element In Calque.ElementsCalques
                    coordEcran = Element.coordEcran
                    AffichageCarte.DrawPolygon(BrushContours, coordEcran)
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same outline drawing as DessinerHabillage but always with a 1 px pen.
    ''' </summary>
    Public Sub DessinerHabillageCercles(ByVal Fond As Obj_FondCarte, ByVal AffichageCarte As Graphics, ByVal NomCalqueHabillage As String, ByVal CouleurHabillage As Long)
        'Dessine habillage pour une carte avec calque de type surfacique

        If (NomCalqueHabillage = "") Then Exit Sub

        Dim BrushContours As New Pen(Color.Black, 1), R As Integer, G As Integer, B As Integer
        Dim coordEcran() As Point

        'pour couleur contours
        R = 0 : G = 0 : B = 0
        Decimal_RGB(CouleurHabillage, R, G, B)
        BrushContours.Color = Color.FromArgb(R, G, B)

        For Each Calque In Fond.Calques
            If Calque.TypeCalque = "surfacique" And Calque.NomCalque = NomCalqueHabillage Then
                For Each Element In Calque.ElementsCalques
                    coordEcran = Element.coordEcran
                    AffichageCarte.DrawPolygon(BrushContours, coordEcran)
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' When inversion is requested, reverses classes 1..Nclasses in the three colour arrays, so
    ''' light, mid, dark becomes dark, mid, light; slot 0 stays in place. BLEUROUGE is left out
    ''' because GammesBleuRouge receives the inversion flag itself.
    ''' </summary>
    Public Sub InverserGammeCouleurs(ByVal Couleurs As String, ByVal InversionGammeCouleurs As Boolean, ByVal Nclasses As Integer, ByRef Couleur_R() As Integer, ByRef Couleur_G() As Integer, ByRef Couleur_B() As Integer)

        'Inverser les classes de couleurs seulement si l'utilisateur l'a choisi et si la gamme n'est pas BLEUROUGE
        If (InversionGammeCouleurs = True And Couleurs <> "BLEUROUGE") Then
            ' ReDim Preserve sizes each array to exactly Nclasses + 1 elements and keeps its
            ' values, so the reversed range fits.
            ReDim Preserve Couleur_R(Nclasses)
            ReDim Preserve Couleur_G(Nclasses)
            ReDim Preserve Couleur_B(Nclasses)
            Array.Reverse(Couleur_R, 1, Nclasses)
            Array.Reverse(Couleur_G, 1, Nclasses)
            Array.Reverse(Couleur_B, 1, Nclasses)
        End If
    End Sub

    ''' <summary>
    ''' Builds colour arrays for classes 1..Nclasses from a named colour range, switching to
    ''' BLEUROUGE whenever a class bound lies below ValeurDivergence and giving that range the
    ''' number of such classes. Born is ByRef because CompterClassesNegatives may move a bound onto
    ''' ValeurDivergence.
    ''' </summary>
    Public Sub InitialiserGammeCouleurs(ByVal Couleurs As String, ByVal Nclasses As Integer, ByRef Born() As Double, ByVal ValeurDivergence As Double, ByRef Couleur_R() As Integer, ByRef Couleur_G() As Integer, ByRef Couleur_B() As Integer, ByVal InversionGammeCouleurs As Boolean)
        'Déterminer le nombre de classes avec des valeurs négatives
        Dim NclassesNegativesInterne As Integer = 0, ToutesClassesNegatives As Boolean = False
        SubPartagees.CompterClassesNegatives(Nclasses, Born, ValeurDivergence, NclassesNegativesInterne, ToutesClassesNegatives)

        'si yaclasses negatives, enclancher gamme bleu rouge
        If (NclassesNegativesInterne > 0 And Couleurs <> "BLEUROUGE") Then
            ' Couleurs is ByVal, so the switch stays local but still reaches InverserGammeCouleurs
            ' below, which then skips inversion.
            Couleurs = "BLEUROUGE"
        End If
        ' Fresh zero-filled arrays: an unrecognised range name leaves every component at 0.
        ReDim Couleur_R(Nclasses), Couleur_G(Nclasses), Couleur_B(Nclasses)

        'déterminer gamme de couleurs
        Select Case Couleurs
            Case "ROUGE"
                GammesCouleurs.GammesRouge(Nclasses, Couleur_R, Couleur_G, Couleur_B)
            Case "VERT"
                GammesCouleurs.GammesVert(Nclasses, Couleur_R, Couleur_G, Couleur_B)
            Case "MARRON"
                GammesCouleurs.GammesMarron(Nclasses, Couleur_R, Couleur_G, Couleur_B)
            Case "VIOLET"
                GammesCouleurs.GammesViolet(Nclasses, Couleur_R, Couleur_G, Couleur_B)
            Case "GRIS"
                GammesCouleurs.GammesGris(Nclasses, Couleur_R, Couleur_G, Couleur_B)
            Case "ROSE"
                GammesCouleurs.GammesRose(Nclasses, Couleur_R, Couleur_G, Couleur_B)
            Case "BLEU"
                GammesCouleurs.GammesBleu(Nclasses, Couleur_R, Couleur_G, Couleur_B)
            Case "OLIVE"
                GammesCouleurs.GammesOlive(Nclasses, Couleur_R, Couleur_G, Couleur_B)
            Case "BLEUROUGE"
                GammesCouleurs.GammesBleuRouge(Nclasses, Couleur_R, Couleur_G, Couleur_B, NclassesNegativesInterne, InversionGammeCouleurs)
        End Select

        SubPartagees.InverserGammeCouleurs(Couleurs, InversionGammeCouleurs, Nclasses, Couleur_R, Couleur_G, Couleur_B)
    End Sub

    ''' <summary>
    ''' First snaps one bound of the first class that strictly contains ValeurDivergence onto that
    ''' value, then counts the bounds lying below it. NclassesNegatives is incremented from its
    ''' incoming value, so callers pass 0. When every bound, maximum included, is below, the count
    ''' is capped at Nclasses and ToutesClassesNegatives is set.
    ''' </summary>
    Public Sub CompterClassesNegatives(ByVal Nclasses As Integer, ByRef Born() As Double, ByVal ValeurDivergence As Double, ByRef NclassesNegatives As Integer, ByRef ToutesClassesNegatives As Boolean)

        'mettre la valeur divergence comme valeur inférieure à une classe si la discrétisation doit quelque peu changer à leurs alentours
        For i As Long = 0 To Nclasses - 1
            ' Only the first class that strictly contains the divergence value is adjusted, then
            ' the loop ends.
            If (Born(i) < ValeurDivergence And Born(i + 1) > ValeurDivergence) Then
                Dim absCurrent As Double = Math.Abs(ValeurDivergence) - Math.Abs(Born(i))
                Dim absAfter As Double = Math.Abs(Born(i + 1)) - Math.Abs(ValeurDivergence)
                ' Compares magnitude differences: with divergence 0 and a class from -1 to 3, 1 is
                ' smaller than 3, so the lower bound becomes 0; with -5 to 2 the upper bound
                ' becomes 0.
                If (Math.Abs(absCurrent) < Math.Abs(absAfter)) Then
                    Born(i) = ValeurDivergence
                Else
                    ' Born(Nclasses) is the top bound, so when it is the nearer one the lower
                    ' bound is moved instead and the top is kept.
                    If (i + 1 < Nclasses) Then
                        Born(i + 1) = ValeurDivergence
                    Else
                        Born(i) = ValeurDivergence
                    End If
                End If
                Exit For
            End If
        Next i

        ' Counts bounds, not classes: with bounds -10, 0, 3, 20 and divergence 0 only -10 is
        ' below, giving 1.
        For i As Long = 0 To Nclasses
            If (Born(i) < ValeurDivergence) Then NclassesNegatives = NclassesNegatives + 1
        Next i

        ' All Nclasses + 1 bounds below means every class is on the negative side, so the count is
        ' cut to the number of classes.
        If (NclassesNegatives = Nclasses + 1) Then
            ToutesClassesNegatives = True
            NclassesNegatives = Nclasses
        End If
    End Sub

    ''' <summary>
    ''' Sorts a copy of the 1-based data ascending and fills Born(0..Nclasses) with ascending bounds
    ''' for the method code: Q6 and =Ef by quantiles, St by mean and standard deviation, Jenks by
    ''' natural breaks, =Am by equal intervals, Util from user bounds. Born is reallocated to 11
    ''' zeroed slots, allowing up to 10 classes, so an unknown code returns zeros. Discretisation
    ''' and Nclasses are ByRef because the quantile and user methods can change them.
    ''' </summary>
    Public Sub InitialiserDiscrétisation(ByRef Discretisation As String, ByRef Nclasses As Integer, ByVal nLignes_R_ As Long, ByVal Data_R_() As Double, ByRef Born() As Double, ByVal NclassesUtil As Integer, ByVal BornesUtil() As Double)
        'déterminer la discrétisation
        Dim VecteurCopie() As Double
        ReDim VecteurCopie(nLignes_R_)
        Dim i As Long
        ReDim Born(10)
        For i = 1 To nLignes_R_
            VecteurCopie(i) = Data_R_(i)
        Next i

        Array.Sort(VecteurCopie, 1, CInt(nLignes_R_))

        Select Case (Discretisation)
            Case "Q6"
                SubPartagees.DiscretQuantiles(VecteurCopie, nLignes_R_, Discretisation, Nclasses, Born)
            Case "=Ef"
                SubPartagees.DiscretQuantiles(VecteurCopie, nLignes_R_, Discretisation, Nclasses, Born)
            Case "St"
                SubPartagees.DiscretStandard(VecteurCopie, nLignes_R_, Nclasses, Born)
            Case "Jenks"
                SubPartagees.DiscretJenks(VecteurCopie, nLignes_R_, Nclasses, Born)
            Case "=Am"
                SubPartagees.DiscretEgaleAmplitude(VecteurCopie, nLignes_R_, Nclasses, Born)
            Case "Util"
                SubPartagees.DiscretUtil(NclassesUtil, BornesUtil, Nclasses, Born)
        End Select
    End Sub

    ''' <summary>
    ''' Copies user bounds 0..NclassesUtil and reverses them, so bounds listed from highest to
    ''' lowest come out ascending like the other methods' results; the class count is taken from the
    ''' user.
    ''' </summary>
    Public Sub DiscretUtil(ByVal NclassesUtil As Integer, ByVal BornesUtil() As Double, ByRef Nclasses As Integer, ByRef Born() As Double)
        'Cette procedure sert à discrétiser un vecteur en des bornes ayant été entrées manuellement par l'utilisateur
        For i As Integer = 0 To NclassesUtil
            Born(i) = BornesUtil(i)
        Next i
        Nclasses = NclassesUtil
        Array.Reverse(Born, 0, Nclasses + 1)

    End Sub

    ''' <summary>
    ''' Equal-interval bounds from the sorted data: minimum 0, maximum 100 and 4 classes give a step
    ''' of 25 and bounds 0, 25, 50, 75, 100.
    ''' </summary>
    Public Sub DiscretEgaleAmplitude(ByVal VecteurCopie() As Double, ByVal NlignesStat As Long, ByVal Nclasses As Integer, ByRef Born() As Double)
        Dim Pas As Double
        Pas = (VecteurCopie(NlignesStat) - VecteurCopie(1)) / Nclasses

        Born(0) = VecteurCopie(1)
        For Classe As Integer = 1 To Nclasses - 1
            Born(Classe) = Born(Classe - 1) + Pas
        Next Classe
        ' Set from the maximum rather than accumulated, so repeated additions cannot leave the top
        ' bound short of it.
        Born(Nclasses) = VecteurCopie(NlignesStat)
    End Sub

    ''' <summary>
    ''' Places bounds at fixed multiples of the population standard deviation around the mean for 3,
    ''' 5, 7 or 9 classes, with the data minimum and maximum as outer bounds. Other class counts
    ''' leave the interior bounds as they were in Born.
    ''' </summary>
    Public Sub DiscretStandard(ByVal VecteurCopie() As Double, ByVal NlignesStat As Long, ByRef Nclasses As Integer, ByRef Born() As Double)
        'Cette procedure sert à discrétiser un vecteur sur une maille Standard. Le nombre de classes est imposé par l'utilisateur.
        Dim Moyenne As Double, ET As Double, Valeur As Double
        Moyenne = 0 : ET = 0
        For i As Long = 1 To NlignesStat
            Valeur = VecteurCopie(i)
            Moyenne = Moyenne + Valeur
            ET = ET + Valeur * Valeur
        Next i
        Moyenne = Moyenne / NlignesStat
        ' Variance is the mean of squares minus the squared mean; rounding can make it slightly
        ' negative, which is then taken as 0.
        ET = ET / NlignesStat - Moyenne * Moyenne
        If (ET > 0) Then
            ET = Math.Sqrt(ET)
        Else
            ET = 0
        End If
        If (Nclasses = 3) Then
            ' Example: mean 50 and deviation 10 give bounds 43.5, 56.5 and the maximum.
            Born(1) = Moyenne - ET * 0.65
            Born(2) = Moyenne + ET * 0.65
            Born(3) = VecteurCopie(NlignesStat)
        ElseIf (Nclasses = 5) Then
            Born(1) = Moyenne - ET * 1.5
            Born(2) = Moyenne - ET * 0.5
            Born(3) = Moyenne + ET * 0.5
            Born(4) = Moyenne + ET * 1.5
            Born(5) = VecteurCopie(NlignesStat)
        ElseIf (Nclasses = 7) Then
            Born(1) = Moyenne - ET * 1.75
            Born(2) = Moyenne - ET * 1.1
            Born(3) = Moyenne - ET * 0.35
            Born(4) = Moyenne + ET * 0.35
            Born(5) = Moyenne + ET * 1.1
            Born(6) = Moyenne + ET * 1.75
            Born(7) = VecteurCopie(NlignesStat)
        ElseIf (Nclasses = 9) Then
            Born(1) = Moyenne - ET * 1.95
            Born(2) = Moyenne - ET * 1.5
            Born(3) = Moyenne - ET * 0.7
            Born(4) = Moyenne - ET * 0.25
            Born(5) = Moyenne + ET * 0.25
            Born(6) = Moyenne + ET * 0.7
            Born(7) = Moyenne + ET * 1.5
            Born(8) = Moyenne + ET * 1.95
            Born(9) = VecteurCopie(NlignesStat)
        End If
        Born(0) = VecteurCopie(1)

        ' Keeps bounds non-decreasing: with data from 45 to 60, mean 50 and deviation 10, Born(1)
        ' = 43.5 is raised to the minimum 45 and the first class gets zero width.
        For k As Long = 1 To Nclasses
            If (Born(k) < Born(k - 1)) Then
                Born(k) = Born(k - 1)
            End If
        Next k
    End Sub

    ''' <summary>
    ''' Jenks natural breaks by dynamic programming on the ascending 1-based vector, returning
    ''' ascending bounds in Born(0..Nclasses). InputCrit(l, c) holds the smallest total within-class
    ''' sum of squared deviations found for the first l values split into c classes, and Critère(l,
    ''' c) the row where the last of those classes starts. Both tables have 11 columns, so Nclasses
    ''' can be at most 10, and the reversal works in place on the array the caller passed.
    ''' </summary>
    Public Sub DiscretJenks(ByVal VecteurCopie() As Double, ByVal NlignesStat As Long, ByRef Nclasses As Integer, ByRef Born() As Double)
        'Cette procedure sert à discrétiser un vecteur sur une maille Jenks à NClasses classes (3 <= NClasses <= 10)
        Dim Vecteur(), InputCrit(,), Critère(,) As Double
        Dim i As Long, Ligne1 As Long, PivotCrit As Long, _
            j As Long, Colonne As Long, k As Long, Classe As Long, ColTemp As Long, _
            PivotTemp As Long
        Dim Rang As Integer
        Dim Limite As Long
        ReDim InputCrit(NlignesStat, 10)
        ReDim Critère(NlignesStat, 10)
        ReDim Vecteur(NlignesStat)

        ' Row 1 becomes the largest value, so class 1 holds the largest values.
        Array.Reverse(VecteurCopie, 1, NlignesStat)

        For i = 1 To NlignesStat
            Vecteur(i) = 1
        Next i

        ' One value costs 0 in any number of classes; every longer prefix starts at 1E+99 so the
        ' first real cost replaces it.
        For j = 1 To Nclasses
            Critère(1, j) = 1
            InputCrit(1, j) = 0
            For i = 2 To NlignesStat
                InputCrit(i, j) = 1.0E+99
            Next i
        Next j
        For Limite = 2 To NlignesStat
            Dim Effectif As Double, Somme As Double, SummedS As Double
            Dim CriteriaCalc As Double
            Dim Val As Double
            Dim IC As Long
            Effectif = 0
            Somme = 0
            SummedS = 0
            ' Grows the candidate last class backward from row Limite to row Ligne1, updating
            ' running sums so each step takes constant time.
            For i = 1 To Limite
                Ligne1 = Limite - i + 1
                Val = VecteurCopie(Ligne1)
                SummedS = SummedS + Val * Val * Vecteur(Ligne1)
                Somme = Somme + Val * Vecteur(Ligne1)
                Effectif = Effectif + Vecteur(Ligne1)
                PivotCrit = i
                ' Within-class sum of squared deviations is Σx² − (Σx)²/n: for values 5, 3, 1 it
                ' is 35 − 81/3 = 8.
                CriteriaCalc = SummedS - (Somme * Somme) / Effectif
                IC = Ligne1 - 1
                ' IC is the last row before the candidate class; 0 means the class covers every
                ' value, which only the one-class case uses.
                If (IC <> 0) Then
                    For Classe = 1 To Nclasses
                        If (Classe <> 1) Then
                            ' Keeps the cheaper split: the candidate's own deviations plus the
                            ' best cost of the first IC values in one class fewer.
                            If (InputCrit(Limite, Classe) < CriteriaCalc + InputCrit(IC, Classe - 1)) Then Continue For
                            Critère(Limite, Classe) = Ligne1
                            InputCrit(Limite, Classe) = CriteriaCalc + InputCrit(IC, Classe - 1)
                        End If
                        If ((Classe - 1) = 0) Then InputCrit(IC, Classe - 1) = 0
                    Next Classe
                End If
            Next i
            ' With one class the whole prefix is a single class, and CriteriaCalc holds its cost
            ' after the last step of the inner loop.
            Critère(Limite, 1) = 1
            InputCrit(Limite, 1) = CriteriaCalc
        Next Limite
        Colonne = Nclasses
        ColTemp = NlignesStat + 1
        ' Backtracks from the last row: for each class from Nclasses down, Critère gives that
        ' class's start row, and the value just before it, the smallest of class k-1, is stored as
        ' Born(k-1).
        For Rang = 1 To Colonne
            k = Nclasses - Rang + 1
            PivotTemp = ColTemp - 1
            If (PivotTemp <= 0) Then Exit Sub
            ColTemp = Critère(PivotTemp, k)
            Born(k - 1) = VecteurCopie(ColTemp - 1)
        Next Rang
        ' Outer bounds are the minimum (last row) and maximum (row 1); the reversal then makes
        ' Born ascending, so each interior bound is the lowest value of the class above it.
        Born(Nclasses) = VecteurCopie(NlignesStat)
        Born(0) = VecteurCopie(1)
        Array.Reverse(Born, 0, Nclasses + 1)
    End Sub

    ''' <summary>
    ''' Quantile bounds from the ascending vector, reversed in place so row 1 is the maximum; each
    ''' Quantiles entry is a row in that descending order, row NlignesStat being the minimum.
    ''' </summary>
    Public Sub DiscretQuantiles(ByVal VecteurCopie() As Double, ByVal NlignesStat As Long, ByRef Discretisation As String, ByRef Nclasses As Integer, ByRef Born() As Double)
        Dim NumeroLigne As Long
        Dim pas As Double

        Dim Quantiles(10) As Double

        Array.Reverse(VecteurCopie, 1, NlignesStat)

        ' Fewer than 6 values give one class per value, in equal-count classes.
        If (NlignesStat < 6) Then
            ' The new method and class count reach the caller through the ByRef parameters.
            Discretisation = "=Ef"
            Nclasses = NlignesStat
        End If
        Select Case (Discretisation)
            Case "Q6"
                ' Q6 bounds sit at the 0, 5, 25, 50, 75 and 95 % positions from the bottom: with
                ' 20 values the rows are 20, 19, 15, 10, 5 and 1. Only Quantiles(1..6) are set, so
                ' Nclasses is expected to be 6.
                pas = NlignesStat / 100
                Quantiles(1) = NlignesStat
                Quantiles(2) = pas * 95
                Quantiles(3) = pas * 75
                Quantiles(4) = pas * 50
                Quantiles(5) = pas * 25
                Quantiles(6) = pas * 5
            Case "=Ef"
                ' Equal-count rows: 10 values in 5 classes give a step of 2 and rows 10, 8, 6, 4,
                ' 2, that is the minimum and the 3rd, 5th, 7th and 9th smallest values.
                pas = NlignesStat / Nclasses
                Quantiles(1) = NlignesStat
                For Classe As Long = 2 To Nclasses
                    Quantiles(Classe) = NlignesStat - pas * (Classe - 1)
                Next Classe
        End Select

        For i As Long = 1 To Nclasses
            ' CInt rounds halves to even, so a Q6 row of 0.05*10 = 0.5 becomes 0; row 0 is sent to
            ' row 1 because index 0 holds no data.
            NumeroLigne = CInt(Quantiles(i))
            If (NumeroLigne = 0) Then
                Born(i - 1) = VecteurCopie(1)
            Else
                Born(i - 1) = VecteurCopie(NumeroLigne)
            End If
        Next i
        ' The top bound is the maximum, row 1 of the descending vector.
        Born(Nclasses) = VecteurCopie(1)
    End Sub

    ''' <summary>
    ''' Fills and outlines every polygon of the named surface layer with one packed fill colour and
    ''' one packed outline colour; an empty name draws nothing.
    ''' </summary>
    Public Sub DessinerContoursSurfaces(ByVal Fond As Obj_FondCarte, ByVal AffichageCarte As Graphics, ByVal NomCalqueContours As String, ByVal CouleurContours As Long, ByVal CouleurSurfaces As Long)
        'Dessine contours et remplissage pour une carte avec calque de type surfacique
        If (NomCalqueContours = "") Then Exit Sub

        Dim Remplissage As SolidBrush, BrushContours As New Pen(Color.Black, 0.5), R As Integer, G As Integer, B As Integer
        Dim coordEcran() As Point

        'pour couleur contours
        R = 0 : G = 0 : B = 0
        Decimal_RGB(CouleurContours, R, G, B)
        BrushContours.Color = Color.FromArgb(R, G, B)
        Remplissage = New SolidBrush(Color.White)

        'pour couleur surfaces
        R = 0 : G = 0 : B = 0
        Decimal_RGB(CouleurSurfaces, R, G, B)
        Remplissage.Color = Color.FromArgb(R, G, B)


        For Each Calque In Fond.Calques
            If Calque.TypeCalque = "surfacique" And Calque.NomCalque = NomCalqueContours Then
                For Each Element In Calque.ElementsCalques
                    coordEcran = Element.coordEcran
                    AffichageCarte.FillPolygon(Remplissage, coordEcran)
                    AffichageCarte.DrawPolygon(BrushContours, coordEcran)
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Paints each polygon of the named surface layer with the colour of its class, then draws the
    ''' legend and the histogram. Each polygon identifier is searched linearly in Data_Iden_R_, and
    ''' classes are half-open intervals below Born(i), with the top class also taking a value equal
    ''' to the maximum. A value below Born(0) falls in class 1, while a polygon without data or with
    ''' a value above the maximum gets the colour at index 0.
    ''' </summary>
    Public Sub CarteChoroRapport(ByVal Fond As Obj_FondCarte, ByRef affichageCarte As Graphics, ByVal NomCalqueSurfacique As String, ByVal NomVarRapport As String, ByVal nLignes_R_ As Long, ByVal Data_R_() As Double, ByVal Data_Iden_R_() As String, ByVal Discretisation As String, ByVal Born() As Double, ByVal Nclasses As Integer, ByVal Couleur_R() As Integer, ByVal Couleur_G() As Integer, ByVal Couleur_B() As Integer, ByVal TracerContours As Boolean, ByVal CouleurContours As Long, ByVal Langue As String, ByVal Statistiques(,) As Double)
        'Dessine une carte choroplèthe pour une variable de rapport

        Dim Remplissage As SolidBrush, Idx As Integer, Iden_R As String, Iden_Fond As String, _
            NbrePolys As Long, NbrePolysTrouves As Long, Valeur As Double, ValManquante As Boolean = False, _
            BrushContours As New Pen(Color.Black, 0.2)

        'pour couleur contours
        Dim coordEcran() As Point, R As Integer = 0, G As Integer = 0, B As Integer = 0
        Decimal_RGB(CouleurContours, R, G, B)
        BrushContours.Color = Color.FromArgb(R, G, B)

        'pour couleurs des surfaces
        Remplissage = New SolidBrush(Color.White)

        For Each Calque In Fond.Calques
            If Calque.TypeCalque = "surfacique" And Calque.NomCalque = NomCalqueSurfacique Then
                ' Polygon and match counts decide whether the legend gets a no-data entry.
                NbrePolys = 0
                NbrePolysTrouves = 0
                For Each Element In Calque.ElementsCalques
                    NbrePolys = NbrePolys + 1
                    coordEcran = Element.coordEcran
                    Iden_Fond = Element.iden
                    Idx = 0
                    For k As Long = 1 To nLignes_R_
                        Iden_R = Data_Iden_R_(k)
                        If (Iden_R = Iden_Fond) Then
                            NbrePolysTrouves = NbrePolysTrouves + 1
                            Valeur = Data_R_(k)
                            For i As Long = 1 To Nclasses
                                ' The first bound above the value gives the class: with bounds 0,
                                ' 10, 20, 30, a value of 10 goes to class 2 and 30 to class 3.
                                If (Valeur < Born(i)) Then
                                    Idx = i
                                    Exit For
                                ElseIf (i = Nclasses) Then
                                    If (Valeur = Born(i)) Then
                                        Idx = i
                                        Exit For
                                    End If
                                End If
                            Next i
                        End If
                    Next k

                    Remplissage.Color = Color.FromArgb(CByte(Couleur_R(Idx)), CByte(Couleur_G(Idx)), CByte(Couleur_B(Idx)))
                    affichageCarte.FillPolygon(Remplissage, coordEcran)
                    If (TracerContours = True) Then
                        affichageCarte.DrawPolygon(BrushContours, coordEcran)
                    End If
                Next

            End If
        Next

        ' More polygons than matched rows adds the no-data entry to the legend.
        If (NbrePolys > NbrePolysTrouves) Then
            ValManquante = True 'il y a des polygones qui n'ont pas des données
        End If

        SubPartagees.LegendeRapport(affichageCarte, NomVarRapport, Discretisation, Born, Nclasses, Couleur_R, Couleur_G, Couleur_B, ValManquante, Langue, Statistiques)

        ' Drawn after the legend because it reads the LegendeLastY that LegendeRapport sets.
        SubPartagees.HistogrammeInitialiser(affichageCarte, nLignes_R_, Data_R_, Nclasses, Born, Couleur_R, Couleur_G, Couleur_B)

    End Sub

    ''' <summary>
    ''' Paints each polygon of the named surface layer with the packed colour of its category, white
    ''' when no data row matches or the value matches no category, then draws the category legend.
    ''' </summary>
    Public Sub CarteChoroModal(ByVal Fond As Obj_FondCarte, ByRef affichageCarte As Graphics, ByVal NomCalqueSurfacique As String, ByVal NomVarNominal As String, ByVal nLignes_N_ As Long, ByVal Data_N_() As String, ByVal Data_Iden_N_() As String, ByVal TracerContours As Boolean, ByVal CouleurContours As Long, ByVal nModalites As Long, ByVal Modalites() As String, ByVal ModalitesEffectifs() As Double, ByVal ModalitesCouleurs() As Double, ByVal Langue As String)
        'Dessine une carte choroplèthe pour une variable nominale
        Dim Remplissage As SolidBrush, Iden_N As String, _
            Iden_Fond As String, NbrePolys As Long, ValManquante As Boolean = False, NbrePolysTrouves As Long, _
            CouleurLigne As Long, BrushContours As New Pen(Color.Black, 0.2)
        Dim coordEcran() As Point, R As Integer, G As Integer, B As Integer

        'pour couleur contours
        R = 0 : G = 0 : B = 0
        Decimal_RGB(CouleurContours, R, G, B)
        BrushContours.Color = Color.FromArgb(R, G, B)

        'pour couleurs des surfaces
        Remplissage = New SolidBrush(Color.White)

        Dim ValeurModal As String
        For Each Calque In Fond.Calques
            If Calque.TypeCalque = "surfacique" And Calque.NomCalque = NomCalqueSurfacique Then
                NbrePolys = 0
                NbrePolysTrouves = 0
                For Each Element In Calque.ElementsCalques
                    NbrePolys = NbrePolys + 1
                    coordEcran = Element.coordEcran
                    Iden_Fond = Element.iden
                    CouleurLigne = 16777215 'blanc
                    For k As Long = 1 To nLignes_N_
                        Iden_N = Data_Iden_N_(k)
                        If (Iden_N = Iden_Fond) Then
                            NbrePolysTrouves = NbrePolysTrouves + 1
                            ValeurModal = Data_N_(k)
                            For i As Long = 1 To nModalites
                                If (ValeurModal = Modalites(i)) Then
                                    CouleurLigne = ModalitesCouleurs(i)
                                    Exit For
                                End If
                            Next i
                        End If
                    Next k
                    R = 0 : G = 0 : B = 0
                    Decimal_RGB(CouleurLigne, R, G, B)
                    Remplissage.Color = Color.FromArgb(R, G, B)
                    affichageCarte.FillPolygon(Remplissage, coordEcran)
                    If (TracerContours = True) Then
                        affichageCarte.DrawPolygon(BrushContours, coordEcran)
                    End If
                Next
            End If
        Next
        If (NbrePolys > NbrePolysTrouves) Then
            ValManquante = True
        End If
        LegendeModalites(affichageCarte, NomVarNominal, ValManquante, nModalites, Modalites, ModalitesEffectifs, ModalitesCouleurs, Langue)
    End Sub

    ''' <summary>
    ''' Returns the no-data label from the project resources for language code FR, GB, SP, PT or DE;
    ''' any other code gives an empty string.
    ''' </summary>
    Public Function AbsenceInfo(ByVal Langue As String) As String
        'renvoie le texte pour extra legend info
        Dim txtAbsenceInfo As String = ""
        Select Case Langue
            Case "FR"
                txtAbsenceInfo = My.Resources.R007_A
            Case "GB"
                txtAbsenceInfo = My.Resources.R007_B
            Case "SP"
                txtAbsenceInfo = My.Resources.R007_C
            Case "PT"
                txtAbsenceInfo = My.Resources.R007_D
            Case "DE"
                txtAbsenceInfo = My.Resources.R007_E
        End Select
        AbsenceInfo = txtAbsenceInfo
    End Function

    ''' <summary>
    ''' Counts values per class for the bar histogram and per each of 130 equal-width bins from
    ''' Born(0) to Born(Nclasses) for the frequency curve, then the running totals of those bins.
    ''' EffectifsDiagramme is only added to here, so it must arrive zeroed; all arrays are 1-based.
    ''' </summary>
    Private Sub HistogrammeCompterEffectifs(ByRef EffectifsHistogramme() As Long, ByVal nLignes_R_ As Long, ByVal Data_R_() As Double, ByVal Nclasses As Integer, ByVal Born() As Double, ByRef EffectifsDiagramme() As Long, ByRef EffectifsCumules() As Long)
        Dim borneInf As Double, borneSup As Double, EffectifTotal As Long, pas As Double, _
            diff As Double, BORNE_MINI As Double

        EffectifTotal = 0

        'initialisation à zéro des effectifs
        For i As Long = 1 To Nclasses
            EffectifsHistogramme(i) = 0
            EffectifsCumules(i) = 0
        Next i

        'compter effectifs à partir de la donnée
        For k As Long = 1 To nLignes_R_
            For j As Long = 0 To Nclasses - 1
                ' Classes run from Born(j) up to but excluding Born(j+1); a zero-width class takes
                ' values equal to its single bound so repeated bounds do not lose them.
                If (Data_R_(k) >= Born(j)) Then
                    If (Born(j) = Born(j + 1) And Data_R_(k) = Born(j)) Then
                        EffectifsHistogramme(j + 1) = EffectifsHistogramme(j + 1) + 1
                        GoTo ValeurSuivante
                    ElseIf (Data_R_(k) < Born(j + 1)) Then
                        EffectifsHistogramme(j + 1) = EffectifsHistogramme(j + 1) + 1
                        GoTo ValeurSuivante
                    End If
                End If
            Next j
            ' Values at or above the maximum, which the half-open test misses, go to the last
            ' class; values below Born(0) are counted in no class.
            If (Data_R_(k) >= Born(Nclasses - 1)) Then
                EffectifsHistogramme(Nclasses) = EffectifsHistogramme(Nclasses) + 1
            End If
ValeurSuivante:
        Next k


        diff = Math.Abs(Born(Nclasses) - Born(0))
        ' Bin width is the range over 130: bounds 0 to 130 give bins 1 unit wide.
        pas = diff / 130
        BORNE_MINI = Born(0)

        For k As Long = 1 To nLignes_R_
            For i As Long = 1 To 130
                borneInf = pas * (i - 1)
                borneSup = pas * i
                borneInf = borneInf + BORNE_MINI
                borneSup = borneSup + BORNE_MINI
                If (Data_R_(k) >= borneInf And Data_R_(k) < borneSup) Then
                    EffectifsDiagramme(i) = EffectifsDiagramme(i) + 1
                    Exit For
                ElseIf (i = 130) Then
                    If (Data_R_(k) >= borneInf) Then
                        EffectifsDiagramme(i) = EffectifsDiagramme(i) + 1
                        Exit For
                    End If
                End If
            Next i
        Next k

        'calcul des effectifs cumulés
        EffectifTotal = 0
        ' EffectifsCumules(130) ends as the number of values at or above Born(0), which
        ' HistogrammeTracer uses to scale the cumulative curve.
        For i As Long = 1 To 130
            EffectifTotal = EffectifTotal + EffectifsDiagramme(i)
            EffectifsCumules(i) = EffectifTotal
        Next i
    End Sub

    ''' <summary>
    ''' Draws three charts in a 130 px band starting at DebutX: class bars whose height is count per
    ''' unit of class width, a red frequency curve of the 130 bins hanging below the baseline, and a
    ''' blue cumulative curve rising above it. LegendeLastY moves down 10 px before drawing and 120
    ''' px after.
    ''' </summary>
    Private Sub HistogrammeTracer(ByRef affichageCarte As Graphics, ByVal Nclasses As Integer, ByVal Born() As Double, ByVal EffectifsHistogramme() As Long, ByVal EffectifsDiagramme() As Long, ByVal EffectifsCumules() As Long, ByVal Couleur_R() As Integer, ByVal Couleur_G() As Integer, ByVal Couleur_B() As Integer, ByVal DebutX As Double)

        Dim Remplissage As New SolidBrush(Color.White), xh As Integer, ht As Integer, hc As Integer

        Dim Contours As New Pen(Color.Black, 0.5)
        Dim CrayonRouge As New Pen(Color.Red)
        Dim CrayonBleu As New Pen(Color.Blue), yc1 As Long, yc2 As Long, hcapres As Long

        Dim ValeursHisto() As Double, ValPourcentage As Double, LargeurClasse As Double
        ReDim ValeursHisto(Nclasses)

        LegendeLastY = LegendeLastY + 10

        'calcul des valeurs pour l'histogramme à barres avec les effectifs
        Dim VmaxValeursHisto As Double = -1.0E+99
        ' Dividing by class width makes bar area proportional to count, so wide classes are not
        ' exaggerated.
        For i As Long = 1 To Nclasses
            LargeurClasse = Math.Abs(Born(i) - Born(i - 1))
            If (LargeurClasse > 0) Then
                ValeursHisto(i) = EffectifsHistogramme(i) / LargeurClasse
                If (VmaxValeursHisto < ValeursHisto(i)) Then VmaxValeursHisto = ValeursHisto(i)
            Else
                ValeursHisto(i) = 0
            End If
        Next i

        Dim diff As Double = Math.Abs(Born(Nclasses) - Born(0))
        ' When the bounds span nothing or every class is empty, nothing is drawn and LegendeLastY
        ' keeps only the 10 px step.
        If (diff = 0 Or VmaxValeursHisto = 0) Then
            Remplissage.Dispose() : Contours.Dispose() : CrayonRouge.Dispose() : CrayonBleu.Dispose()
            Exit Sub 'ajout mai 2017 car une valeur manquante a fait un histo vide et division par zéro ailleurs
        End If
        For i As Long = 1 To Nclasses
            ' Bounds map onto 129 px: with bounds 0, 10, 40, 100 the bars start at 0, 13 and 52 px
            ' and are 13, 39 and 77 px wide, 12.9 and 51.6 being rounded by the Integer stores.
            xh = 129 / diff * (Born(i - 1) - Born(0))
            ht = 129 / diff * (Born(i) - Born(0))
            ht = ht - xh
            xh = xh + DebutX
            If (EffectifsHistogramme(i) > 0) Then
                ' The densest class is 60 px tall: counts 5, 6, 3 over those widths give densities
                ' 0.5, 0.2, 0.05 and heights 60, 24, 6; a non-empty class keeps at least 1 px.
                hc = 60 / VmaxValeursHisto * ValeursHisto(i)
                If (hc <= 0) Then hc = 1
            Else
                hc = 0
            End If
            ' Bars share a bottom edge 80 px below LegendeLastY and grow upward.
            yc1 = 80 - hc
            yc1 = yc1 + LegendeLastY
            ' A zero-width class has no horizontal extent and is skipped.
            If (Born(i) = Born(i - 1)) Then Continue For
            If (EffectifsHistogramme(i) > 0) Then
                Remplissage.Color = Color.FromArgb(CByte(Couleur_R(i)), CByte(Couleur_G(i)), CByte(Couleur_B(i)))
                affichageCarte.FillRectangle(Remplissage, New Rectangle(xh, yc1, ht, hc))
                affichageCarte.DrawRectangle(Contours, New Rectangle(xh, yc1, ht, hc))
            Else
                ' An empty class shows only a line along the baseline.
                affichageCarte.DrawLine(Contours, xh, CInt(yc1), xh + ht, CInt(yc1))
            End If
        Next i

        'calcul des valeurs pour l'histogramme en courbe
        Dim VmaxDiagramme As Double = -1.0E+99
        For i As Long = 1 To 130
            If (VmaxDiagramme < EffectifsDiagramme(i)) Then VmaxDiagramme = EffectifsDiagramme(i)
        Next i

        For i As Long = 1 To 130
            ' The fullest bin is 40 px long; any non-empty bin gets at least 1 px so isolated
            ' values stay visible.
            ValPourcentage = 40 / VmaxDiagramme * EffectifsDiagramme(i)
            If (EffectifsDiagramme(i) > 0 And ValPourcentage < 1) Then ValPourcentage = 1
            ' Each bin is a 1 px column drawn downward from 2 px below the bar baseline.
            affichageCarte.DrawLine(CrayonRouge, CInt(DebutX) + (i - 1), LegendeLastY + 80 + 2, CInt(DebutX) + (i - 1), LegendeLastY + 80 + 2 + CInt(ValPourcentage))
        Next i
        affichageCarte.DrawLine(Contours, CInt(DebutX), LegendeLastY + 80 + 2, CInt(DebutX) + 129, LegendeLastY + 80 + 2)

        'calcul des valeurs pour l'histogramme en courbe des effectifs cumulés
        yc1 = LegendeLastY + 80
        For i As Long = 1 To 130
            ' The cumulative share of values, scaled to 60 px, is joined column by column into a
            ' line starting at the baseline.
            hcapres = 60 * (EffectifsCumules(i) / EffectifsCumules(130))
            yc2 = LegendeLastY + 80 - hcapres
            affichageCarte.DrawLine(CrayonBleu, CInt(DebutX) + (i - 1), yc1, CInt(DebutX) + i, yc2)
            yc1 = yc2
        Next i

        LegendeLastY = LegendeLastY + 120
        Remplissage.Dispose() : Contours.Dispose() : CrayonRouge.Dispose() : CrayonBleu.Dispose()
    End Sub

    ''' <summary>
    ''' Allocates zero-filled arrays for the class counts, the 130 bins and their running totals,
    ''' counts the data, then draws the histogram at the legend's left edge, x = 684.
    ''' </summary>
    Public Sub HistogrammeInitialiser(ByRef affichageCarte As Graphics, ByVal nLignes_R_ As Long, ByVal Data_R_() As Double, ByVal Nclasses As Integer, ByVal Born() As Double, ByVal Couleur_R() As Integer, ByVal Couleur_G() As Integer, ByVal Couleur_B() As Integer)
        Dim EffectifsHistogramme() As Long, EffectifsDiagramme() As Long, _
            EffectifsCumules() As Long, DebutX As Double
        ReDim EffectifsHistogramme(Nclasses)
        ReDim EffectifsDiagramme(130)
        ReDim EffectifsCumules(130)

        'Calcul des effectifs
        HistogrammeCompterEffectifs(EffectifsHistogramme, nLignes_R_, Data_R_, Nclasses, Born, EffectifsDiagramme, EffectifsCumules)

        DebutX = 680 + 4
        'Tracer les histogrammes
        HistogrammeTracer(affichageCarte, Nclasses, Born, EffectifsHistogramme, EffectifsDiagramme, EffectifsCumules, Couleur_R, Couleur_G, Couleur_B, DebutX)
    End Sub

    ''' <summary>
    ''' Fills Statistiques(class, 1..3) with count, mean and population standard deviation of the
    ''' values in each class, assigning values by the same half-open rule as CarteChoroRapport.
    ''' Empty classes get -1E+99 as mean and deviation, which LegendeRapport prints as dots. The
    ''' array must span at least Nclasses by 3, from index 1.
    ''' </summary>
    Public Sub StatistiquesParClasse(ByVal nLignes_R_ As Long, ByVal Data_R_() As Double, ByVal Nclasses As Integer, ByVal Born() As Double, ByRef Statistiques(,) As Double)
        Dim Valeur As Double
        For k As Long = 1 To Nclasses
            For i As Long = 1 To 3
                Statistiques(k, i) = 0
            Next i
        Next k

        For k As Long = 1 To nLignes_R_
            Valeur = Data_R_(k)
            For i As Long = 1 To Nclasses
                If (Valeur < Born(i)) Then
                    Statistiques(i, 1) = Statistiques(i, 1) + 1
                    Statistiques(i, 2) = Statistiques(i, 2) + Valeur
                    Statistiques(i, 3) = Statistiques(i, 3) + Valeur * Valeur
                    Exit For
                ElseIf (i = Nclasses) Then
                    If (Valeur = Born(i)) Then
                        Statistiques(i, 1) = Statistiques(i, 1) + 1
                        Statistiques(i, 2) = Statistiques(i, 2) + Valeur
                        Statistiques(i, 3) = Statistiques(i, 3) + Valeur * Valeur
                        Exit For
                    End If
                End If
            Next i
        Next k

        For i As Long = 1 To Nclasses
            If (Statistiques(i, 1) <> 0) Then
                ' Example: values 2 and 4 give sum 6 and sum of squares 20, so mean 3, mean of
                ' squares 10, variance 10 − 9 = 1 and deviation 1.
                Statistiques(i, 2) = Statistiques(i, 2) / Statistiques(i, 1)
            Else
                Statistiques(i, 2) = -1.0E+99
            End If
            If (Statistiques(i, 1) <> 0) Then
                Statistiques(i, 3) = Statistiques(i, 3) / Statistiques(i, 1)
                Statistiques(i, 3) = Statistiques(i, 3) - Statistiques(i, 2) * Statistiques(i, 2)
                ' Rounding can leave identical values a tiny negative variance, read as 0.
                Statistiques(i, 3) = Math.Sqrt(Math.Max(0, Statistiques(i, 3)))
            Else
                Statistiques(i, 3) = -1.0E+99
            End If
        Next i

    End Sub
End Module
