''' <summary>
''' Does the spreadsheet macro's part for FondDeCarte.dll: opens a base map, reads a data file and
''' draws one map with the library's own classes.
''' mono Exemple.exe carte fond.ai donnees.csv sortie.emf [langue] [discretisation] [classes] [gamme]
''' </summary>
Module Exemple

    ''' <summary>
    ''' Returns 0 after a map is drawn, 1 when opening or reading the base map sets an error flag,
    ''' and 2 for too few arguments or an unknown map kind.
    ''' </summary>
    Function Main(ByVal args() As String) As Integer
        If args.Length < 4 Then
            Console.WriteLine("mono Exemple.exe fond|combin1|combin2|combin3|combin4 fond.ai donnees.csv sortie.emf [langue] [discretisation] [classes] [gamme]")
            Return 2
        End If
        Dim Carte As String = args(0), Sortie As String = args(3)
        ' The optional arguments are read by position, so giving a class count also requires
        ' giving the language and the classification method before it.
        Dim Langue As String = If(args.Length > 4, args(4), "FR")
        Dim Discretisation As String = If(args.Length > 5, args(5), "Jenks")
        Dim Nclasses As Integer = If(args.Length > 6, CInt(args(6)), 4)
        Dim Gamme As String = If(args.Length > 7, args(7), "ROUGE")

        'ouvrir et lire le fond de carte (sans chemin valide, la bibliothèque ouvre sa fenêtre de choix)
        Dim Fond As New Obj_FondCarte
        ' FichierFond starts empty and is filled by OuvrirFichierAI. An existing path in
        ' CheminFond is used as it is; otherwise a dialog asks for the file.
        Dim FichierFond As String = "", CheminFond As String = args(1), ErreurOuvertureFichier As Boolean = False
        Fond.OuvrirFichierAI(FichierFond, Langue, CheminFond, ErreurOuvertureFichier)
        ' A cancelled dialog sets ErreurOuvertureFichier, while a wrong extension sets
        ' ErreurFatale instead, so both must be checked before reading.
        If ErreurOuvertureFichier Or Fond.ErreurFatale Then Return 1
        Fond.LireFichierFondDeCarte(Langue, FichierFond)
        If Fond.ErreurFatale Then Return 1

        'lister les calques lus, garder le premier surfacique et le premier ponctuel
        Dim NomSurfaces As String = "", NomPoints As String = ""
        ' Calques is a 1-based, late-bound Collection, so each layer is read as Object. Only the
        ' first surface layer and the first point layer are kept. An empty name means there is no
        ' such layer, and the map calls below receive that empty name.
        For Each Calque As Object In Fond.Calques
            Console.WriteLine(Calque.NomCalque & " : " & Calque.TypeCalque & ", " & Calque.ElementsCalques.Count & " éléments")
            If Calque.TypeCalque = "surfacique" And NomSurfaces = "" Then NomSurfaces = Calque.NomCalque
            If Calque.TypeCalque = "ponctuel" And NomPoints = "" Then NomPoints = Calque.NomCalque
        Next

        'lire les données iden;nom;quantite;rapport;modalite dans des tableaux en base 1
        Dim Lignes() As String = IO.File.ReadAllLines(args(2))
        Dim n As Long = Lignes.Length - 1
        Dim Iden(n), Nom(n), Modalite(n) As String, Quantite(n), Rapport(n) As Double
        For i As Long = 1 To n
            ' Each row needs at least five ";"-separated fields. Val reads "." as the decimal
            ' point and gives 0 for text that is not a number.
            Dim Champs() As String = Split(Lignes(i), ";")
            Iden(i) = Champs(0) : Nom(i) = Champs(1) : Modalite(i) = Champs(4)
            Quantite(i) = Val(Champs(2)) : Rapport(i) = Val(Champs(3))
        Next

        'modalités dans l'ordre de leur première apparition, avec leurs effectifs et une couleur chacune
        Dim Palette() As Integer = {RGB(141, 211, 199), RGB(255, 237, 111), RGB(190, 186, 218), RGB(251, 128, 114), RGB(128, 177, 211), RGB(253, 180, 98)}
        Dim nModalites As Long = 0, Modalites(n) As String, Effectifs(n), Couleurs(n) As Double
        For i As Long = 1 To n
            Dim j As Long = 1
            ' The search stops at the matching modality or at nModalites + 1 for a new one. This
            ' keeps the modalities in first-appearance order, and there can never be more than n
            ' of them.
            Do While j <= nModalites AndAlso Modalites(j) <> Modalite(i)
                j = j + 1
            Loop
            If j > nModalites Then
                nModalites = j
                Modalites(j) = Modalite(i)
                ' Colours cycle through the six palette entries. The seventh modality gets the
                ' first colour again, since (7 - 1) Mod 6 = 0.
                Couleurs(j) = Palette((j - 1) Mod Palette.Length)
            End If
            Effectifs(j) = Effectifs(j) + 1
        Next

        'tracer la carte demandée
        Dim Noir As Long = RGB(0, 0, 0), Gris As Long = RGB(160, 160, 160), Blanc As Long = RGB(255, 255, 255), Orange As Long = RGB(253, 174, 97)
        ' The combined maps receive n, Iden and Nom for both of their data series, so both series
        ' are indexed by the same rows.
        Select Case Carte
            Case "fond"
                Dim CarteFond As New Obj_CarteFond
                CarteFond.TracerCarteFond(Fond, Sortie, Langue, NomSurfaces <> "", NomSurfaces, Gris, NomPoints <> "", NomPoints, Noir, NomSurfaces <> "", NomSurfaces, Noir, n, Iden, Nom, True, True, Blanc)
            Case "combin1"
                Dim Combin1 As New Obj_CarteCombin1
                Combin1.TracerCarteCombin1(Fond, Sortie, Langue, n, Rapport, Iden, Nom, "rapport", Discretisation, Nclasses, 0, {0.0}, Gamme, NomSurfaces, True, 0, False, True, Noir, NomSurfaces, Noir, NomPoints, n, Quantite, Iden, Nom, "quantite", 0, 30, Orange, Noir)
            Case "combin2"
                Dim Combin2 As New Obj_CarteCombin2
                Combin2.TracerCarteCombin2(Fond, Sortie, Langue, n, Quantite, Iden, Nom, "quantite", NomPoints, True, 0, 30, Noir, NomSurfaces, Noir, NomSurfaces, Noir, Blanc, n, Rapport, Iden, Nom, "rapport", Discretisation, Nclasses, 0, {0.0}, Gamme, 0, False)
            Case "combin3"
                Dim Combin3 As New Obj_CarteCombin3
                Combin3.TracerCarteCombin3(Fond, Sortie, Langue, n, Modalite, Iden, Nom, "modalite", NomSurfaces, True, True, Noir, NomSurfaces, Noir, nModalites, Modalites, Effectifs, Couleurs, n, Quantite, Iden, Nom, "quantite", NomPoints, 0, 30, Orange, Noir)
            Case "combin4"
                Dim Combin4 As New Obj_CarteCombin4
                Combin4.TracerCarteCombin4(Fond, Sortie, Langue, n, Quantite, Iden, Nom, "quantite", NomPoints, True, 0, 30, Noir, NomSurfaces, Noir, NomSurfaces, Noir, Blanc, n, Modalite, Iden, Nom, "modalite", nModalites, Modalites, Effectifs, Couleurs)
            ' An unknown map kind is detected only here, after the base map and the data have
            ' already been read.
            Case Else
                Console.WriteLine("Carte inconnue : " & Carte)
                Return 2
        End Select
        Console.WriteLine("Carte écrite : " & Sortie)
        Return 0
    End Function

End Module
