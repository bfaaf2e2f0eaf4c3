' Renders three kinds of combined thematic map into an enhanced metafile. The first is a classed
' choropleth of a ratio variable with proportional circles (Obj_CarteCombin1). The second is
' proportional circles filled with the class colour of a ratio variable, over plainly coloured
' surfaces (Obj_CarteCombin2). The third is a categorical choropleth with proportional circles
' (Obj_CarteCombin3). Each public Tracer method sets up a 950×750-pixel recording surface and
' prepares the colouring data. It draws the base layers, then the circles sized by
' CalculerRayonCercles, and finally closes the metafile. The circle and ratio-variable arrays used
' here are read from index 1 up to their row counts, and LegendeLastY is reset to 0 before each
' map's legends are drawn.
Option Explicit On
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Math
''' <summary>
''' Combined map type 1: a classed choropleth of the ratio variable on the surface layer, the
''' overlay layer above it, then proportional circles on the point layer.
''' </summary>
Public Class Obj_CarteCombin1
#Region "Carto Discrétisée Combinée 1 voir 2 et 3 ..."
    ''' <summary>
    ''' Drawing order matters, because each step paints over the earlier ones and the closing call
    ''' must come before the Graphics and metafile are disposed. The R arrays feed the classes and
    ''' the choropleth, while the Q arrays feed only the circles. Each variable is therefore joined
    ''' to the map features separately by identifier.
    ''' </summary>
    Public Sub TracerCarteCombin1(ByVal Fond As Obj_FondCarte, ByVal MetaFichierCarte As String, ByVal Langue As String, ByVal nLignes_R_ As Long, ByVal Data_R_() As Double, ByVal Data_Iden_R_() As String, ByVal Data_Nom_R_() As String, ByVal NomVarRapport As String, ByVal Discretisation As String, ByVal Nclasses As Integer, ByVal NclassesUtil As Integer, ByVal BornesUtil() As Double, ByVal Couleurs As String, ByVal NomCalqueSurfacique As String, ByVal YaNom As Boolean, ByVal ValeurDivergence As Double, ByVal InversionGammeCouleurs As Boolean, ByVal TracerContours As Boolean, ByVal CouleurContours As Long, ByVal NomCalqueHabillage As String, ByVal CouleurHabillage As Long, ByVal NomCalquePoints As String, ByVal nLignes_Q_ As Long, ByVal Data_Q_() As Double, ByVal Data_Iden_Q_() As String, ByVal Data_Nom_Q_() As String, ByVal NomVarCercle As String, ByVal VmaxCercle As Double, ByVal PixelsMaximum As Double, ByVal CouleurDisque As Long, ByVal CouleurCirconf As Long)

        ' The off-screen PictureBox only supplies a device context; its 950×750 size also sets the
        ' metafile frame below, so changing it changes the size of the output image.
        Dim objFormTrav As New PictureBox
        objFormTrav.Width = 950
        objFormTrav.Height = 750
        Dim G As Graphics = objFormTrav.CreateGraphics
        Dim hdc As IntPtr = G.GetHdc

        ' Any previous map at this path is removed before recording starts.
        If File.Exists(MetaFichierCarte) = True Then File.Delete(MetaFichierCarte)

        ' The reference hdc gives the metafile its device resolution and the frame is given in
        ' pixels. EmfPlusDual stores both GDI+ records and classic EMF records, so readers that
        ' only understand EMF can still display the map.
        Dim emf As Metafile = New Metafile(MetaFichierCarte, hdc, New Rectangle(0, 0, objFormTrav.Width, objFormTrav.Height), MetafileFrameUnit.Pixel, EmfType.EmfPlusDual)
        Dim AffichageCarte As Graphics = Graphics.FromImage(emf)
        AffichageCarte.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
        AffichageCarte.Clear(Color.WhiteSmoke)
        ' Born holds Nclasses + 1 values, indices 0 to Nclasses, and is filled in place by
        ' InitialiserDiscrétisation before anything is coloured.
        Dim Born() As Double = New Double(Nclasses) {}


        InitialiserDiscrétisation(Discretisation, Nclasses, nLignes_R_, Data_R_, Born, NclassesUtil, BornesUtil)

        ' The colour arrays start with a single element. Colours are later read per class up to
        ' index Nclasses, so InitialiserGammeCouleurs must size and fill them.
        Dim Couleur_B(0), Couleur_G(0), Couleur_R(0) As Integer

        InitialiserGammeCouleurs(Couleurs, Nclasses, Born, ValeurDivergence, Couleur_R, Couleur_G, Couleur_B, InversionGammeCouleurs)

        ' Statistiques has one row per class index 0 to Nclasses and four columns. It is computed
        ' before drawing because the choropleth routine receives it.
        Dim Statistiques(Nclasses, 3) As Double
        StatistiquesParClasse(nLignes_R_, Data_R_, Nclasses, Born, Statistiques)

        ' LegendeLastY is reset here, before any legend is drawn, so a value left from an earlier
        ' map is not reused.
        LegendeLastY = 0
        CarteChoroRapport(Fond, AffichageCarte, NomCalqueSurfacique, NomVarRapport, nLignes_R_, Data_R_, Data_Iden_R_, Discretisation, Born, Nclasses, Couleur_R, Couleur_G, Couleur_B, TracerContours, CouleurContours, Langue, Statistiques)

        ' The overlay layer is drawn after the choropleth so its lines stay visible above the
        ' coloured areas.
        DessinerHabillage(Fond, AffichageCarte, NomCalqueHabillage, CouleurHabillage, TracerContours)

        ' The circle arrays get nLignes_Q_ + 1 slots because rows are addressed from 1 to
        ' nLignes_Q_; slot 0 is not read by the circle loop.
        Dim RayonsCercles(CInt(nLignes_Q_)) As Integer
        Dim IdenCercles(CInt(nLignes_Q_)) As String
        Dim NomCercles(CInt(nLignes_Q_)) As String
        Dim ValCercles(CInt(nLignes_Q_)) As Double
        Dim YAPositifNegatif As Boolean = False
        ' CalculerRayonCercles fills the four arrays in place and may set YAPositifNegatif to
        ' True. When it is True, the circle routine colours each circle red for values of 0 or
        ' more and blue for negative values, instead of using CouleurDisque.
        CalculerRayonCercles(nLignes_Q_, Data_Q_, Data_Iden_Q_, Data_Nom_Q_, PixelsMaximum, VmaxCercle, RayonsCercles, IdenCercles, NomCercles, ValCercles, YAPositifNegatif)


        ' Circles come after the choropleth and overlay so they sit on top of both.
        CarteCerclesCombin1(Fond, AffichageCarte, NomCalquePoints, NomVarCercle, nLignes_Q_, IdenCercles, RayonsCercles, ValCercles, NomCercles, CouleurDisque, CouleurCirconf, PixelsMaximum, VmaxCercle, YAPositifNegatif)


        ' FaitAvecCoucouCarto is called last on the same Graphics, so whatever it draws lies above
        ' the whole map.
        FaitAvecCoucouCarto(AffichageCarte)
        ' Disposing the drawing Graphics ends the recording, and the metafile is disposed next so
        ' the file is closed. Only then is the reference hdc released and its Graphics disposed,
        ' since a GetHdc must be paired with ReleaseHdc before that Graphics is freed.
        AffichageCarte.Dispose()
        emf.Dispose()
        G.ReleaseHdc(hdc)
        G.Dispose()
        objFormTrav.Dispose()
    End Sub
    ''' <summary>
    ''' Draws one circle per Q row on the matching point feature, then the circle legend. Each disk
    ''' has diameter 2 × radius and is centred on the feature's screen position. For example, radius
    ''' 12 at (300, 200) fills the 24-pixel box starting at (288, 188). It then gets an outline in
    ''' CouleurCirconf drawn with a 0.2-pixel pen.
    ''' </summary>
    Private Sub CarteCerclesCombin1(ByVal Fond As Obj_FondCarte, ByRef AffichageCarte As Graphics, ByVal NomCalquePoints As String, ByVal NomVarCercle As String, ByVal nLignes_Q_ As Long, ByVal IdenCercles() As String, ByVal RayonsCercles() As Integer, ByVal ValCercles() As Double, ByVal NomCercles() As String, ByVal CouleurDisque As Long, ByVal CouleurCirconf As Long, ByVal PixelsMaximum As Double, ByVal VmaxCercle As Double, ByVal YaPositifNegatif As Boolean)
        Dim pen As New System.Drawing.Pen(Color.Black, 0.2)
        Dim r As Integer = 0, g As Integer = 0, b As Integer = 0
        Decimal_RGB(CouleurCirconf, r, g, b)
        pen.Color = Color.FromArgb(r, g, b)

        Dim brush As New SolidBrush(Color.White)
        r = 0 : g = 0 : b = 0
        Decimal_RGB(CouleurDisque, r, g, b)
        brush.Color = Color.FromArgb(r, g, b)
        Dim Diametre, Rayon As Integer
        Dim PointCentre As Point
        Dim IdenEnCours As String
        For Each CalqueEnCours In Fond.Calques
            With CalqueEnCours
                ' Only point layers whose name equals NomCalquePoints are used; if several layers
                ' pass both tests, circles are drawn on each of them.
                If (.TypeCalque = "ponctuel") And (.NomCalque = NomCalquePoints) Then
                    ' Rows are walked from last to first, so the circle of row 1 is painted last
                    ' and lies on top wherever circles overlap.
                    For IndexLigne As Long = nLignes_Q_ To 1 Step -1
                        For Each Elemt In CalqueEnCours.ElementsCalques
                            With Elemt
                                ' The centre is the element's first screen coordinate, and its
                                ' identifier is compared as text, so identifiers in IdenCercles
                                ' must be written exactly as CStr renders them.
                                PointCentre = .coordEcran(0)
                                IdenEnCours = CStr(.iden)
                                ' Every row is checked against every element, so cost grows with
                                ' rows × elements. A row with no matching element draws nothing.
                                ' Exit For stops at the first matching element, so an identifier
                                ' repeated on the layer still gets only one circle per row.
                                If IdenCercles(IndexLigne) = IdenEnCours Then
                                    Rayon = RayonsCercles(IndexLigne)
                                    Diametre = Rayon * 2

                                    If Not YaPositifNegatif Then
                                        AffichageCarte.FillEllipse(brush, PointCentre.X - Rayon, PointCentre.Y - Rayon, Diametre, Diametre)
                                    Else

                                        ' In sign mode the brush colour is overwritten for each
                                        ' circle, so the CouleurDisque colour set above is not
                                        ' used for any of them.
                                        Select Case ValCercles(IndexLigne)
                                            Case Is >= 0
                                                brush.Color = Color.Red
                                                AffichageCarte.FillEllipse(brush, PointCentre.X - Rayon, PointCentre.Y - Rayon, Diametre, Diametre)
                                            Case Else
                                                brush.Color = Color.Blue
                                                AffichageCarte.FillEllipse(brush, PointCentre.X - Rayon, PointCentre.Y - Rayon, Diametre, Diametre)
                                        End Select
                                    End If

                                    ' The outline is drawn after the fill so the border stays
                                    ' visible in both colouring modes.
                                    AffichageCarte.DrawEllipse(pen, PointCentre.X - Rayon, PointCentre.Y - Rayon, Diametre, Diametre)
                                    Exit For
                                End If
                            End With
                        Next
                    Next

                End If
            End With
        Next

        ' The circle legend is drawn after all circles, with style "TYPEA", from the same radii,
        ' values and names used on the map.
        LegendeCerclesCombin(AffichageCarte, NomVarCercle, nLignes_Q_, RayonsCercles, ValCercles, NomCercles, CouleurDisque, CouleurCirconf, PixelsMaximum, VmaxCercle, YaPositifNegatif, "TYPEA")
        pen.Dispose()
        brush.Dispose()

    End Sub

#End Region

End Class
''' <summary>
''' Combined map type 2: no choropleth; surfaces take a single colour and each circle is filled with
''' the class colour of the ratio variable for its identifier.
''' </summary>
Public Class Obj_CarteCombin2
#Region "Carto Combinée 2 Cercles sur Discretisée"
    ''' <summary>
    ''' The ratio variable is still classed, coloured and summarised here, but its results serve
    ''' only the circle fill colours, the class legend and the histogram. The base layers are plain
    ''' contours and surfaces, followed by the overlay.
    ''' </summary>
    Public Sub TracerCarteCombin2(ByVal Fond As FondDeCarte.Obj_FondCarte, ByVal MetaFichierCarte As String, ByVal Langue As String, ByVal nLignes_Q_ As Long, ByVal Data_Q_() As Double, ByVal Data_Iden_Q_() As String, ByVal Data_Nom_Q_() As String, ByVal NomVarCercle As String, ByVal NomCalquePoints As String, ByVal YaNom As Boolean, ByVal VmaxCercle As Double, ByVal PixelsMaximum As Double, ByVal CouleurCirconf As Long, ByVal NomCalqueHabillage As String, ByVal CouleurHabillage As Long, ByVal NomCalqueContours As String, ByVal CouleurContours As Long, ByVal CouleurSurfaces As Long, ByVal nLignes_R_ As Long, ByVal Data_R_() As Double, ByVal Data_Iden_R_() As String, ByVal Data_Nom_R_() As String, ByVal NomVarRapport As String, ByVal Discretisation As String, ByVal Nclasses As Integer, ByVal NclassesUtil As Integer, ByVal BornesUtil() As Double, ByVal Couleurs As String, ByVal ValeurDivergence As Double, ByVal InversionGammeCouleurs As Boolean)

        Dim objFormTrav As New PictureBox
        objFormTrav.Width = 950
        objFormTrav.Height = 750
        Dim G As Graphics = objFormTrav.CreateGraphics
        Dim hdc As IntPtr = G.GetHdc
        If File.Exists(MetaFichierCarte) = True Then File.Delete(MetaFichierCarte)

        Dim emf As Metafile = New Metafile(MetaFichierCarte, hdc, New Rectangle(0, 0, objFormTrav.Width, objFormTrav.Height), MetafileFrameUnit.Pixel, EmfType.EmfPlusDual)

        Dim AffichageCarte As Graphics = Graphics.FromImage(emf)
        AffichageCarte.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
        AffichageCarte.Clear(Color.WhiteSmoke)

        ' The colour lookup below treats Born(1) to Born(Nclasses) as class upper limits, so this
        ' array needs indices 0 to Nclasses.
        Dim Born() As Double = New Double(Nclasses) {}

        InitialiserDiscrétisation(Discretisation, Nclasses, nLignes_R_, Data_R_, Born, NclassesUtil, BornesUtil)

        Dim Couleur_B(0), Couleur_G(0), Couleur_R(0) As Integer

        InitialiserGammeCouleurs(Couleurs, Nclasses, Born, ValeurDivergence, Couleur_R, Couleur_G, Couleur_B, InversionGammeCouleurs)


        Dim Statistiques(Nclasses, 3) As Double
        StatistiquesParClasse(nLignes_R_, Data_R_, Nclasses, Born, Statistiques)

        LegendeLastY = 0


        ' All surfaces take CouleurSurfaces with CouleurContours outlines; class colours appear
        ' only on the circles drawn later.
        DessinerContoursSurfaces(Fond, AffichageCarte, NomCalqueContours, CouleurContours, CouleurSurfaces)

        DessinerHabillageCercles(Fond, AffichageCarte, NomCalqueHabillage, CouleurHabillage)

        Dim RayonsCercles(CInt(nLignes_Q_)) As Integer
        Dim IdenCercles(CInt(nLignes_Q_)) As String
        Dim NomCercles(CInt(nLignes_Q_)) As String
        Dim ValCercles(CInt(nLignes_Q_)) As Double
        Dim YAPositifNegatif As Boolean = False
        CalculerRayonCercles(nLignes_Q_, Data_Q_, Data_Iden_Q_, Data_Nom_Q_, PixelsMaximum, VmaxCercle, RayonsCercles, IdenCercles, NomCercles, ValCercles, YAPositifNegatif)


        ' Besides the circle data, this call receives the discretisation results because it also
        ' draws the class legend and the histogram after the circles.
        CarteCerclesCombin2(Fond, AffichageCarte, NomCalquePoints, NomVarCercle, nLignes_Q_, IdenCercles, RayonsCercles, ValCercles, NomCercles, CouleurCirconf, PixelsMaximum, VmaxCercle, YAPositifNegatif, LegendeLastY, NomVarRapport, Discretisation, nLignes_R_, Data_Iden_R_, Data_R_, Nclasses, Born, Couleur_R, Couleur_G, Couleur_B, Langue, Statistiques)

        FaitAvecCoucouCarto(AffichageCarte)
        AffichageCarte.Dispose()
        emf.Dispose()
        G.ReleaseHdc(hdc)
        G.Dispose()
        objFormTrav.Dispose()
    End Sub


    ''' <summary>
    ''' For each Q row matched to a point feature, the disk is filled with the colour of that
    ''' identifier's ratio class. The outline is thin and drawn in CouleurCirconf, or in sign mode
    ''' it is 1 pixel wide and coloured red or blue by sign.
    ''' </summary>
    Private Sub CarteCerclesCombin2(ByVal Fond As Obj_FondCarte, ByRef AffichageCarte As Graphics, ByVal NomCalquePoints As String, ByVal NomVarCercle As String, ByVal nLignes_Q_ As Long, ByVal IdenCercles() As String, ByVal RayonsCercles() As Integer, ByVal ValCercles() As Double, ByVal NomCercles() As String, ByVal CouleurCirconf As Long, ByVal PixelsMaximum As Double, ByVal VmaxCercle As Double, ByVal YaPositifNegatif As Boolean, ByVal LegendeLastY As Integer, ByVal NomVarRapport As String, ByVal Discretisation As String, ByVal nLignes_R_ As Long, ByVal Data_Iden_R_() As String, ByVal Data_R_() As Double, ByVal Nclasses As Integer, ByVal Born() As Double, ByVal couleur_R() As Integer, ByVal couleur_G() As Integer, ByVal couleur_B() As Integer, ByVal Langue As String, ByVal Statistiques(,) As Double)
        '  ==============================================================================================================================================================================================
        Dim pen As New System.Drawing.Pen(Color.Black, 0.2)
        Dim r As Integer = 0, g As Integer = 0, b As Integer = 0
        Decimal_RGB(CouleurCirconf, r, g, b)
        pen.Color = Color.FromArgb(r, g, b)

        Dim brush As New SolidBrush(Color.White)
        r = 0 : g = 0 : b = 0

        Dim CouleurDisqueCercle As Long
        Decimal_RGB(CouleurDisqueCercle, r, g, b)
        brush.Color = Color.FromArgb(r, g, b)
        Dim Diametre, Rayon As Integer
        Dim PointCentre As Point
        Dim IdenEnCours As String
        ' PasDeR becomes True as soon as one circle's lookup returns white, and it is handed to
        ' LegendeRapport after the loop.
        Dim PasDeR As Boolean = False
        For Each CalqueEnCours In Fond.Calques
            With CalqueEnCours
                If (.TypeCalque = "ponctuel") And (.NomCalque = NomCalquePoints) Then
                    For IndexLigne As Long = nLignes_Q_ To 1 Step -1
                        For Each Elemt In CalqueEnCours.ElementsCalques
                            With Elemt
                                PointCentre = .coordEcran(0)
                                IdenEnCours = CStr(.iden)
                                If IdenCercles(IndexLigne) = IdenEnCours Then
                                    Rayon = RayonsCercles(IndexLigne)
                                    Diametre = Rayon * 2
                                    'ICI IL FAUT RECUPERER LE COULEUR DE Rapport DANS LA CARTE
                                    RechercherCouleurCercleRapport(IdenEnCours, nLignes_R_, Data_Iden_R_, Data_R_, Nclasses, Born, couleur_R, couleur_G, couleur_B, brush)

                                    ' White is the colour the lookup gives when no class is found,
                                    ' for example when the identifier is absent from the R data or
                                    ' its value lies above the last bound.
                                    If brush.Color = Color.White Then PasDeR = True

                                    AffichageCarte.FillEllipse(brush, PointCentre.X - Rayon, PointCentre.Y - Rayon, Diametre, Diametre)

                                    If Not YaPositifNegatif Then
                                        AffichageCarte.DrawEllipse(pen, PointCentre.X - Rayon, PointCentre.Y - Rayon, Diametre, Diametre)
                                    Else
                                        ' In sign mode the pen width and colour changes persist
                                        ' for later circles. Every later circle in this mode sets
                                        ' its colour again, so only the width carries over.
                                        pen.Width = 1
                                        Select Case ValCercles(IndexLigne)
                                            Case Is >= 0
                                                pen.Color = Color.Red
                                                AffichageCarte.DrawEllipse(pen, PointCentre.X - Rayon, PointCentre.Y - Rayon, Diametre, Diametre)
                                            Case Else
                                                pen.Color = Color.Blue
                                                AffichageCarte.DrawEllipse(pen, PointCentre.X - Rayon, PointCentre.Y - Rayon, Diametre, Diametre)
                                        End Select

                                    End If

                                    Exit For
                                End If
                            End With
                        Next
                    Next

                End If
            End With
        Next
        ' Legends follow the circles in a fixed order: the class legend, then the histogram of the
        ' R values by class, then the circle legend with style "TYPEB".
        LegendeRapport(AffichageCarte, NomVarRapport, Discretisation, Born, Nclasses, couleur_R, couleur_G, couleur_B, PasDeR, Langue, Statistiques)

        HistogrammeInitialiser(AffichageCarte, nLignes_R_, Data_R_, Nclasses, Born, couleur_R, couleur_G, couleur_B)

        LegendeCerclesCombin(AffichageCarte, NomVarCercle, nLignes_Q_, RayonsCercles, ValCercles, NomCercles, CouleurDisqueCercle, CouleurCirconf, PixelsMaximum, VmaxCercle, YaPositifNegatif, "TYPEB")
        pen.Dispose()
        brush.Dispose()

    End Sub
    '========================================================================================
    'Procedure spécialement adaptée pour cette carte testée  sur IdenFOND
    'pour retrouver la  couleur de Périmère.
    Private Sub RechercherCouleurCercleRapport(ByVal IdenFond As String, nLignes_R_ As Long, Data_Iden_R_() As String, Data_R_() As Double, ByVal Nclasses As Integer, ByVal Born() As Double, ByVal couleur_R() As Integer, ByVal couleur_G() As Integer, ByVal couleur_B() As Integer, ByRef Brosse As SolidBrush)
        '====================================================================================================
        Dim i_ As Integer
        ' Finds the class of the ratio value whose identifier equals IdenFond and sets the brush
        ' to that class colour, or to white when no class is found. All rows are scanned without
        ' stopping, so with a repeated identifier the last row that falls in a class decides the
        ' colour.
        Dim IdenEnCours As String, ValRencont As Double
        i_ = 0
        For iImg = 1 To nLignes_R_
            IdenEnCours = Data_Iden_R_(iImg)
            If IdenEnCours = IdenFond Then
                ValRencont = Data_R_(iImg)
                ' Classes include their lower bound and exclude their upper one, except the last,
                ' which also takes its upper bound. With Born = {0, 10, 20, 30} and Nclasses = 3:
                ' 15 fails 15 < 10 and stops at j = 2; 10 also goes to class 2; 30 equals Born(3),
                ' so class 3; 35 matches nothing. Any value below Born(1), even under Born(0),
                ' lands in class 1.
                For j = 1 To Nclasses
                    If ValRencont < Born(j) Then
                        i_ = j : Exit For
                        'ICI GERER LES <=  Si Val VAUT EXACTEMENT UNE BORNE
                    ElseIf j = Nclasses AndAlso ValRencont = Born(j) Then
                        i_ = j : Exit For
                    End If
                Next
            End If
        Next
        ' i_ stays 0 when the identifier is absent or its value exceeds Born(Nclasses), which
        ' gives a white disk.
        Select Case i_
            Case 0
                Brosse.Color = Color.White
            Case Else
                ' Class j uses colour index j, so the arrays must reach index Nclasses. CByte
                ' requires each component to lie in 0 to 255, and a larger value raises an
                ' OverflowException.
                Brosse.Color = Color.FromArgb(CByte(couleur_R(i_)), CByte(couleur_G(i_)), CByte(couleur_B(i_)))
        End Select


    End Sub
#End Region
End Class
''' <summary>
''' Combined map type 3: a categorical choropleth of a nominal variable, the overlay layer, then
''' proportional circles drawn as in type 1.
''' </summary>
Public Class Obj_CarteCombin3
#Region "Carto Combinée 3 - Cercles sur Modalités."
    '========================================================================================
    Public Sub TracerCarteCombin3(ByVal Fond As FondDeCarte.Obj_FondCarte, ByVal MetaFichierCarte As String, ByVal Langue As String, ByVal nLignes_N_ As Long, ByVal Data_N_() As String, ByVal Data_Iden_N_() As String, ByVal Data_Nom_N_() As String, ByVal NomVarNominal As String, ByVal NomCalqueSurfacique As String, ByVal YaNom As Boolean, ByVal TracerContours As Boolean, ByVal CouleurContours As Long, ByVal NomCalqueHabillage As String, ByVal CouleurHabillage As Long, ByVal nModalites As Long, ByVal Modalites() As String, ByVal ModalitesEffectifs() As Double, ByVal ModalitesCouleurs() As Double, ByVal nLignes_Q_ As Long, ByVal Data_Q_() As Double, ByVal Data_Iden_Q_() As String, ByVal Data_Nom_Q_() As String, ByVal NomVarCercle As String, ByVal NomCalquePoints As String, ByVal VmaxCercle As Double, ByVal PixelsMaximum As Double, ByVal CouleurDisque As Long, ByVal CouleurCirconf As Long)

        ' Uses the same recording setup and disposal order as the other two map types. Surface
        ' colours come from the supplied categories, their counts and colours, so no class bounds
        ' are computed.
        Dim objFormTrav As New PictureBox
        objFormTrav.Width = 950
        objFormTrav.Height = 750
        Dim objgraph As Graphics = objFormTrav.CreateGraphics
        Dim hdc As IntPtr = objgraph.GetHdc

        If File.Exists(MetaFichierCarte) = True Then File.Delete(MetaFichierCarte)

        Dim emf As Metafile = New Metafile(MetaFichierCarte, hdc, New Rectangle(0, 0, objFormTrav.Width, objFormTrav.Height), MetafileFrameUnit.Pixel, EmfType.EmfPlusDual)
        Dim AffichageCarte As Graphics = Graphics.FromImage(emf)
        AffichageCarte.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
        AffichageCarte.Clear(Color.WhiteSmoke)

        LegendeLastY = 0

        ' The categorical choropleth is drawn first so the overlay and circles are painted over
        ' it.
        CarteChoroModal(Fond, AffichageCarte, NomCalqueSurfacique, NomVarNominal, nLignes_N_, Data_N_, Data_Iden_N_, TracerContours, CouleurContours, nModalites, Modalites, ModalitesEffectifs, ModalitesCouleurs, Langue)

        DessinerHabillage(Fond, AffichageCarte, NomCalqueHabillage, CouleurHabillage, TracerContours)

        Dim RayonsCercles(CInt(nLignes_Q_)) As Integer
        Dim IdenCercles(CInt(nLignes_Q_)) As String
        Dim NomCercles(CInt(nLignes_Q_)) As String
        Dim ValCercles(CInt(nLignes_Q_)) As Double
        Dim YAPositifNegatif As Boolean = False
        CalculerRayonCercles(nLignes_Q_, Data_Q_, Data_Iden_Q_, Data_Nom_Q_, PixelsMaximum, VmaxCercle, RayonsCercles, IdenCercles, NomCercles, ValCercles, YAPositifNegatif)


        CarteCerclesCombin3(Fond, AffichageCarte, NomCalquePoints, NomVarCercle, nLignes_Q_, IdenCercles, RayonsCercles, ValCercles, NomCercles, CouleurDisque, CouleurCirconf, PixelsMaximum, VmaxCercle, YAPositifNegatif, LegendeLastY)


        FaitAvecCoucouCarto(AffichageCarte)
        AffichageCarte.Dispose()
        emf.Dispose()
        objgraph.ReleaseHdc(hdc)
        objgraph.Dispose()
        objFormTrav.Dispose()
    End Sub
    '====================================================================================
    Private Sub CarteCerclesCombin3(ByVal Fond As Obj_FondCarte, ByRef AffichageCarte As Graphics, ByVal NomCalquePoints As String, ByVal NomVarCercle As String, ByVal nLignes_Q_ As Long, ByVal IdenCercles() As String, ByVal RayonsCercles() As Integer, ByVal ValCercles() As Double, ByVal NomCercles() As String, ByVal CouleurDisque As Long, ByVal CouleurCirconf As Long, ByVal PixelsMaximum As Double, ByVal VmaxCercle As Double, ByVal YaPositifNegatif As Boolean, ByVal LegendeLastY As Integer)
        ' Circles are drawn as in Obj_CarteCombin1: filled with CouleurDisque, or red or blue by
        ' sign, then outlined in CouleurCirconf. Rows run from last to first, so row 1 ends on
        ' top.
        Dim pen As New System.Drawing.Pen(Color.Black, 0.2)
        Dim r As Integer = 0, g As Integer = 0, b As Integer = 0
        Decimal_RGB(CouleurCirconf, r, g, b)
        pen.Color = Color.FromArgb(r, g, b)

        Dim brush As New SolidBrush(Color.White)
        r = 0 : g = 0 : b = 0
        Decimal_RGB(CouleurDisque, r, g, b)
        brush.Color = Color.FromArgb(r, g, b)
        Dim Diametre, Rayon As Integer

        Dim PointCentre As Point
        Dim IdenEnCours As String
        For Each CalqueEnCours In Fond.Calques
            With CalqueEnCours
                If (.TypeCalque = "ponctuel") And (.NomCalque = NomCalquePoints) Then
                    For IndexLigne As Long = nLignes_Q_ To 1 Step -1
                        For Each Elemt In CalqueEnCours.ElementsCalques
                            With Elemt
                                PointCentre = .coordEcran(0)
                                IdenEnCours = CStr(.iden)
                                If IdenCercles(IndexLigne) = IdenEnCours Then

                                    Rayon = RayonsCercles(IndexLigne)
                                    Diametre = Rayon * 2
                                    If Not YaPositifNegatif Then
                                        AffichageCarte.FillEllipse(brush, PointCentre.X - Rayon, PointCentre.Y - Rayon, Diametre, Diametre)
                                    Else
                                        Select Case ValCercles(IndexLigne)
                                            Case Is >= 0
                                                brush.Color = Color.Red
                                                AffichageCarte.FillEllipse(brush, PointCentre.X - Rayon, PointCentre.Y - Rayon, Diametre, Diametre)
                                            Case Else
                                                brush.Color = Color.Blue
                                                AffichageCarte.FillEllipse(brush, PointCentre.X - Rayon, PointCentre.Y - Rayon, Diametre, Diametre)
                                        End Select
                                    End If

                                    AffichageCarte.DrawEllipse(pen, PointCentre.X - Rayon, PointCentre.Y - Rayon, Diametre, Diametre)

                                    Exit For
                                End If
                            End With
                        Next
                    Next

                End If
            End With
        Next

        ' The circle legend uses style "TYPEA", the same as type 1, and is drawn after every
        ' circle.
        LegendeCerclesCombin(AffichageCarte, NomVarCercle, nLignes_Q_, RayonsCercles, ValCercles, NomCercles, CouleurDisque, CouleurCirconf, PixelsMaximum, VmaxCercle, YaPositifNegatif, "TYPEA")
        pen.Dispose()
        brush.Dispose()

    End Sub
#End Region

End Class
