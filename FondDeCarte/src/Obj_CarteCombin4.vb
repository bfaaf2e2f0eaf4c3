' Renders a combined map into an EMF+ metafile on disk. Background polygons and dressing are drawn
' first, then proportional circles. Each circle's radius comes from a quantitative variable and
' its fill colour from the category of a nominal variable. Both legends and a credit come last.
' TracerCarteFond owns the drawing surface and disposes of it, while CarteCerclesCombin4 matches
' each circle row to a point of the named point layer by identifier and calls
' RechercherCouleurCercleModal for its fill. The circle data arrays are 1-based:
' CalculerRayonCercles fills them, and the drawing and legend steps then read them by the same
' index.
Option Explicit On

Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports System.Windows.Forms


Public Class Obj_CarteCombin4

    Public Sub TracerCarteCombin4(ByVal Fond As Obj_FondCarte, ByVal MetaFichierCarte As String, ByVal Langue As String, _
                           ByVal nLignes_Q_ As Long, ByVal Data_Q_() As Double, ByVal Data_Iden_Q_() As String, _
                            ByVal Data_Nom_Q_() As String, ByVal NomVarCercle As String, ByVal NomCalquePoints As String, _
                            ByVal YaNom As Boolean, ByVal VmaxCercle As Double, ByVal PixelsMaximum As Double, _
                            ByVal CouleurCirconf As Long, _
                            ByVal NomCalqueHabillage As String, ByVal CouleurHabillage As Long, _
                            ByVal NomCalqueContours As String, ByVal CouleurContours As Long, ByVal CouleurSurfaces As Long, _
                           ByVal nLignes_N_ As Long, ByVal Data_N_() As String, _
                           ByVal Data_Iden_N_() As String, ByVal Data_Nom_N_() As String, _
                           ByVal NomVarNominal As String, ByVal nModalites As Long, ByVal Modalites() As String, _
                           ByVal ModalitesEffectifs() As Double, ByVal ModalitesCouleurs() As Double _
                           )

        Dim GrapheEcran As Graphics
        Dim LigneGraphique As Graphics
        Dim EcranControl As IntPtr

        ' The hidden 950 by 750 picture box is not displayed; it only supplies a screen device
        ' context that serves as the metafile's reference device and fixes the frame size.
        Dim f As New System.Windows.Forms.PictureBox
        f.Width = 950
        f.Height = 750

        LigneGraphique = f.CreateGraphics
        ' The handle stays held until ReleaseHdc at the end, after the metafile has been disposed,
        ' because the metafile is built against it.
        EcranControl = LigneGraphique.GetHdc

        'Supression s'il existe du métafichier
        If System.IO.File.Exists(MetaFichierCarte) Then
            System.IO.File.Delete(MetaFichierCarte)
        End If

        'Creation d'un metafichier
        Dim MeMetaFichier As Imaging.Metafile = New Imaging.Metafile(MetaFichierCarte, _
        EcranControl, New Rectangle(0, 0, f.Width, f.Height), _
        System.Drawing.Imaging.MetafileFrameUnit.Pixel, System.Drawing.Imaging.EmfType.EmfPlusDual)

        ' EmfPlusDual records both EMF+ and classic EMF records, so readers without EMF+ support
        ' can still play the file; every drawing call below is recorded through this Graphics.
        GrapheEcran = Graphics.FromImage(MeMetaFichier)

        'Lissage du texte
        GrapheEcran.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias

        GrapheEcran.Clear(Color.WhiteSmoke)
        ' Reset so that legend placement for this map starts again from zero.
        LegendeLastY = 0

        'Dessin des surfaces, contours et habillage
        DessinerContoursSurfaces(Fond, GrapheEcran, NomCalqueContours, CouleurContours, CouleurSurfaces)
        DessinerHabillageCercles(Fond, GrapheEcran, NomCalqueHabillage, CouleurHabillage)

        'Calcul des rayons des cercles

        Dim RayonsMinMaxI(nLignes_Q_) As Integer
        ' Each array has nLignes_Q_ + 1 slots because a VB upper bound is inclusive; rows are used
        ' from index 1 and the drawing loop leaves slot 0 untouched.
        Dim IdenCercles(nLignes_Q_) As String
        Dim NomCercles(nLignes_Q_) As String
        Dim ValMinMaxCercles(nLignes_Q_) As Double
        Dim YaPositifNegatif As Boolean = False

        ' CalculerRayonCercles fills the four arrays and the positive/negative flag through its
        ' arguments, and they must be ready before CarteCerclesCombin4 reads them.
        CalculerRayonCercles(nLignes_Q_, Data_Q_, Data_Iden_Q_, Data_Nom_Q_, PixelsMaximum, VmaxCercle, _
                              RayonsMinMaxI, IdenCercles, NomCercles, ValMinMaxCercles, YaPositifNegatif)

        CarteCerclesCombin4(Fond, GrapheEcran, NomCalquePoints, NomVarCercle, nLignes_Q_, _
                            IdenCercles, RayonsMinMaxI, ValMinMaxCercles, NomCercles, CouleurCirconf, _
                            PixelsMaximum, VmaxCercle, YaPositifNegatif, _
                            NomVarNominal, nLignes_N_, Data_N_, Data_Iden_N_, _
                            CouleurContours, nModalites, Modalites, ModalitesEffectifs, ModalitesCouleurs, Langue)

        FaitAvecCoucouCarto(GrapheEcran)
        ' Disposing of the Graphics and then the metafile completes and closes the file; only
        ' after that is the reference handle released and the picture box freed.
        GrapheEcran.Dispose()
        MeMetaFichier.Dispose()
        LigneGraphique.ReleaseHdc(EcranControl)
        LigneGraphique.Dispose()
        f.Dispose()

    End Sub

#Region "Subs"
    ''' <summary>
    ''' Fills and outlines one circle per quantitative row that has a matching point, colours it by
    ''' its category, then draws the category legend and the circle-size legend.
    ''' </summary>
    Private Sub CarteCerclesCombin4(ByVal Fond As Obj_FondCarte, ByVal AffichageCarte As Graphics, _
                                        ByVal NomCalquePoints As String, ByVal NomVarCercle As String, _
                                        ByVal nLignes_Q_ As Long, ByVal IdenCercles() As String, _
                                        ByVal RayonsCercles() As Integer, ByVal ValCercles() As Double, _
                                        ByVal NomCercles() As String, ByVal CouleurCirconf As Long, _
                                        ByVal PixelsMaximum As Double, ByVal VmaxCercle As Double, _
                                        ByVal YaPositifNegatif As Boolean, _
                                        ByVal NomVarNominal As String, ByVal nLignes_N_ As Long, _
                                        ByVal Data_N_() As String, ByVal Data_Iden_N_() As String, _
                                        ByVal CouleurContours As Long, ByVal nModalites As Long, ByVal Modalites() As String, _
                                        ByVal ModalitesEffectifs() As Double, ByVal ModalitesCouleurs() As Double, _
                                        ByVal Langue As String)

        Dim TracerCercleOrig As Point

        Dim CouleurR, CouleurV, CouleurB As Integer
        Dim Crayon As New Pen(Drawing.Color.Black, 0.2)
        Dim pinceau As System.Drawing.SolidBrush

        Dim YaGris As Boolean = False

        Dim i_ As Long
        Dim taille As Integer
        Dim R As Integer
        Dim CouleurFond As Long

        CouleurR = 0
        CouleurV = 0
        CouleurB = 0
        ' The outline pen takes the circumference colour; when positive and negative values are
        ' separated, its colour and width are overwritten and stay so for the rest of the loop.
        Decimal_RGB(CouleurCirconf, CouleurR, CouleurV, CouleurB)
        Crayon.Color = Color.FromArgb(CouleurR, CouleurV, CouleurB)

        ' One brush serves every circle: RechercherCouleurCercleModal rewrites its Color before
        ' each fill, so the colour set here is only a starting value.
        pinceau = New SolidBrush(Color.White)
        CouleurR = 0
        CouleurV = 0
        CouleurB = 0
        Decimal_RGB(CouleurFond, CouleurR, CouleurV, CouleurB)
        pinceau.Color = Color.FromArgb(CouleurR, CouleurV, CouleurB)

        For Each CalqueEnCours As Object In Fond.Calques
            If CalqueEnCours.TypeCalque = "ponctuel" And _
                CalqueEnCours.NomCalque = NomCalquePoints Then

                ' Rows are visited from last to first, so a circle drawn later (lower index)
                ' covers any earlier one it overlaps.
                For i_ = nLignes_Q_ To 1 Step -1
                    ' Every point of the layer is scanned for each row, and a match leaves this
                    ' inner loop through Exit For, so each row yields at most one circle.
                    For Each e As Object In CalqueEnCours.ElementsCalques
                        TracerCercleOrig = e.coordEcran(0)

                        Dim IdenEnCours As String = e.iden

                        If IdenCercles(i_) = IdenEnCours Then

                            R = RayonsCercles(i_)

                            taille = R * 2

                            RechercherCouleurCercleModal(IdenEnCours, nLignes_N_, Data_Iden_N_, Data_N_, _
                                                         nModalites, Modalites, ModalitesCouleurs, pinceau)
                            ' A pure white fill marks a circle whose identifier found no category
                            ' colour, or whose category is coloured white; YaGris carries this to
                            ' the category legend.
                            If pinceau.Color.R = 255 And pinceau.Color.G = 255 And pinceau.Color.B = 255 Then
                                YaGris = True
                            End If
                            ' The circle is centred on the point: with a point at (100, 50) and R
                            ' = 10, the bounding box is (90, 40, 20, 20).
                            AffichageCarte.FillEllipse(pinceau, TracerCercleOrig.X - R, TracerCercleOrig.Y - R, taille, taille)


                            ' Without sign separation the outline keeps the circumference colour
                            ' at width 0.2.
                            If YaPositifNegatif = False Then '= False car on ne veut pas de différenciation 
                                'positifs et négatifs

                                AffichageCarte.DrawEllipse(Crayon, TracerCercleOrig.X - R, TracerCercleOrig.Y - R, taille, taille)
                                Exit For

                            Else ' c'est à dire différenciation positifs et negatifs
                                Crayon.Width = 1

                                ' Zero counts as positive and gets a red outline; negative values
                                ' get blue; both are drawn at width 1.
                                If ValCercles(i_) >= 0 Then   ' alors l'indicateur est positif
                                    Crayon.Color = Color.Red
                                    AffichageCarte.DrawEllipse(Crayon, TracerCercleOrig.X - R, TracerCercleOrig.Y - R, taille, taille)
                                    Exit For
                                Else
                                    Crayon.Color = Color.Blue    ' bleu pour que cela soit visible 
                                    AffichageCarte.DrawEllipse(Crayon, TracerCercleOrig.X - R, TracerCercleOrig.Y - R, taille, taille)
                                    Exit For
                                End If
                            End If

                        End If


                    Next

                Next

            End If
        Next

        ' Both legends are drawn after all the circles; the circle legend receives the same radii
        ' and values used here, plus the layout key TYPEB.
        LegendeModalites(AffichageCarte, NomVarNominal, YaGris, nModalites, Modalites, ModalitesEffectifs, ModalitesCouleurs, Langue)
        LegendeCerclesCombin(AffichageCarte, NomVarCercle, _
                             nLignes_Q_, _
                          RayonsCercles, ValCercles, NomCercles, _
                            CouleurFond, CouleurCirconf, PixelsMaximum, VmaxCercle, YaPositifNegatif, _
                            "TYPEB")
        Crayon.Dispose()
        pinceau.Dispose()

    End Sub

#End Region


    'Subs ajoutées
    Private Sub RechercherCouleurCercleModal(ByVal IdenFond As String, ByVal nLignes_N_ As Long, ByVal Data_Iden_N_() As String, _
    ByVal Data_N_() As String, ByVal nModalites As Long, ByVal Modalites() As String, ByVal ModalitesCouleurs() As Double, _
                                             ByRef Brosse As SolidBrush _
                                                    )
        ' Looks up the fill colour of one map identifier: each nominal row with that identifier is
        ' checked against the category list, and the colour of the matching category is applied to
        ' the brush passed in.
        Dim CouleurR, CouleurV, CouleurB As Integer
        Dim Cercle_Q_ As Long
        ' 16777215 is &HFFFFFF, white; it stays the colour when no row or no category matches.
        Dim CouleurModal As Long = 16777215 'blanc
        Dim Iden As String
        Dim ModaliteContour As String
        Dim i_Iden, j_ As Long


        ' The whole table is scanned without stopping, so when several rows carry the identifier,
        ' the last one whose category is found sets the colour. A row whose category is absent
        ' leaves the previous colour in place.
        For i_Iden = 1 To nLignes_N_
            Iden = Data_Iden_N_(i_Iden)
            If Iden = IdenFond Then
                Cercle_Q_ = Cercle_Q_ + 1
                ModaliteContour = Data_N_(i_Iden)
                'Recherche de la modalite correspondant à la ModaliteContour

                For j_ = 1 To nModalites
                    ' Categories are compared as exact strings, and the first equal entry in the
                    ' list wins.
                    If ModaliteContour = Modalites(j_) Then
                        CouleurModal = ModalitesCouleurs(j_)
                        Exit For
                    End If
                Next
            End If
        Next
        CouleurR = 0
        CouleurV = 0
        CouleurB = 0
        Decimal_RGB(CouleurModal, CouleurR, CouleurV, CouleurB)
        ' Only the Color of the caller's brush changes; the brush object is the one
        ' CarteCerclesCombin4 created and disposes of.
        Brosse.Color = Color.FromArgb(CouleurR, CouleurV, CouleurB)
    End Sub

End Class
