''' <summary>
''' Reading an .ai base map with Obj_FondCarte.LireFichierFondDeCarte.
''' </summary>
Public Class LectureFondTests

    ''' <summary>
    ''' Builds a base map and reads the file with language code "FR", returning it even after a
    ''' failed read, so each test checks ErreurFatale itself.
    ''' </summary>
    Private Shared Function Lire(ByVal Chemin As String) As Obj_FondCarte
        Dim Fond As New Obj_FondCarte
        Fond.LireFichierFondDeCarte("FR", Chemin)
        Return Fond
    End Function

    <Fact>
    Sub LitLesCalquesLeursElementsEtLeursCoordonneesEcran()
        ' The ".S" and ".P" suffixes pick the surface and point types and are dropped from the
        ' names; each point is one "m" position ended by its "S" line.
        Dim Fond = Lire(EcrireAI(
            Calque("Communes.S", Carre(100, 100, 100), "/AdobeNoteAttribute (C1) XT", Carre(200, 100, 100), "/AdobeNoteAttribute (C2) XT"),
            Calque("Centres.P", "150 150 m", "S", "/AdobeNoteAttribute (C1) XT", "250 150 m", "S", "/AdobeNoteAttribute (C2) XT")))

        Assert.False(Fond.ErreurFatale)
        Assert.Equal(2, Fond.Calques.Count)
        ' Layers and their elements are numbered from 1, in file order.
        Dim Surfaces As Obj_Calque = Fond.Calques(1), Points As Obj_Calque = Fond.Calques(2)
        Assert.Equal({"Communes", "surfacique"}, {Surfaces.NomCalque, Surfaces.TypeCalque})
        Assert.Equal({"Centres", "ponctuel"}, {Points.NomCalque, Points.TypeCalque})
        Assert.Equal({"C1", "C2"}, {Surfaces.ElementsCalques(1).iden, Surfaces.ElementsCalques(2).iden})
        Assert.Equal({"C1", "C2"}, {Points.ElementsCalques(1).iden, Points.ElementsCalques(2).iden})
        ' An identifier without a dash gets segment 1.
        Assert.Equal(1L, Surfaces.ElementsCalques(1).segment)

        ' 200 x 100 units fit 665 pixels wide (3.325 a unit), moved 10 right and 5 down, Y turned over.
        Dim C1 As Point() = Surfaces.ElementsCalques(1).CoordEcran
        ' Tracing C1: x 200 gives 10 + 100 × 3.325 = 342.5 and y 100 gives 337.5, held as 342 and
        ' 338, so halves go to the even whole number.
        Assert.Equal({New Point(10, 338), New Point(342, 338), New Point(342, 5), New Point(10, 5), New Point(10, 338)}, C1)
        ' The point 150,150 lands at 176.25, 171.25 and 250 at 508.75; the layer bounds below keep
        ' these unrounded values.
        Assert.Equal(New Point(176, 171), Points.ElementsCalques(1).CoordEcran(0))
        Assert.Equal(New Point(509, 171), Points.ElementsCalques(2).CoordEcran(0))
        Assert.Equal({10, 5, 675, 337.5}, {Surfaces.XminCalque, Surfaces.YminCalque, Surfaces.XmaxCalque, Surfaces.YmaxCalque})
        Assert.Equal({176.25, 171.25, 508.75, 171.25}, {Points.XminCalque, Points.YminCalque, Points.XmaxCalque, Points.YmaxCalque})
    End Sub

    <Fact>
    Sub AfficheLIdentifiantDeLElement()
        Dim Fond = Lire(EcrireAI(Calque("Communes.S", Carre(0, 0, 10), "/AdobeNoteAttribute (C1) XT", Carre(10, 0, 10), "/AdobeNoteAttribute (C2) XT")))
        Dim Element As Obj_ElementCartographique = Fond.Calques(1).ElementsCalques(2)

        ' The identifier is shown in a message box, whose text the helper captures.
        Dim Textes = RepondreAuxDialogues(Sub() Element.AfficherIden())

        Assert.Equal({"C2"}, Textes)
    End Sub

    <Fact>
    Sub LitUnFichierSansSautDeLigneFinal()
        Dim Chemin = EcrireAI(Calque("Communes.S", Carre(0, 0, 10), "/AdobeNoteAttribute (C1) XT"))
        ' TrimEnd drops the line break after "%%EOF".
        IO.File.WriteAllText(Chemin, IO.File.ReadAllText(Chemin).TrimEnd())

        Dim Fond = Lire(Chemin)

        Assert.False(Fond.ErreurFatale)
        Assert.Equal("C1", Fond.Calques(1).ElementsCalques(1).iden)
    End Sub

    ' Each identifier form of the file, with a segment number after the dash.
    <Theory>
    <InlineData("", "%_(C7-2) /UnicodeString (AdobeNoteAttribute) ,")>
    <InlineData("", "%_(C7-2) /String (AdobeNoteAttribute) ,")>
    <InlineData("", "%_(C7-2) /String (AdobeNoteAttribute)")>
    <InlineData("", "/AdobeNoteAttribute (C7-2) XT")>
    <InlineData("%AI3_Note:C7-2", "")>
    Sub LitLIdentifiantSousChacuneDeSesFormes(ByVal Avant As String, ByVal Apres As String)
        ' Avant goes before the path, for the "%AI3_Note" form, and Apres after it; the text
        ' before the dash is the identifier, the number after it the segment.
        Dim Fond = Lire(EcrireAI(Calque("Communes.S", Avant, Carre(0, 0, 10), Apres)))

        Dim Element = Fond.Calques(1).ElementsCalques(1)
        Assert.Equal("C7", Element.iden)
        Assert.Equal(2L, Element.segment)
    End Sub

    <Fact>
    Sub FermeLesPolygonesDesSeulsCalquesSurfaciques()
        Dim Trace As String = "0 0 m" & vbCrLf & "10 0 L" & vbCrLf & "10 10 L" & vbCrLf & "S" & vbCrLf & "/AdobeNoteAttribute (A) XT"
        Dim Fond = Lire(EcrireAI(Calque("Zones.S", Trace), Calque("Routes.L", Trace)))

        ' Only the ".S" layer repeats the first point to close the open path; the ".L" layer keeps
        ' its three points.
        Dim Zone As PointF() = Fond.Calques(1).ElementsCalques(1).CoordAI
        Assert.Equal({New PointF(0, 0), New PointF(10, 0), New PointF(10, 10), New PointF(0, 0)}, Zone)
        Assert.Equal(3, Fond.Calques(2).ElementsCalques(1).CoordAI.Length)
    End Sub

    <Fact>
    Sub PasseUnCalqueDUnAutreSuffixe()
        Dim Fond = Lire(EcrireAI(Calque("Textes.T", Carre(0, 0, 10), "/AdobeNoteAttribute (T1) XT"),
                                 Calque("Communes.S", Carre(0, 0, 10), "/AdobeNoteAttribute (C1) XT")))

        ' The ".T" layer and its element are dropped, so the surface layer becomes number 1.
        Assert.Equal(1, Fond.Calques.Count)
        Assert.Equal("Communes", Fond.Calques(1).NomCalque)
        Assert.Equal(1, Fond.Calques(1).ElementsCalques.Count)
    End Sub

    <Fact>
    Sub ArreteUnFichierCompresseAvecUneAlerte()
        ' "/FlateDecode" after "%AI9_PrivateDataBegin" marks compressed data; the layer after it
        ' is never read.
        Dim Chemin = EcrireAI("%AI9_PrivateDataBegin", "<< /Filter /FlateDecode >>", Calque("Communes.S", Carre(0, 0, 10), "/AdobeNoteAttribute (C1) XT"))
        Dim Fond As New Obj_FondCarte

        Dim Textes = RepondreAuxDialogues(Sub() Fond.LireFichierFondDeCarte("FR", Chemin))

        Assert.True(Fond.ErreurFatale)
        Assert.Equal(0, Fond.Calques.Count)
        ' One message box joins both resource texts with a line break.
        Assert.Equal({Global.FondDeCarte.My.Resources.R008_A & vbCrLf & Global.FondDeCarte.My.Resources.R004_A}, Textes)
    End Sub

    <Fact>
    Sub PlaceUnFondAuxXNegatifsCommeSonJumeauPositif()
        ' These squares span the same 200-unit width as the first test, so the map fills the same
        ' 10 to 675 pixels whatever the sign of x.
        Dim Fond = Lire(EcrireAI(Calque("Communes.S", Carre(-300, 100, 100), "/AdobeNoteAttribute (C1) XT", Carre(-200, 100, 100), "/AdobeNoteAttribute (C2) XT")))

        Assert.Equal({10.0, 675.0}, {Fond.XminFondDeCarte, Fond.XmaxFondDeCarte})
    End Sub

End Class
