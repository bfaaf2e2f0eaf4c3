Imports System.Windows.Forms

''' <summary>
''' Loads an .ai base map into Calques and keeps the map extents both in file units and in screen
''' units. Any failing step sets ErreurFatale and loading stops.
''' </summary>
Public Class Obj_FondCarte

    ''' <summary>
    ''' This Collection is 1-based and its members are late-bound.
    ''' </summary>
    Public Calques As Object = New Collection        'tableau regroupant les calques constituant le fond

    Public XminFondDeCarteAI As Double          'coordonnées minimum des unités présentes sur le fond
    Public YminFondDeCarteAI As Double          'coordonnées minimum des unités présentes sur le fond
    Public XmaxFondDeCarteAI As Double          'coordonnées maximum des unités présentes sur le fond  
    Public YmaxFondDeCarteAI As Double          'coordonnées maximum des unités présentes sur le fond                      

    Public XminFondDeCarte As Double          'coordonnées minimum des unités présentes sur le fond à l'écran
    Public YminFondDeCarte As Double          'coordonnées minimum des unités présentes sur le fond à l'écran
    Public XmaxFondDeCarte As Double          'coordonnées maximum des unités présentes sur le fond à l'écran
    Public YmaxFondDeCarte As Double          'coordonnées maximum des unités présentes sur le fond à l'écran

    Public PictBoxHeigth As Integer
    Public PictBoxWidth As Integer

    Public ErreurFatale As Boolean

    Public PrologAI(50) As String       'prologue du fichier AI

    Public VieuxPostscript As Boolean
    Public FileStreamAI As System.IO.StreamWriter

    '--------------------------------------------------------------------------------------------------
    'procédure de lecture du fichier tracé fond de carte 
    '--------------------------------------------------------------------------------------------------
    Public Sub LireFichierFondDeCarte(ByVal Langue As String, ByVal FichierFond As String)
        'déclaration des variables 
        Dim CoordAI() As Drawing.PointF       'tableau contenant les coordonnés brutes, donc non converties en coordonnés ecran
        Dim DebutLigne As Integer
        Dim TexteFichier As String      'contenu du fichier
        Dim iCalque As Integer          'nombre de calque
        Dim IdenEnCours As String
        Dim YaIdentifiant As Boolean
        Dim YaDessin As Boolean
        Dim NumSegment As Long
        Dim nUnitesEnCours As Long      'objet unité cartographique
        Dim ModeLectureIdentifiant As Integer           'identifie comment sont stockés les identifiants dans le fichier .AI
        Dim SizeFileTotal As Long       'taille du contenu du fichier 
        Dim SizeFileStream As Integer
        Dim CaractereSeparateur As String
        Dim LecteurFichierAI As System.IO.StreamReader       'reader utilisé pour lire le fichier fond de carte
        Dim MyFileStream As System.IO.Stream            's'ouvre par la même occasion (cf plus bas)
        Dim LigneMere As String
        Dim YaCalque As Boolean

        DebutLigne = 1
        SizeFileStream = 0
        iCalque = 0
        YaCalque = False

        IdenEnCours = ""
        YaIdentifiant = False

        nUnitesEnCours = 0
        NumSegment = 0
        ModeLectureIdentifiant = 0
        YaDessin = False
        ReDim CoordAI(0)

        'ouvrir le fichier AI        
        MyFileStream = System.IO.File.OpenRead(FichierFond)
        LecteurFichierAI = New System.IO.StreamReader(MyFileStream, System.Text.Encoding.Default)
        TexteFichier = LecteurFichierAI.ReadToEnd()
        LecteurFichierAI.Close()

        ' CRLF is replaced before lone CR and LF so that one Windows line break becomes one
        ' separator, not two. After the last steps every line, the last one too, ends in CRLF,
        ' which LireLigne relies on. A pair of Chr(255) already in the text also becomes a line break.
        CaractereSeparateur = Chr(255) & Chr(255)
        TexteFichier = Replace(TexteFichier, ControlChars.CrLf, CaractereSeparateur)
        TexteFichier = Replace(TexteFichier, ControlChars.Cr, CaractereSeparateur)
        TexteFichier = Replace(TexteFichier, ControlChars.Lf, CaractereSeparateur)
        TexteFichier = Replace(TexteFichier, CaractereSeparateur, ControlChars.CrLf)
        If Right(TexteFichier, 2) <> ControlChars.CrLf Then TexteFichier = TexteFichier & ControlChars.CrLf

        SizeFileTotal = Len(TexteFichier)

        LirePrologueAI(TexteFichier, SizeFileTotal, Langue)
        If ErreurFatale = True Then Exit Sub

        'reperer comment est rangé l'identifiant dans le fichier AI
        ModeLectureIdentifiant = DefinirModeLectureIdentifiant(TexteFichier)
        If ErreurFatale = True Then Exit Sub

        'repérer ou commencent réellement les dessins dans le fichier AI
        Dim kDebut As Integer
        ' Each match moves DebutLigne 17 characters, the length of "(%AI5_BeginLayer)", past the
        ' marker. The loop ends with DebutLigne just after the last such marker, or at 18 when
        ' there is none.
        kDebut = 1
        Do While kDebut > 0
            DebutLigne = kDebut + 17
            kDebut = InStr(DebutLigne, TexteFichier, "(%AI5_BeginLayer)")
        Loop

        'définir l'emprise minimum du fond de carte
        XminFondDeCarteAI = 1.0E+99
        YminFondDeCarteAI = 1.0E+99
        XmaxFondDeCarteAI = -1.0E+99
        YmaxFondDeCarteAI = -1.0E+99

        'début de la lecture
        Do While SizeFileStream <= SizeFileTotal
            'lire une ligne dans le fichier AI
            LigneMere = LireLigne(DebutLigne, SizeFileStream, TexteFichier, Langue)
            If ErreurFatale = True Then Exit Sub
            LigneMere = RTrim(LigneMere)

            'si le fichier commence à BeginLayer alors la ligen suivante contiens le nom de calque
            If InStr(1, LigneMere, "%AI5_BeginLayer") = 1 Then
                LireNomCalque(TexteFichier, iCalque, YaCalque, DebutLigne, Langue)
                If ErreurFatale = True Then Exit Sub
            End If
            ' EndLayer anywhere in the line ends the layer, and drawings are ignored until the
            ' next layer.
            If InStr(1, LigneMere, "EndLayer") > 0 Then YaCalque = False

            'lire les coordonnées 
            If YaCalque = True Then
                ' Reading a path consumes all of its lines, including the line that ends it, so
                ' the main loop never sees that ending line.
                LireCoordonnees(TexteFichier, LigneMere, DebutLigne, CoordAI, YaDessin, ModeLectureIdentifiant, IdenEnCours, YaIdentifiant, Langue)
                If ErreurFatale = True Then Exit Sub
            End If

            'lecture de l'identifiant positionnée sous le premier objet
            If YaCalque = True Then
                ' Modes 1 to 3 read the identifier after its drawing, which LireCoordonnees cleared
                ' when the drawing started. Mode 4 reads a note before the drawing and drops any
                ' coordinates gathered so far.
                Select Case ModeLectureIdentifiant
                    Case 1
                        LireIdentifiantMode1(LigneMere, IdenEnCours, NumSegment, YaIdentifiant)
                    Case 2
                        LireIdentifiantMode2(LigneMere, IdenEnCours, NumSegment, YaIdentifiant)
                    Case 3
                        LireIdentifiantMode3(LigneMere, IdenEnCours, NumSegment, YaIdentifiant)
                    Case 4
                        LireIdentifiantMode4(LigneMere, IdenEnCours, NumSegment, YaIdentifiant, CoordAI, YaDessin)
                End Select
                If ErreurFatale = True Then Exit Sub
            End If

            'créer l'objet unité cartographique
            If YaCalque = True And YaIdentifiant = True And YaDessin = True Then
                AjouterElementCartographique(nUnitesEnCours, IdenEnCours, CoordAI, NumSegment, YaIdentifiant, YaDessin, iCalque)
                If ErreurFatale = True Then Exit Sub
            End If

            If InStr(1, LigneMere, "%%EOF") > 0 Then Exit Do
        Loop

        ' Screen coordinates need the extents of the whole file, so they are computed once after
        ' reading.
        CalculerCoordEcran()
        If ErreurFatale = True Then Exit Sub

    End Sub


    '--------------------------------------------------------------------------------------------------
    'lire la ligne courante du contenu du fichier
    'la ligne peut être contenue sur plusieurs lignes dans le fichier
    '--------------------------------------------------------------------------------------------------
    Private Function LireLigne(ByRef DebutLigne As Integer, ByRef FinLigne As Integer, ByRef ChaineFichier As String, ByVal langue As String) As String

        Dim Ligne As String
        Dim KPosStream As Integer
        Dim LigneAT As Long
        Dim ligneTXT As String
        Dim LigneSuivante As String
        Dim MotCle As String


        Ligne = ""                              'chaine de caractères de la ligne
        ' A CRLF must follow DebutLigne. The line runs up to it, without the CRLF.
        FinLigne = InStr(DebutLigne, ChaineFichier, ControlChars.CrLf)  'index de fin de ligne
        ligneTXT = Mid(ChaineFichier, DebutLigne, FinLigne - DebutLigne)
        ' FlateDecode marks compressed content that cannot be read as text. The alert sets
        ' ErreurFatale and an empty string is returned.
        If InStr(1, ligneTXT, "FlateDecode") > 0 Then
            AI_AlerteZeroCalque(langue)
            If ErreurFatale = True Then Return Ligne
        End If

        DebutLigne = FinLigne + 2
        ' The end marker is returned before peeking, so nothing past it is read.
        If UCase(ligneTXT) = "%%EOF" Then
            Ligne = "%%EOF"
            Return Ligne
        End If
        ' The next line is only peeked at here. DebutLigne already points at it, but FinLigne is
        ' returned as the end of this peeked line, so a caller that jumps to FinLigne skips that
        ' line.
        FinLigne = InStr(DebutLigne, ChaineFichier, ControlChars.CrLf)  'index de fin de ligne
        LigneSuivante = Mid(ChaineFichier, DebutLigne, FinLigne - DebutLigne)
        KPosStream = FinLigne + 2

        ' When the peeked line contains "endstream", lines are skipped up to and including the
        ' next one containing "stream". The line after that one is appended to the current line
        ' and consumed.
        LigneAT = InStr(1, LigneSuivante, "endstream")
        If LigneAT > 0 Then
            Do
                FinLigne = InStr(KPosStream, ChaineFichier, ControlChars.CrLf)  'index de fin de ligne
                LigneSuivante = Mid(ChaineFichier, KPosStream, FinLigne - KPosStream)
                If InStr(1, LigneSuivante, "FlateDecode") > 0 Then
                    AI_AlerteZeroCalque(langue)
                    If ErreurFatale = True Then Return Ligne
                End If
                KPosStream = FinLigne + 2
            Loop Until InStr(1, LigneSuivante, "stream") <> 0

            FinLigne = InStr(KPosStream, ChaineFichier, ControlChars.CrLf)  'index de fin de ligne
            LigneSuivante = Mid(ChaineFichier, KPosStream, FinLigne - KPosStream)
            If InStr(1, LigneSuivante, "FlateDecode") > 0 Then
                AI_AlerteZeroCalque(langue)
                If ErreurFatale = True Then Return Ligne
            End If

            DebutLigne = FinLigne + 2
            MotCle = ligneTXT & LigneSuivante
        Else
            MotCle = ligneTXT
        End If

        MotCle = RTrim(MotCle)
        MotCle = LTrim(MotCle)
        ' Stray CR or LF characters left inside a joined line are removed.
        MotCle = Replace(MotCle, vbCr, "")
        Ligne = Replace(MotCle, vbLf, "")

        LireLigne = Ligne

    End Function


    '--------------------------------------------------------------------------------------------------
    'rechercher l'index des espaces pour déliter la chaîne de caractères 
    '--------------------------------------------------------------------------------------------------
    Private Sub RechercherEspaces(ByVal txt As String, ByRef kPos As Long, ByRef PosEspaces() As Integer)

        Dim Lgtr As Long
        Dim k As Long

        ' Positions are 1-based and stored from index 1; index 0 is unused and kPos is the count.
        ' Example: "12.5 30 l" gives spaces at 5 and 8, and kPos is 2.
        Lgtr = Len(txt)
        kPos = 0
        For k = 1 To Lgtr
            If Mid(txt, k, 1) = " " Then
                kPos = kPos + 1
                ReDim Preserve PosEspaces(kPos)
                PosEspaces(kPos) = k
            End If
        Next k

    End Sub

    '--------------------------------------------------------------------------------------------------
    'alerte si bloc de dessins celui-ci est en mode compressé
    '--------------------------------------------------------------------------------------------------
    Private Sub AI_AlerteZeroCalque(ByVal Langue As String)
        Dim Msg0 As String

        ' An unknown language code leaves the message empty, but ErreurFatale is still set.
        Msg0 = ""
        Select Case Langue
            'd'abord la version en francais puis en anglais, espagnol, portugais et allemand 
            Case "FR"
                Msg0 = My.Resources.R008_A & vbCrLf & My.Resources.R004_A
            Case "GB"
                Msg0 = My.Resources.R008_B & vbCrLf & My.Resources.R004_B
            Case "SP"
                Msg0 = My.Resources.R008_C & vbCrLf & My.Resources.R004_C
            Case "PT"
                Msg0 = My.Resources.R008_D & vbCrLf & My.Resources.R004_D
            Case "DE"
                Msg0 = My.Resources.R008_E & vbCrLf & My.Resources.R004_E
        End Select

        MsgBox(Msg0, MsgBoxStyle.Critical)
        ErreurFatale = True
    End Sub

    '--------------------------------------------------------------------------------------------------
    'lire le prologue du fichier.AI
    '--------------------------------------------------------------------------------------------------
    Private Sub LirePrologueAI(ByVal FondCarteAI As String, ByVal SizeFileTotal As Long, ByVal Langue As String)
        Dim Ligne As String
        Dim DebutLigne As Integer
        Dim p As Long
        Dim SizeFileStream As Integer

        DebutLigne = 1
        SizeFileStream = 0

        ' Only when the creator is Illustrator CS3 does the scan start at the first
        ' "%AI5_BeginLayer". The loop then stops on that first line, so no prologue entry is
        ' stored.
        p = InStr(1, FondCarteAI, "Creator(Adobe Illustrator CS3)")
        If p <= 0 Then GoTo FinDetection
        p = InStr(1, FondCarteAI, "%AI5_BeginLayer")
        If p > 0 Then DebutLigne = p

FinDetection:
        'lire le prologue AI
        While SizeFileStream <= SizeFileTotal
            Ligne = LireLigne(DebutLigne, SizeFileStream, FondCarteAI, Langue)
            If ErreurFatale = True Then Exit Sub

            If InStr(1, Ligne, "BeginLayer") > 0 Then Exit While
            If Ligne = "%%EOF" Then Exit While
            If Ligne = "" Then Continue While

            ' Entries 1 to 9 keep the last matching line; the rest of PrologAI is never filled
            ' here.
            If InStr(1, Ligne, "%%BoundingBox:") > 0 Then PrologAI(1) = Ligne
            If InStr(1, Ligne, "%%HiResBoundingBox:") > 0 Then PrologAI(2) = Ligne
            If InStr(1, Ligne, "%AI3_TemplateBox:") > 0 Then PrologAI(3) = Ligne
            If InStr(1, Ligne, "%AI3_TileBox:") > 0 Then PrologAI(4) = Ligne
            If InStr(1, Ligne, "%AI5_ArtSize:") > 0 Then PrologAI(5) = Ligne

            'le CS3 ne retourne pas un fichier imprimable, dans ce cas le paramètre 25 devient 26
            If InStr(1, Ligne, "_OpenToView:") > 0 Then
                ' Only the first " 25 " is replaced; p + 4 skips its four characters.
                p = InStr(Ligne, " 25 ")
                If p > 0 Then
                    Ligne = Mid(Ligne, 1, p - 1) & " 26 " & Mid(Ligne, p + 4)
                End If
                PrologAI(6) = Ligne
            End If
            If InStr(1, Ligne, "%%PageOrigin:") > 0 Then PrologAI(7) = Ligne
            If InStr(1, Ligne, "%%AI3_PaperRect:") > 0 Then PrologAI(8) = Ligne
            If InStr(1, Ligne, "%%AI3_Margin:") > 0 Then PrologAI(9) = Ligne
        End While

    End Sub

    '--------------------------------------------------------------------------------------------------
    'définir si les identifiants sont enregistrés sous la forme D:20070713134303-05'00 ou (cadastre 26750 000 AB 0723)
    '--------------------------------------------------------------------------------------------------
    Private Function DefinirModeLectureIdentifiant(ByVal FondCarteAI As String) As Integer
        Dim DebutLigne As Integer
        DefinirModeLectureIdentifiant = 0

        ' Binary compare makes every test case-sensitive. The bare "/String (AdobeNoteAttribute)"
        ' also matches the two longer forms, so those are tested first. No match returns 0, and
        ' then no identifier is ever read and no element is created.
        DebutLigne = InStr(1, FondCarteAI, " /UnicodeString (AdobeNoteAttribute) ,", vbBinaryCompare)
        If DebutLigne > 0 Then
            DefinirModeLectureIdentifiant = 1
            Exit Function
        End If

        DebutLigne = InStr(1, FondCarteAI, " /String (AdobeNoteAttribute) ,", vbBinaryCompare)
        If DebutLigne > 0 Then
            DefinirModeLectureIdentifiant = 1
            Exit Function
        End If

        DebutLigne = InStr(1, FondCarteAI, "/String (AdobeNoteAttribute)", vbBinaryCompare)
        If DebutLigne > 0 Then
            DefinirModeLectureIdentifiant = 2
            Exit Function
        End If

        DebutLigne = InStr(1, FondCarteAI, "/AdobeNoteAttribute (", vbBinaryCompare)
        If DebutLigne > 0 Then
            DefinirModeLectureIdentifiant = 3
            Exit Function
        End If

        DebutLigne = InStr(1, FondCarteAI, "%AI3_Note:", vbBinaryCompare)
        If DebutLigne > 0 Then
            DefinirModeLectureIdentifiant = 4
            Exit Function
        End If


    End Function

    '--------------------------------------------------------------------------------------------------
    'lecture des identifiants enregistrés au mode 1
    '--------------------------------------------------------------------------------------------------
    Private Sub LireIdentifiantMode1(ByVal TxtFond As String, ByRef IdenEnCours As String, ByRef NumSegmentEnCours As Long, ByRef YaIdentifiant As Boolean)
        Dim DebutLigne As Integer
        Dim FinLigne As Integer
        Dim KPoint As Integer

        DebutLigne = InStr(1, TxtFond, " /UnicodeString (AdobeNoteAttribute) ,", vbBinaryCompare)
        If DebutLigne <= 0 Then DebutLigne = InStr(1, TxtFond, " /String (AdobeNoteAttribute) ,", vbBinaryCompare)
        If DebutLigne > 0 Then
            ' The identifier runs from the fourth character up to the first ") "; the first three
            ' characters are skipped.
            FinLigne = InStr(1, TxtFond, ") ", vbBinaryCompare)
            IdenEnCours = Mid(TxtFond, 4, FinLigne - 4)
            IdenEnCours = LTrim(IdenEnCours)
            IdenEnCours = RTrim(IdenEnCours)
            ' Text after the first "-" is the segment number and the part before it is the
            ' identifier. Without a dash the segment is 1. Example: "AB0723-2" gives "AB0723" and
            ' segment 2. "&" is removed only when a dash is present.
            KPoint = InStr(1, IdenEnCours, "-", vbBinaryCompare)
            If KPoint > 0 Then
                NumSegmentEnCours = Val(Mid(IdenEnCours, KPoint + 1))
                IdenEnCours = Mid(IdenEnCours, 1, KPoint - 1)
                IdenEnCours = Replace(IdenEnCours, "&", "", 1, -1, vbBinaryCompare)
            Else
                NumSegmentEnCours = 1
            End If

            ' An empty identifier leaves YaIdentifiant unchanged.
            If Len(IdenEnCours) > 0 Then YaIdentifiant = True
        End If

    End Sub


    '--------------------------------------------------------------------------------------------------
    'lecture des identifiants enregistrés au mode 2
    '--------------------------------------------------------------------------------------------------
    Private Sub LireIdentifiantMode2(ByVal TxtFond As String, ByRef IdenEnCours As String, ByRef NumSegmentEnCours As Long, ByRef YaIdentifiant As Boolean)
        Dim PosDebutLabelCourant As Long
        Dim DebutLigneLabel As Long
        Dim FinLigneLabel As Long
        Dim KPoint As Long

        PosDebutLabelCourant = InStr(1, TxtFond, "/String (AdobeNoteAttribute)", vbBinaryCompare)
        If PosDebutLabelCourant <= 0 Then Exit Sub
        ' The identifier is taken from the fourth character up to two characters before the
        ' marker. Here "&" is always removed.
        DebutLigneLabel = 4
        FinLigneLabel = PosDebutLabelCourant - 2
        IdenEnCours = Mid(TxtFond, DebutLigneLabel, FinLigneLabel - DebutLigneLabel)
        IdenEnCours = LTrim(IdenEnCours)
        IdenEnCours = RTrim(IdenEnCours)
        IdenEnCours = Replace(IdenEnCours, "&", "", 1, -1, vbBinaryCompare)

        KPoint = InStr(1, IdenEnCours, "-", vbBinaryCompare)
        If KPoint > 0 Then
            NumSegmentEnCours = Val(Mid(IdenEnCours, KPoint + 1))
            IdenEnCours = Mid(IdenEnCours, 1, KPoint - 1)
        Else
            NumSegmentEnCours = 1
        End If

        If Len(IdenEnCours) > 0 Then YaIdentifiant = True

    End Sub

    '--------------------------------------------------------------------------------------------------
    'lecture des identifiants enregistrés au mode 3
    '--------------------------------------------------------------------------------------------------
    Private Sub LireIdentifiantMode3(ByVal TxtFond As String, ByRef IdenEnCours As String, ByRef NumSegmentEnCours As Long, ByRef YaIdentifiant As Boolean)
        Dim PosDebutLabelCourant As Long
        Dim DebutLigneLabel As Long
        Dim FinLigneLabel As Long
        Dim KPoint As Long

        PosDebutLabelCourant = InStr(1, TxtFond, "/AdobeNoteAttribute (", vbBinaryCompare)
        If PosDebutLabelCourant <= 0 Then Exit Sub
        ' 21 is the length of "/AdobeNoteAttribute (". The identifier ends at ") XT", which must
        ' follow on the same line.
        DebutLigneLabel = PosDebutLabelCourant + 21
        FinLigneLabel = InStr(1, TxtFond, ") XT", vbBinaryCompare)
        IdenEnCours = Mid(TxtFond, DebutLigneLabel, FinLigneLabel - DebutLigneLabel)
        IdenEnCours = LTrim(IdenEnCours)
        IdenEnCours = RTrim(IdenEnCours)

        KPoint = InStr(1, IdenEnCours, "-", vbBinaryCompare)
        If KPoint > 0 Then
            NumSegmentEnCours = Val(Mid(IdenEnCours, KPoint + 1))
            IdenEnCours = Mid(IdenEnCours, 1, KPoint - 1)
        Else
            NumSegmentEnCours = 1
        End If

        If Len(IdenEnCours) > 0 Then YaIdentifiant = True

    End Sub


    '--------------------------------------------------------------------------------------------------
    'lecture des identifiants enregistrés au mode 4
    '--------------------------------------------------------------------------------------------------
    Private Sub LireIdentifiantMode4(ByVal TxtFond As String, ByRef IdenEnCours As String, ByRef NumSegmentEnCours As Long, ByRef YaIdentifiant As Boolean, ByRef CoordAI() As Drawing.PointF, ByRef YaCoord As Boolean)
        Dim PosDebutLabelCourant As Long
        Dim DebutLigneLabel As Long
        Dim KPoint As Long

        PosDebutLabelCourant = InStr(1, TxtFond, "%AI3_Note:", vbBinaryCompare)
        If PosDebutLabelCourant <= 0 Then Exit Sub
        ' The note comes before its drawing, so coordinates read before it are dropped and YaCoord
        ' waits for the next path.
        ReDim CoordAI(0)
        YaCoord = False

        ' 10 is the length of "%AI3_Note:". The rest of the line, untrimmed, is the identifier.
        DebutLigneLabel = PosDebutLabelCourant + 10
        IdenEnCours = Mid(TxtFond, DebutLigneLabel)

        KPoint = InStr(1, IdenEnCours, "-", vbBinaryCompare)
        If KPoint > 0 Then
            NumSegmentEnCours = Val(Mid(IdenEnCours, KPoint + 1))
            IdenEnCours = Mid(IdenEnCours, 1, KPoint - 1)
        Else
            NumSegmentEnCours = 1
        End If

        If Len(IdenEnCours) > 0 Then YaIdentifiant = True

    End Sub


    '--------------------------------------------------------------------------------------------------
    'lire les coordonnées du polygone
    '--------------------------------------------------------------------------------------------------
    Private Sub LireCoordonnees(ByVal FondCarteAI As String, ByVal TxtFond As String, ByRef DebutLigne As Integer, ByRef CoordAI() As Drawing.PointF, ByRef YaCoord As Boolean, ByVal ModeLectureIdentifiant As Integer, ByRef IdenEnCours As String, ByRef YaIdentifiant As Boolean, ByVal Langue As String)
        Dim PosEspaces() As Integer
        Dim FinLigne As Integer
        Dim RMin As Long
        Dim kPos As Long
        Dim kcoord As Long
        Dim KPos1 As Integer
        Dim y, x As Double

        If Len(TxtFond) < 2 Then Exit Sub
        ' A path starts on a line ending in " m" or " M". The search begins at the second-to-last
        ' character, so the marker must be the last two characters. Example: "10 20 m" has length
        ' 7 and matches at 6.
        RMin = InStr(Len(TxtFond) - 1, UCase(TxtFond), " M")
        ' Room for 1,000,001 points is reserved up front and trimmed to the real count when the
        ' path ends.
        If RMin > 0 Then ReDim CoordAI(1000000)

        If RMin > 0 Then

            kcoord = 0

            YaCoord = True

            'initialiser l'identifiant pour le dessin suivant
            'et basculer la valeur de type d'obj cartographique dans l'onglet de dessin
            Select Case ModeLectureIdentifiant
                ' In these modes the identifier follows the drawing, so any identifier left from
                ' the previous drawing is cleared here.
                Case 1, 2, 3
                    IdenEnCours = ""
                    YaIdentifiant = False
            End Select

            ReDim PosEspaces(1)
            RechercherEspaces(TxtFond, kPos, PosEspaces)

            'lire la coordonnée en X
            CoordAI(kcoord).X = Val(Mid(TxtFond, 1, PosEspaces(1) - 1))

            'lire la coordonnée en Y
            CoordAI(kcoord).Y = Val(Mid(TxtFond, PosEspaces(1) + 1, PosEspaces(2) - PosEspaces(1) - 1))

            'boucle de lecture des autres coordonnées
            Do While 1 > 0

                TxtFond = LireLigne(DebutLigne, FinLigne, FondCarteAI, Langue)
                If ErreurFatale = True Then Exit Sub

                KPos1 = DebutLigne

                ' Only lines ending in " l" or " L" continue the path; any other line ends it.
                If Len(TxtFond) > 2 Then
                    RMin = InStr(Len(TxtFond) - 1, UCase(TxtFond), " L")
                Else
                    RMin = 0
                End If

                'lire la ligne suivante dans le fichier, si l'un des caractères suivants est dedans / alors ce sont des coordonnées
                If RMin <= 0 Then

                    'fermer le polygone 
                    If Calques(Calques.count).TypeCalque = "surfacique" Then
                        FermerPolygone(kcoord, CoordAI)
                    End If

                    KPos1 = DebutLigne
                    ' FermerPolygone may have raised kcoord, so this trim keeps the closing point.
                    ReDim Preserve CoordAI(kcoord)
                    Exit Sub
                    'pas de points définis en X et Y
                End If

                kcoord = kcoord + 1
                ReDim PosEspaces(1)
                RechercherEspaces(TxtFond, kPos, PosEspaces)
                ' X is the text before the first space and Y the text between the first and second
                ' spaces, so a line needs at least two spaces. Val reads 0 from non-numeric text.
                x = Val(Mid(TxtFond, 1, PosEspaces(1) - 1))
                y = Val(Mid(TxtFond, PosEspaces(1) + 1, PosEspaces(2) - PosEspaces(1) - 1))
                CoordAI(kcoord).X = x
                CoordAI(kcoord).Y = y
            Loop
        End If
    End Sub

    '--------------------------------------------------------------------------------------------------
    'créer un objet calque et lire son nom
    'un calque est constitué par à minima 2 lignes :
    '      (NomCalque) Ln et EndLayer
    '      une ligne contenant le nom et le mot clé Ln
    '      la ligne contenant le mot clé EndLayer et un carctère supplémentaire (inconnu) sur la ligne d'à côté
    '--------------------------------------------------------------------------------------------------
    Private Sub LireNomCalque(ByVal FondCarteAI As String, ByRef NumCalquesAI As Integer, ByRef YaCalqueAI As Boolean, ByRef DebutLigne As Integer, ByVal Langue As String)
        Dim ObjetCalqueEnCours As Obj_Calque
        Dim RMin As Long
        Dim RMin2 As Long
        Dim FinLigneEndLayer As Long
        Dim TxtFond As String
        Dim CodeCalque As Long
        Dim FinLigneCalque As Integer

        'lire la ligne dans le fichier .ai
        Do While 1 > 0

            'lire la ligne suivante dans le fichier, si l'un des caractères suivants est dedans / alors c'est un nom de calque
            TxtFond = LireLigne(DebutLigne, FinLigneCalque, FondCarteAI, Langue)
            If ErreurFatale = True Then Exit Sub
            FinLigneEndLayer = Len(TxtFond)
            ' Lines without ") Ln" are passed over until a name line is found.
            RMin = InStr(1, TxtFond, ") Ln", vbBinaryCompare)
            If RMin <= 0 Then Continue Do

            RMin2 = InStr(1, TxtFond, "(", vbBinaryCompare)
            ' Example: "(Communes.S) Ln" has ") Ln" at 12, so the text becomes "Communes.S" and
            ' the name "Communes". This only holds when "(" is the first character.
            TxtFond = Mid(TxtFond, RMin2 + 1, RMin - 2)

            ObjetCalqueEnCours = New Obj_Calque
            'le nom du calque est avant le point
            ObjetCalqueEnCours.NomCalque = Mid(TxtFond, 1, RMin - 4)

            'le type du calque est après le point
            Select Case UCase(Mid(TxtFond, Len(TxtFond) - 1))
                Case ".S"
                    ObjetCalqueEnCours.TypeCalque = "surfacique"
                Case ".L"
                    ObjetCalqueEnCours.TypeCalque = "lineaire"
                Case ".P"
                    ObjetCalqueEnCours.TypeCalque = "ponctuel"
            End Select

            Select Case UCase(Mid(TxtFond, Len(TxtFond) - 1))
                Case ".S", ".L", ".P"
                    Calques.Add(ObjetCalqueEnCours)
                    'ajouter le calque en cours dans le tableau des calques

                    ObjetCalqueEnCours = Nothing
                    NumCalquesAI = NumCalquesAI + 1
                    YaCalqueAI = True
                    CodeCalque = 0

                ' With any other suffix the layer is not added and YaCalqueAI stays false, so its
                ' drawings are skipped until the next layer.
                Case Else
                    YaCalqueAI = False
                    CodeCalque = 0
                    ObjetCalqueEnCours = Nothing
            End Select

            ' FinLigneCalque is the CRLF ending the line after the name line, so that line is
            ' skipped and the next read returns an empty line first.
            DebutLigne = FinLigneCalque
            Exit Sub
        Loop
    End Sub

    '--------------------------------------------------------------------------------------------------
    'créer une nouvelle unité cartographique
    '--------------------------------------------------------------------------------------------------
    Private Sub AjouterElementCartographique(ByRef nUnitesEnCours As Long, ByVal IdenEnCours As String, ByRef CoordAI() As Drawing.PointF, ByRef NumSegmentEnCours As Long, ByRef YaIdentifiant As Boolean, ByRef YaCoord As Boolean, ByVal NumCalquesAI As Integer)
        Dim nCoordAI As Long
        Dim XX, YY As Double
        Dim ElementCartoTemp As Obj_ElementCartographique
        Dim i As Long

        'créer l'objet unité cartographique
        ElementCartoTemp = New Obj_ElementCartographique

        'ajouter l'unité cartographique au tableau des unité du calque
        nUnitesEnCours = nUnitesEnCours + 1

        'mettr le nom, les coordonnées AI, le numéro de calque AI, le numéro de segment dans l'unité cartographique
        ElementCartoTemp.iden = IdenEnCours
        ' The element keeps a reference to this array. The ReDim below allocates a new one for the
        ' next drawing, so the stored coordinates are not overwritten.
        ElementCartoTemp.CoordAI = CoordAI
        ElementCartoTemp.segment = NumSegmentEnCours
        ' NumCalquesAI is the number of layers added, which in the 1-based Collection is the last
        ' one.
        Calques(NumCalquesAI).ElementsCalques.add(ElementCartoTemp)
        ElementCartoTemp = Nothing

        'sauvergarder les coordonnées minimum et maximum des coordonnées pour définir l'emprise du fond tracé
        nCoordAI = UBound(CoordAI) '(éviter les dépassements d'index)

        ' Extents are kept in file units. The first point replaces the sentinels set by
        ' LireFichierFondDeCarte.
        For i = 0 To nCoordAI
            XX = CoordAI(i).X
            YY = CoordAI(i).Y
            XminFondDeCarteAI = Math.Min(XminFondDeCarteAI, XX)
            YminFondDeCarteAI = Math.Min(YminFondDeCarteAI, YY)
            XmaxFondDeCarteAI = Math.Max(XmaxFondDeCarteAI, XX)
            YmaxFondDeCarteAI = Math.Max(YmaxFondDeCarteAI, YY)
        Next
        'réinitialiser le tableau de coordonnés
        ReDim CoordAI(0)

        'reinitialiser l'identifiant pour le dessin suivant
        IdenEnCours = ""
        ' Nothing sets a Long to 0.
        NumSegmentEnCours = Nothing
        YaIdentifiant = False
        YaCoord = False
    End Sub

    '--------------------------------------------------------------------------------------------------
    'fermer le polygone en rouvrant la première coordonnée 
    'pour qu'il soit assimilable à node network
    '--------------------------------------------------------------------------------------------------
    Private Sub FermerPolygone(ByRef nCoord As Long, ByRef CoordAI() As Drawing.PointF)
        Dim PremierPoint, DernierPoint As Drawing.PointF
        PremierPoint = CoordAI(0)
        DernierPoint = CoordAI(nCoord)

        'si le premier et le dernier point sont pas identiques alors il faut fermer les contours 
        'en rajoutant la première coordonnée à la fin du tableau de coordonnées
        If PremierPoint <> DernierPoint Then
            nCoord = nCoord + 1
            ReDim Preserve CoordAI(nCoord)
            CoordAI(nCoord) = PremierPoint
        End If

    End Sub
    '--------------------------------------------------------------------------------------------------
    'renvoyer les cordonnées de l'image dans picturebox1 à partir des coordonnées tirées du fichier AI
    '--------------------------------------------------------------------------------------------------
    Private Sub CalculerCoordEcran()
        Dim mYminInverse, mHauteur As Double
        Dim ProportionEcranHauteur, ProportionEcranLargeur As Double
        Dim mLargeur As Double
        Dim ProportionEcran As Double
        Dim HauteurFenetre As Integer
        Dim LargeurFenetre As Integer
        Dim xEcran, yEcran As Double
        Dim XminAI, YminAI, BordureHautBas As Double
        Dim i As Long
        Dim mXminFondDeCarte As Double
        Dim mYminFondDeCarte As Double
        Dim mXmaxFondDeCarte As Double
        Dim mYmaxFondDeCarte As Double
        Dim mXminElement As Double
        Dim mYminElement As Double
        Dim mXmaxElement As Double
        Dim mYmaxElement As Double
        Dim mXminCal As Double
        Dim mYminCal As Double
        Dim mXmaxCal As Double
        Dim mYmaxCal As Double
        Dim CoordEcran() As System.Drawing.Point
        Dim CoordBis() As System.Drawing.PointF
        Dim CalqueEnCours As Object
        Dim ElementEnCours As Object
        Dim j As Long
        Dim Z As Long
        ' The target area is fixed at 665 by 740; PictBoxWidth and PictBoxHeigth are not used
        ' here.
        LargeurFenetre = 665
        HauteurFenetre = 740

        'définir la hauteur et la largeur du fond de carte
        mLargeur = XmaxFondDeCarteAI - XminFondDeCarteAI
        mHauteur = YmaxFondDeCarteAI - YminFondDeCarteAI

        'ratio largeur sur hauteur
        ProportionEcranHauteur = HauteurFenetre / mHauteur
        ProportionEcranLargeur = LargeurFenetre / mLargeur

        ' The smaller ratio is used so the whole map fits both ways. Example: a map 1330 wide and
        ' 740 high gives 0.5 and 1.0, so 0.5 is used. A zero width or height makes its ratio
        ' infinite, so the other ratio is used.
        If ProportionEcranHauteur > ProportionEcranLargeur Then
            ProportionEcran = ProportionEcranLargeur
        Else
            ProportionEcran = ProportionEcranHauteur
        End If

        'définir les offset XminAI and YminAI à sommer pour mettre le minimum du fond de carte à zéro
        XminAI = XminFondDeCarteAI * -1

        If YminFondDeCarteAI > 0 Then
            YminAI = YminFondDeCarteAI * -1
        Else
            YminAI = YminFondDeCarteAI
        End If

        mXminFondDeCarte = 1.0E+99
        mYminFondDeCarte = 1.0E+99
        mXmaxFondDeCarte = -1.0E+99
        mYmaxFondDeCarte = -1.0E+99

        'projeter le fond de carte ( 3) système d'angulaire à orthonormé (4) réduit
        For Each CalqueEnCours In Calques
            For Each ElementEnCours In CalqueEnCours.ElementsCalques
                With ElementEnCours
                    'sauver les coordonnées ecran pour pouvoir créer les polylignes sur le canvas
                    Z = UBound(.CoordAI)
                    ReDim CoordBis(Z)
                    For i = 0 To Z
                        'translater le fond à l'écran
                        xEcran = (.CoordAI(i).X + XminAI) * ProportionEcran
                        yEcran = (.CoordAI(i).Y + YminAI) * ProportionEcran

                        'définir l'emprise minimum et maximum du fond de carte à l'ecran
                        mXminFondDeCarte = Math.Min(mXminFondDeCarte, xEcran)
                        mXmaxFondDeCarte = Math.Max(mXmaxFondDeCarte, xEcran)
                        mYminFondDeCarte = Math.Min(mYminFondDeCarte, yEcran)
                        mYmaxFondDeCarte = Math.Max(mYmaxFondDeCarte, yEcran)

                        CoordBis(i).X = xEcran
                        CoordBis(i).Y = yEcran

                    Next
                    .CoordAIBis = CoordBis
                End With
            Next
        Next

        ' Screen Y grows downward, so each Y becomes maxY minus Y and the top of the map lands at
        ' 0. Example: with maxY 740, Y 740 becomes 0 and Y 0 becomes 740.
        mYminInverse = mYmaxFondDeCarte
        mYminFondDeCarte = 1.0E+99
        mYmaxFondDeCarte = -1.0E+99

        'inverser la coordonnée en Y
        For Each CalqueEnCours In Calques
            For Each ElementEnCours In CalqueEnCours.ElementsCalques
                With ElementEnCours
                    ' CoordAIBis has the same bound as CoordAI.
                    Z = UBound(.CoordAI)
                    ReDim CoordBis(Z)
                    For i = 0 To Z
                        xEcran = .CoordAIBis(i).X
                        yEcran = ((.CoordAIBis(i).Y * -1) + mYminInverse)
                        mYminFondDeCarte = Math.Min(mYminFondDeCarte, yEcran)
                        mYmaxFondDeCarte = Math.Max(mYmaxFondDeCarte, yEcran)

                        CoordBis(i).X = xEcran
                        CoordBis(i).Y = yEcran
                    Next
                    .CoordAIBis = CoordBis
                End With
            Next
        Next

        BordureHautBas = 5

        XminFondDeCarte = 1.0E+99
        YminFondDeCarte = 1.0E+99
        XmaxFondDeCarte = -1.0E+99
        YmaxFondDeCarte = -1.0E+99

        'ramener les coordonnées brutes tirées du fichier.AI à 0 0 pour la picturebox1
        For Each CalqueEnCours In Calques

            'définir l'emprise minimum du calque à l'écran
            mXminCal = 1.0E+99
            mYminCal = 1.0E+99
            mXmaxCal = -1.0E+99
            mYmaxCal = -1.0E+99


            For Each ElementEnCours In CalqueEnCours.ElementsCalques
                'définir l'emprise minimum de l'unité cartographique à l'écran
                mXminElement = 1.0E+99
                mYminElement = 1.0E+99
                mXmaxElement = -1.0E+99
                mYmaxElement = -1.0E+99

                With ElementEnCours
                    'créer un point
                    Z = UBound(.CoordAI)
                    ReDim CoordEcran(Z)
                    For j = 0 To Z
                        'translater l'écran 
                        xEcran = .CoordAIBis(j).X + 10
                        yEcran = .CoordAIBis(j).Y + BordureHautBas
                        ' CoordEcran holds integer Points, so each value is rounded when stored,
                        ' while the extents below keep the unrounded values.
                        CoordEcran(j).X = xEcran
                        CoordEcran(j).Y = yEcran

                        'définir le min et le max des coordonnées de l'unité cartographique
                        mXminElement = Math.Min(mXminElement, xEcran)
                        mYminElement = Math.Min(mYminElement, yEcran)
                        mXmaxElement = Math.Max(mXmaxElement, xEcran)
                        mYmaxElement = Math.Max(mYmaxElement, yEcran)

                    Next

                    .CoordEcran = CoordEcran

                    .XminElement = mXminElement
                    .YminElement = mYminElement
                    .XmaxElement = mXmaxElement
                    .YmaxElement = mYmaxElement
                End With

                'remplir le tableau des minimums du calque
                mXminCal = Math.Min(mXminCal, mXminElement)
                mYminCal = Math.Min(mYminCal, mYminElement)
                mXmaxCal = Math.Max(mXmaxCal, mXmaxElement)
                mYmaxCal = Math.Max(mYmaxCal, mYmaxElement)

                ' Layer extents are rewritten after each element, so the last write covers the
                ' whole layer. A layer with no elements gets no extents, and its sentinels leave
                ' the map extents unchanged.
                CalqueEnCours.XminCalque = mXminCal
                CalqueEnCours.YminCalque = mYminCal
                CalqueEnCours.XmaxCalque = mXmaxCal
                CalqueEnCours.YmaxCalque = mYmaxCal


            Next
            XminFondDeCarte = Math.Min(XminFondDeCarte, mXminCal)
            YminFondDeCarte = Math.Min(YminFondDeCarte, mYminCal)
            XmaxFondDeCarte = Math.Max(XmaxFondDeCarte, mXmaxCal)
            YmaxFondDeCarte = Math.Max(YmaxFondDeCarte, mYmaxCal)
        Next



    End Sub

    '--------------------------------------------------------------------------------------------------
    'récupérer le nom du fichier et le chemin d'accès
    '--------------------------------------------------------------------------------------------------
    Public Sub OuvrirFichierAI(ByRef FichierFond As String, ByVal Langue As String, ByRef PathFondDeCarte As String, ByRef ErreurOuvertureFichier As Boolean)
        'déclaration des variables
        Dim FileNameWithExt, FileNameNoExt, FileExtention, TypeLangue, FileDialogFilter, FileDialogTitle, MsgBoxTitle As String
        Dim openFileDialog1 As OpenFileDialog

        Dim FileCheckExist As Boolean

        'vérifier si le path de la propriété existe, si oui alors ouvrir directement le fichier AI
        FileCheckExist = System.IO.File.Exists(PathFondDeCarte)
        ' An existing saved path is used as it is: no dialog, no extension check, and
        ' ErreurOuvertureFichier is not reset.
        If FileCheckExist = True Then
            FichierFond = PathFondDeCarte
            Exit Sub
        End If

        'si le path n'existe pas alors ouvrir l"explorateur Windows pour pouvoir le retrouver
        ErreurOuvertureFichier = False
        PathFondDeCarte = ""

        'définir l'entête de l'explorateur de fichier Windows
        FileDialogFilter = ""
        FileDialogTitle = ""
        MsgBoxTitle = ""
        Select Case Langue
            Case "FR"
                FileDialogFilter = My.Resources.R001_A
                FileDialogTitle = My.Resources.R002_A
                MsgBoxTitle = My.Resources.R003_A & vbCrLf & My.Resources.R004_A
            Case "GB"
                FileDialogFilter = My.Resources.R001_B
                FileDialogTitle = My.Resources.R002_B
                MsgBoxTitle = My.Resources.R003_B & vbCrLf & My.Resources.R004_B
            Case "SP"
                FileDialogFilter = My.Resources.R001_C
                FileDialogTitle = My.Resources.R002_C
                MsgBoxTitle = My.Resources.R003_C & vbCrLf & My.Resources.R004_C
            Case "PT"
                FileDialogFilter = My.Resources.R001_D
                FileDialogTitle = My.Resources.R002_D
                MsgBoxTitle = My.Resources.R003_D & vbCrLf & My.Resources.R004_D
            Case "DE"
                FileDialogFilter = My.Resources.R001_E
                FileDialogTitle = My.Resources.R002_E
                MsgBoxTitle = My.Resources.R003_E & vbCrLf & My.Resources.R004_E
        End Select

        ' The filter has the form "description|pattern"; the resource supplies the description.
        FileDialogFilter = FileDialogFilter & "|*.ai"

        'si invalide alors ouvrir la fenêtre dialogue pour récupérer le chemin d'accès 
        openFileDialog1 = New OpenFileDialog
        openFileDialog1.FileName = ""
        openFileDialog1.Filter = FileDialogFilter
        openFileDialog1.Title = FileDialogTitle

        If openFileDialog1.ShowDialog() = DialogResult.OK Then
            FichierFond = openFileDialog1.FileName
        Else
            ' Cancelling is reported through ErreurOuvertureFichier.
            MsgBox(MsgBoxTitle, MsgBoxStyle.Critical)
            ErreurOuvertureFichier = True
            Exit Sub
        End If

        'traitement et concaténation des différentes chaînes de caractères mises dans la variable SelectedPath obtenue et on enregistre dans FondDeCarte
        FileNameWithExt = System.IO.Path.GetFileName(FichierFond)
        FileNameNoExt = System.IO.Path.GetFileNameWithoutExtension(FileNameWithExt)
        FileExtention = System.IO.Path.GetExtension(FichierFond)

        'vérifier que l'extension est bien un .AI 
        TypeLangue = ""

        ' A wrong extension sets ErreurFatale instead, and PathFondDeCarte stays empty.
        If UCase(System.IO.Path.GetExtension(FichierFond)) <> ".AI" Then

            Select Case Langue
                Case "FR"
                    TypeLangue = My.Resources.R005_A & " :" & " .ai" & vbCrLf & vbCrLf & My.Resources.R006_A
                Case "GB"
                    TypeLangue = My.Resources.R005_B & " :" & " .ai" & vbCrLf & vbCrLf & My.Resources.R006_B
                Case "SP"
                    TypeLangue = My.Resources.R005_C & " :" & " .ai" & vbCrLf & vbCrLf & My.Resources.R006_C
                Case "PT"
                    TypeLangue = My.Resources.R005_D & " :" & " .ai" & vbCrLf & vbCrLf & My.Resources.R006_D
                Case "DE"
                    TypeLangue = My.Resources.R005_E & " :" & " .ai" & vbCrLf & vbCrLf & My.Resources.R006_E
            End Select

            MsgBox(TypeLangue, MsgBoxStyle.Exclamation)
            ErreurFatale = True
        Else
            PathFondDeCarte = FichierFond
        End If

    End Sub


End Class
