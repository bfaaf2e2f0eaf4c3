''' <summary>
''' The texts of My.Resources, as the legend and Obj_FondCarte.OuvrirFichierAI show them.
''' </summary>
Public Class RessourcesTests

    <Fact>
    Sub DonneLeLibelleSansDonneesDeChaqueLangue()
        ' Each language code gets its own label, and "IT" gets an empty one.
        Assert.Equal({"Pas de données", "No data", "Sin datos", "Sem dados", "Keine Daten", ""},
                     {AbsenceInfo("FR"), AbsenceInfo("GB"), AbsenceInfo("SP"), AbsenceInfo("PT"), AbsenceInfo("DE"), AbsenceInfo("IT")})
    End Sub

    <Fact>
    Sub OuvreSansFenetreUnCheminEnregistreQuiExiste()
        Dim Fichier As String = "", Chemin As String = EcrireAI(), Erreur As Boolean = False

        ' An existing saved path is taken as is: no dialog opens and Erreur stays False.
        Dim Textes = RepondreAuxDialogues(Sub() Call New Obj_FondCarte().OuvrirFichierAI(Fichier, "FR", Chemin, Erreur))

        Assert.Equal(Chemin, Fichier)
        Assert.Empty(Textes)
        Assert.False(Erreur)
    End Sub

    <Fact>
    Sub SignaleUnChoixAnnuleDansLaLangueDemandee()
        Dim Fond As New Obj_FondCarte
        ' The path is absent, so a file dialog opens; with no file given, the helper closes it,
        ' which counts as cancelling.
        Dim Fichier As String = "", Chemin As String = "/absent/fond.ai", Erreur As Boolean = False

        Dim Textes = RepondreAuxDialogues(Sub() Fond.OuvrirFichierAI(Fichier, "GB", Chemin, Erreur))

        Assert.True(Erreur)
        Assert.Equal({"No file was chosen." & vbCrLf & "The map is not drawn."}, Textes)
    End Sub

    <Fact>
    Sub RefuseUnFichierQuiNEstPasUnAI()
        Dim Fond As New Obj_FondCarte
        Dim Texte As String = IO.Path.GetTempFileName()
        Dim Fichier As String = "", Chemin As String = "/absent/fond.ai", Erreur As Boolean = False

        ' The temporary file, not ending in ".ai", is chosen in the dialog; it stays in Fichier
        ' while Chemin is cleared.
        Dim Textes = RepondreAuxDialogues(Sub() Fond.OuvrirFichierAI(Fichier, "DE", Chemin, Erreur), Texte)

        Assert.True(Fond.ErreurFatale)
        Assert.Equal(Texte, Fichier)
        Assert.Equal("", Chemin)
        Assert.Equal({"Die Grundkarte muss diesen Dateityp haben : .ai" & vbCrLf & vbCrLf & "Wählen Sie eine andere Datei."}, Textes)
    End Sub

End Class
