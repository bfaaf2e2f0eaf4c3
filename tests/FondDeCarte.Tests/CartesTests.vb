''' <summary>
''' The maps, drawn by the example program on its sample files, and the rules they rest on.
''' </summary>
Public Class CartesTests

    Private Shared Function Echantillon(ByVal Nom As String) As String
        Return IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Nom)
    End Function

    Private Shared Function Tracer(ByVal Carte As String) As String
        Dim Sortie As String = IO.Path.Combine(IO.Path.GetTempPath(), Carte & ".emf")
        IO.File.Delete(Sortie)
        Assert.Equal(0, Exemple.Main({Carte, Echantillon("fond.ai"), Echantillon("donnees.csv"), Sortie}))
        Return Sortie
    End Function

    <Fact>
    Sub TraceLeFondDeCarte()
        Assert.True(IO.File.Exists(Tracer("fond")))
    End Sub

    ' combin1: the rapport legend (4 classes and a "no data" row) ends at 173, the histogram adds 130
    ' and the circle legend takes 20 back. combin2 has no "no data" row: its circles all have a class.
    ' combin3 and combin4: the categories legend (3 categories, with or without a "no data" row), then
    ' the circle legend.
    <Theory>
    <InlineData("combin1", 283)>
    <InlineData("combin2", 251)>
    <InlineData("combin3", 60)>
    <InlineData("combin4", 44)>
    Sub TraceUneCarteCombinee(ByVal Carte As String, ByVal FinLegendes As Integer)
        LegendeLastY = 999

        Assert.True(IO.File.Exists(Tracer(Carte)))
        Assert.Equal(FinLegendes, LegendeLastY)
    End Sub

    Private Shared Function Bornes(ByVal Discretisation As String, ByVal Nclasses As Integer, ByVal Valeurs() As Double, Optional ByVal BornesUtil() As Double = Nothing) As Double()
        Dim Data(Valeurs.Length) As Double, Born() As Double = Nothing
        Valeurs.CopyTo(Data, 1)
        InitialiserDiscrétisation(Discretisation, Nclasses, Valeurs.Length, Data, Born, If(BornesUtil Is Nothing, 0, BornesUtil.Length - 1), BornesUtil)
        ReDim Preserve Born(Nclasses)
        Return Born
    End Function

    <Fact>
    Sub DiscretiseUneSerieConnueDeChaqueFacon()
        Dim Serie() As Double = Enumerable.Range(1, 20).Reverse().Select(Function(v) CDbl(v)).ToArray()

        Assert.Equal({1.0, 2, 6, 11, 16, 20, 20}, Bornes("Q6", 6, Serie))
        Assert.Equal({1.0, 6, 11, 16, 20}, Bornes("=Ef", 4, Serie))
        Assert.Equal({1.0, 5.75, 10.5, 15.25, 20}, Bornes("=Am", 4, Serie))
        ' Mean 10.5 and standard deviation 5.766 give mean -1.5, -0.5, +0.5 and +1.5 SD inside the extremes.
        Dim Standard() As Double = Bornes("St", 5, Serie)
        Dim Attendu() As Double = {1, 1.850578, 7.616859, 13.383141, 19.149422, 20}
        For i = 0 To 5
            Assert.Equal(Attendu(i), Standard(i), 5)
        Next
        Assert.Equal({1.0, 10, 20, 30, 32}, Bornes("Jenks", 4, {32, 1, 21, 2, 3, 10, 11, 30, 12, 20, 22, 31}))
        Assert.Equal({0.0, 10, 50, 100}, Bornes("Util", 3, Serie, {100, 50, 10, 0}))
    End Sub

    <Fact>
    Sub ClasseChaqueValeurEtEnTireLesStatistiques()
        Dim Born() As Double = {0, 10, 20, 30, 40}
        Dim Data() As Double = {0, -1, 0, 5, 10, 35, 40, 45}
        Dim Stat(4, 3) As Double

        StatistiquesParClasse(7, Data, 4, Born, Stat)

        ' -1, 0 and 5 fall in class 1, 10 opens class 2, class 3 stays empty, 35 and the top bound go in
        ' class 4, and 45, above the top, in none.
        Assert.Equal({3.0, 1, 0, 2}, {Stat(1, 1), Stat(2, 1), Stat(3, 1), Stat(4, 1)})
        Assert.Equal({4 / 3, 10, -1.0E+99, 37.5}, {Stat(1, 2), Stat(2, 2), Stat(3, 2), Stat(4, 2)})
        Assert.Equal(Math.Sqrt(26 / 3 - 16 / 9), Stat(1, 3), 10)
        Assert.Equal({0.0, -1.0E+99, 2.5}, {Stat(2, 3), Stat(3, 3), Stat(4, 3)})
    End Sub

    <Fact>
    Sub CalculeLesRayonsDansLOrdreDesValeurs()
        Dim Quantites() As Double = {0, 2500, 10000, -100, 2500}
        Dim Iden() As String = {"", "A", "B", "C", "D"}, Nom() As String = {"", "a", "b", "c", "d"}
        Dim Rayons(4) As Integer, Idens(4), Noms(4) As String, Valeurs(4) As Double, PositifNegatif As Boolean = False

        CalculerRayonCercles(4, Quantites, Iden, Nom, 40, 0, Rayons, Idens, Noms, Valeurs, PositifNegatif)

        ' The areas follow the values, the largest absolute value gets the 40 pixels, and equal values
        ' keep their own rows.
        Assert.Equal({-100.0, 2500, 2500, 10000}, Valeurs.Skip(1))
        Assert.Equal({"C", "A", "D", "B"}, Idens.Skip(1))
        Assert.Equal({4, 20, 20, 40}, Rayons.Skip(1))
        Assert.True(PositifNegatif)

        ' A maximum given by the user takes the place of the data's.
        CalculerRayonCercles(4, Quantites, Iden, Nom, 40, 40000, Rayons, Idens, Noms, Valeurs, PositifNegatif)
        Assert.Equal({2, 10, 10, 20}, Rayons.Skip(1))
    End Sub

    <Fact>
    Sub LegendeLesCerclesALEchelleDeLaCarte()
        ' The negative value has the largest magnitude: on the map it gets the 40 pixels of radius.
        Dim Quantites() As Double = {0, -10000, 2500}
        Dim Iden() As String = {"", "A", "B"}, Nom() As String = {"", "a", "b"}
        Dim Rayons(2) As Integer, Idens(2), Noms(2) As String, Valeurs(2) As Double, PositifNegatif As Boolean = False
        CalculerRayonCercles(2, Quantites, Iden, Nom, 40, 0, Rayons, Idens, Noms, Valeurs, PositifNegatif)
        LegendeLastY = 0

        ' The legend fills negative circles blue: its blue disc must be as wide as the map's.
        Dim Gauche As Integer = Integer.MaxValue, Droite As Integer = Integer.MinValue
        Using Image As New Bitmap(950, 750), Graphique As Graphics = Graphics.FromImage(Image)
            LegendeCerclesCombin(Graphique, "quantite", 2, Rayons, Valeurs, Noms, 0, 0, 40, 0, PositifNegatif, "TYPEA")
            For x = 0 To Image.Width - 1
                For y = 0 To Image.Height - 1
                    If Image.GetPixel(x, y).ToArgb() = Color.Blue.ToArgb() Then Gauche = Math.Min(Gauche, x) : Droite = Math.Max(Droite, x)
                Next
            Next
        End Using

        Assert.InRange(Droite - Gauche + 1, 2 * Rayons(1) - 2, 2 * Rayons(1) + 2)
    End Sub

    Private Shared Function Teintes(ByVal R() As Integer, ByVal G() As Integer, ByVal B() As Integer) As Color()
        Return Enumerable.Range(1, UBound(R)).Select(Function(i) Color.FromArgb(R(i), G(i), B(i))).ToArray()
    End Function

    <Fact>
    Sub PasseAuBleuRougeQuandDesClassesSontSousLaDivergence()
        Dim Born() As Double = {-20, -10, 5, 10, 20}
        Dim R(0), G(0), B(0) As Integer

        InitialiserGammeCouleurs("ROUGE", 4, Born, 0, R, G, B, False)

        ' The bound nearer the divergence value moves onto it; the two classes below it get blues, the
        ' deepest first, and the two above get reds, the lightest first.
        Assert.Equal({-20.0, -10, 0, 10, 20}, Born)
        Assert.Equal({Color.FromArgb(35, 50, 220), Color.FromArgb(140, 255, 255), Color.FromArgb(255, 255, 0), Color.FromArgb(255, 26, 0)}, Teintes(R, G, B))
    End Sub

    <Fact>
    Sub InverseLaGamme()
        Dim R(0), G(0), B(0) As Integer

        InitialiserGammeCouleurs("ROUGE", 3, {0.0, 1, 2, 3}, 0, R, G, B, True)
        Assert.Equal({Color.FromArgb(240, 0, 0), Color.FromArgb(255, 204, 0), Color.FromArgb(255, 255, 110)}, Teintes(R, G, B))
        Assert.Equal({255, 255, 255}, {R(0), G(0), B(0)})

        ' Inverted blue-red puts the reds below the divergence value.
        InitialiserGammeCouleurs("BLEUROUGE", 4, {-20.0, -10, 0, 10, 20}, 0, R, G, B, True)
        Assert.Equal({Color.FromArgb(255, 26, 0), Color.FromArgb(255, 255, 0), Color.FromArgb(140, 255, 255), Color.FromArgb(35, 50, 220)}, Teintes(R, G, B))
    End Sub

    <Fact>
    Sub PeintChaquePolygoneDansLaCouleurDeSaClasse()
        Dim Fond As New Obj_FondCarte
        Fond.LireFichierFondDeCarte("FR", Echantillon("fond.ai"))
        Dim Iden() As String = {"", "C1", "C2", "C3", "C4", "C5"}
        Dim Rapport() As Double = {0, 12.5, 48.2, 7.9, 23.4, 3.1}
        Dim Born() As Double = {0, 10, 30, 50}
        ' Slot 0 is for a polygon without data, then one colour a class.
        Dim R() As Integer = {1, 200, 0, 0}, G() As Integer = {2, 0, 200, 0}, B() As Integer = {3, 0, 0, 200}
        Dim Stat(3, 3) As Double
        Dim Peint As New List(Of Color)

        Using Image As New Bitmap(950, 750), Graphique As Graphics = Graphics.FromImage(Image)
            CarteChoroRapport(Fond, Graphique, "Communes", "rapport", 5, Rapport, Iden, "Util", Born, 3, R, G, B, False, 0, "FR", Stat)
            For Each Element In Fond.Calques(1).ElementsCalques
                Peint.Add(Image.GetPixel(CInt((Element.XminElement + Element.XmaxElement) / 2), CInt((Element.YminElement + Element.YmaxElement) / 2)))
            Next
        End Using

        Dim Attendu() As Color = {Color.FromArgb(0, 200, 0), Color.FromArgb(0, 0, 200), Color.FromArgb(200, 0, 0), Color.FromArgb(0, 200, 0), Color.FromArgb(200, 0, 0), Color.FromArgb(1, 2, 3)}
        Assert.Equal(Attendu, Peint)
    End Sub

End Class
