' Renders a base map into an EMF+ metafile on disk from up to three named layers of the map
' background: a polygon layer, a dressing polygon layer and a point layer with optional identifier
' and name labels. TracerCarteFond owns the surface and decides, from which layers are requested,
' both the stacking order and whether the dressing is filled. The three public drawing methods
' each find their layer in Fond.Calques by type and name and draw its elements from their screen
' coordinates. Each drawing method returns at once when given an empty layer name.
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports System.Windows.Forms


Public Class Obj_CarteFond
    Public Sub TracerCarteFond(ByVal Fond As Obj_FondCarte, ByVal MetaFichierCarte As String, ByVal Langue As String, _
                               ByVal YaCalqueSurfacique As Boolean, _
                               ByVal NomCalqueSurfacique As String, ByVal CouleurSurfacique As Long, _
                               ByVal YaCalquePonctuel As Boolean, _
                               ByVal NomCalquePonctuel As String, ByVal CouleurPonctuel As Long, _
                               ByVal YaCalqueHabillage As Boolean, _
                               ByVal NomCalqueHabillage As String, ByVal CouleurHabillage As Long, _
                               ByVal nLignesIdenFond As Long, ByVal TracerFondIden() As String, ByVal TracerFondNoms() As String, _
                               ByVal EcrireIden As Boolean, ByVal EcrireNoms As Boolean, _
                               ByVal CouleurArrierePlan As Long)

        Dim LigneGraphique As Graphics
        Dim GrapheEcran As Graphics
        Dim EcranControl As IntPtr

        ' The picture box is not displayed; it only provides a screen device context and the 950
        ' by 750 frame for the metafile.
        Dim f As New System.Windows.Forms.PictureBox
        f.Width = 950
        f.Height = 750

        LigneGraphique = f.CreateGraphics
        EcranControl = LigneGraphique.GetHdc

        'Supression s'il existe du métafichier
        If System.IO.File.Exists(MetaFichierCarte) Then
            System.IO.File.Delete(MetaFichierCarte)
        End If

        'Creation d'un metafichier
        Dim MeMetaFichier As Imaging.Metafile = New Imaging.Metafile(MetaFichierCarte, _
        EcranControl, New Rectangle(0, 0, f.Width, f.Height), _
        System.Drawing.Imaging.MetafileFrameUnit.Pixel, System.Drawing.Imaging.EmfType.EmfPlusDual)
        ' From here on, every draw call is recorded into the file as EMF+ plus classic EMF
        ' records.
        GrapheEcran = Graphics.FromImage(MeMetaFichier)

        'Lissage du texte
        GrapheEcran.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
        GrapheEcran.Clear(Color.WhiteSmoke)

        ' Dressing lines are 0.6 thick over an empty background and 1.5 thick when drawn over
        ' filled polygons.
        Dim EpaisseurTraitHabillage As Double = 0.6
        If YaCalqueSurfacique Then
            DessinFondSurfacique(Fond, GrapheEcran, NomCalqueSurfacique, CouleurSurfacique, CouleurArrierePlan)
            EpaisseurTraitHabillage = 1.5
            If YaCalqueHabillage Then
                ' Over the polygon layer the dressing is passed -1 as its background colour, so it
                ' is drawn as outlines only and does not hide the polygons.
                DessinFondHabillage(Fond, GrapheEcran, NomCalqueHabillage, CouleurHabillage, EpaisseurTraitHabillage, -1)
            End If
            ' Points come last so they sit above both polygon layers.
            If YaCalquePonctuel Then
                DessinFondPonctuel(Fond, GrapheEcran, NomCalquePonctuel, CouleurPonctuel, _
                                   nLignesIdenFond, TracerFondIden, TracerFondNoms, _
                                    EcrireIden, EcrireNoms)
            End If
        Else
            'PAS DE CALQUE SURFACIQUE AU FOND

            If YaCalquePonctuel Then
                ' In this branch the dressing is drawn only when a point layer is also requested;
                ' with neither layer, the file holds just the cleared background and the credit.
                If YaCalqueHabillage Then
                    ' Without a polygon layer, the dressing polygons are filled with the
                    ' background colour, giving the surface under the points.
                    DessinFondHabillage(Fond, GrapheEcran, NomCalqueHabillage, CouleurHabillage, EpaisseurTraitHabillage, CouleurArrierePlan)
                End If

                DessinFondPonctuel(Fond, GrapheEcran, NomCalquePonctuel, CouleurPonctuel, _
                                   nLignesIdenFond, TracerFondIden, TracerFondNoms, _
                                    EcrireIden, EcrireNoms)
            End If
        End If

        FaitAvecCoucouCarto(GrapheEcran)


        '------------------------------------
        GrapheEcran.Dispose()
        ' The Graphics must be disposed of before the metafile so the recording is complete when
        ' the file closes; the device context is released only afterwards.
        MeMetaFichier.Dispose()
        LigneGraphique.ReleaseHdc(EcranControl)
        LigneGraphique.Dispose()
        f.Dispose()

    End Sub

#Region "Sub DessinFondSurfacique"
    ''' <summary>
    ''' Fills every polygon of each matching layer with the background colour and outlines it in the
    ''' layer colour; filling before outlining keeps the outline visible.
    ''' </summary>
    Public Sub DessinFondSurfacique(ByVal Fond As Obj_FondCarte, ByVal AffichageCarte As Graphics, _
                                      ByVal NomCalqueSurfacique As String, ByVal CouleurSurfacique As Long, _
                                      ByVal CouleurArrierePlan As Long)

        If NomCalqueSurfacique = "" Then Exit Sub
        Dim pinceau As SolidBrush
        Dim Crayon As New Pen(Color.Black, 0.6)
        Dim CouleurR, CouleurV, CouleurB As Integer
        Dim TracerLigne() As Point

        CouleurR = 0
        CouleurV = 0
        CouleurB = 0
        Decimal_RGB(CouleurSurfacique, CouleurR, CouleurV, CouleurB)
        Crayon.Color = Color.FromArgb(CouleurR, CouleurV, CouleurB)

        pinceau = New SolidBrush(Color.White)
        Decimal_RGB(CouleurArrierePlan, CouleurR, CouleurV, CouleurB)
        pinceau.Color = Color.FromArgb(CouleurR, CouleurV, CouleurB)

        With Fond
            For Each i As Object In .Calques
                ' Both type and name must match; if several layers share that type and name, all
                ' of them are drawn.
                If i.TypeCalque = "surfacique" And i.NomCalque = NomCalqueSurfacique Then
                    For Each ElementCalque As Object In i.ElementsCalques
                        TracerLigne = ElementCalque.coordEcran
                        AffichageCarte.FillPolygon(pinceau, TracerLigne)
                        AffichageCarte.DrawPolygon(Crayon, TracerLigne)
                    Next
                End If
            Next
        End With
        Crayon.Dispose()
        pinceau.Dispose()

    End Sub
#End Region

#Region "Sub DessinFondHabillage"
    ''' <summary>
    ''' Draws the dressing polygons in CouleurHabillage at the given line width, optionally filled
    ''' first with the background colour.
    ''' </summary>
    Public Sub DessinFondHabillage(ByVal Fond As Obj_FondCarte, ByVal AffichageCarte As Graphics, _
                                        ByVal NomCalqueHabillage As String, ByVal CouleurHabillage As Long, _
                                        ByVal EpaisseurTraitHabillage As Long, ByVal CouleurArrierePlan As Long)

        If NomCalqueHabillage = "" Then Exit Sub

        Dim pinceau As SolidBrush
        Dim Crayon As New Pen(Color.Black, EpaisseurTraitHabillage)
        Dim CouleurR, CouleurV, CouleurB As Integer
        Dim TracerLigne() As Point

        CouleurR = 0
        CouleurV = 0
        CouleurB = 0
        Decimal_RGB(CouleurHabillage, CouleurR, CouleurV, CouleurB)
        Crayon.Color = Color.FromArgb(CouleurR, CouleurV, CouleurB)

        pinceau = New SolidBrush(Color.White)
        ' A negative CouleurArrierePlan means outline only: the brush keeps white but is not used,
        ' and each polygon gets just DrawPolygon.
        If CouleurArrierePlan >= 0 Then
            Decimal_RGB(CouleurArrierePlan, CouleurR, CouleurV, CouleurB)
            pinceau.Color = Color.FromArgb(CouleurR, CouleurV, CouleurB)
        End If

        With Fond
            For Each i As Object In .Calques
                ' The dressing layer is searched among layers of type surfacique, so it must be a
                ' polygon layer.
                If i.TypeCalque = "surfacique" And i.NomCalque = NomCalqueHabillage Then
                    For Each ElementCalque As Object In i.ElementsCalques
                        TracerLigne = ElementCalque.coordEcran
                        If CouleurArrierePlan >= 0 Then
                            AffichageCarte.FillPolygon(pinceau, TracerLigne)
                        End If
                        AffichageCarte.DrawPolygon(Crayon, TracerLigne)
                    Next
                End If
            Next
        End With
        Crayon.Dispose()
        pinceau.Dispose()

    End Sub
#End Region

#Region "Sub DessinFondPonctuel"
    ''' <summary>
    ''' Marks each point of the matching point layer with a 2 by 2 dot and writes its identifier,
    ''' its name or both in 5-pixel black text to the right of the point.
    ''' </summary>
    Public Sub DessinFondPonctuel(ByVal Fond As Obj_FondCarte, ByVal AffichageCarte As Graphics, _
                                       ByVal NomCalquePonctuel As String, ByVal CouleurPonctuel As Long, _
                                        ByVal nLignesIdenFond As Long, ByVal TracerFondIden() As String, ByVal TracerFondNoms() As String, _
                                       ByVal EcrireIden As Boolean, ByVal EcrireNoms As Boolean)

        If NomCalquePonctuel = "" Then Exit Sub
        ' Size 5 is in pixels, matching the pixel offsets used to place the labels below.
        Dim police As New Font("Arial Narrow", 5, FontStyle.Regular, GraphicsUnit.Pixel)
        Dim pinceau As SolidBrush
        Dim pinceau3 As SolidBrush = New SolidBrush(Drawing.Color.Black)
        Dim Crayon As Pen
        Dim CouleurR, CouleurV, CouleurB As Integer
        Dim TracerPoint As Point
        Dim TracerIden As String
        Dim Compteur As Long
        Dim Decalx, Decaly As Integer
        Dim EpaisseurTrait, CouleurCirconf, CouleurArrierePlan As Long

        Crayon = New Pen(Color.Black, EpaisseurTrait)

        CouleurR = 0
        CouleurV = 0
        CouleurB = 0

        Decimal_RGB(CouleurCirconf, CouleurR, CouleurV, CouleurB)
        Crayon.Color = Color.FromArgb(CouleurR, CouleurV, CouleurB)

        pinceau = New SolidBrush(Color.White)
        If CouleurArrierePlan >= 0 Then
            Decimal_RGB(CouleurPonctuel, CouleurR, CouleurV, CouleurB)
            pinceau.Color = Color.FromArgb(CouleurR, CouleurV, CouleurB)
        End If

        With Fond
            For Each i As Object In .Calques
                If i.TypeCalque = "ponctuel" And i.NomCalque = NomCalquePonctuel Then
                    For Each ElementCalque As Object In i.ElementsCalques
                        ' Only the first screen coordinate of a point element is used as its
                        ' position.
                        TracerPoint = ElementCalque.coordEcran(0)
                        'Tracé d'un petit cercle
                        AffichageCarte.FillEllipse(pinceau, TracerPoint.X - 1, TracerPoint.Y - 1, 2, 2)
                        'Tracé de l'Iden
                        TracerIden = ElementCalque.iden
                        ' With only one label, it sits 3 pixels above the point; with both, the
                        ' identifier moves 5 pixels up and the name sits at the point's height,
                        ' stacking the two. For a point at (200, 100) with both labels, the
                        ' identifier is drawn at (202, 95) and the name at (202, 100).
                        If EcrireIden Then
                            If EcrireNoms = False Then
                                Decalx = TracerPoint.X + 2
                                Decaly = TracerPoint.Y - 3
                            Else
                                Decalx = TracerPoint.X + 2
                                Decaly = TracerPoint.Y - 5
                            End If
                            AffichageCarte.DrawString(TracerIden, police, pinceau3, Decalx, Decaly)
                        End If
                        'RECHERCHER LE NOM EN FONCTION DE L'IDEN DANS LE TABLEAU 
                        If EcrireNoms Then
                            ' Names are found by a linear scan of the 1-based identifier table:
                            ' the first equal identifier supplies the name, and an identifier
                            ' absent from the table gets no name.
                            For Compteur = 1 To nLignesIdenFond
                                If TracerFondIden(Compteur) = TracerIden Then
                                    If EcrireIden = False Then
                                        Decalx = TracerPoint.X + 2
                                        Decaly = TracerPoint.Y - 3
                                    Else
                                        Decalx = TracerPoint.X + 2
                                        Decaly = TracerPoint.Y
                                    End If
                                    AffichageCarte.DrawString(TracerFondNoms(Compteur), police, pinceau3, Decalx, Decaly)
                                    Exit For
                                End If
                            Next
                        End If
                    Next
                End If
            Next
        End With
        police.Dispose()
        pinceau.Dispose()
        pinceau3.Dispose()
        Crayon.Dispose()

    End Sub
#End Region
End Class
