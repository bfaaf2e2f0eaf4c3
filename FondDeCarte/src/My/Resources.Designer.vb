Option Strict On
Option Explicit On


Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("FondDeCarte.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Fond de carte Adobe Illustrator (*.ai).
        '''</summary>
        Friend ReadOnly Property R001_A() As String
            Get
                Return ResourceManager.GetString("R001_A", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Adobe Illustrator base map (*.ai).
        '''</summary>
        Friend ReadOnly Property R001_B() As String
            Get
                Return ResourceManager.GetString("R001_B", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Mapa base Adobe Illustrator (*.ai).
        '''</summary>
        Friend ReadOnly Property R001_C() As String
            Get
                Return ResourceManager.GetString("R001_C", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Mapa base Adobe Illustrator (*.ai).
        '''</summary>
        Friend ReadOnly Property R001_D() As String
            Get
                Return ResourceManager.GetString("R001_D", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Adobe Illustrator Grundkarte (*.ai).
        '''</summary>
        Friend ReadOnly Property R001_E() As String
            Get
                Return ResourceManager.GetString("R001_E", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Choisir le fond de carte.
        '''</summary>
        Friend ReadOnly Property R002_A() As String
            Get
                Return ResourceManager.GetString("R002_A", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Choose the base map.
        '''</summary>
        Friend ReadOnly Property R002_B() As String
            Get
                Return ResourceManager.GetString("R002_B", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Elegir el mapa base.
        '''</summary>
        Friend ReadOnly Property R002_C() As String
            Get
                Return ResourceManager.GetString("R002_C", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Escolher o mapa base.
        '''</summary>
        Friend ReadOnly Property R002_D() As String
            Get
                Return ResourceManager.GetString("R002_D", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Grundkarte auswählen.
        '''</summary>
        Friend ReadOnly Property R002_E() As String
            Get
                Return ResourceManager.GetString("R002_E", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Aucun fichier n'a été choisi..
        '''</summary>
        Friend ReadOnly Property R003_A() As String
            Get
                Return ResourceManager.GetString("R003_A", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to No file was chosen..
        '''</summary>
        Friend ReadOnly Property R003_B() As String
            Get
                Return ResourceManager.GetString("R003_B", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to No se ha elegido ningún archivo..
        '''</summary>
        Friend ReadOnly Property R003_C() As String
            Get
                Return ResourceManager.GetString("R003_C", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Nenhum arquivo foi escolhido..
        '''</summary>
        Friend ReadOnly Property R003_D() As String
            Get
                Return ResourceManager.GetString("R003_D", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Es wurde keine Datei ausgewählt..
        '''</summary>
        Friend ReadOnly Property R003_E() As String
            Get
                Return ResourceManager.GetString("R003_E", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to La carte n'est pas tracée..
        '''</summary>
        Friend ReadOnly Property R004_A() As String
            Get
                Return ResourceManager.GetString("R004_A", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The map is not drawn..
        '''</summary>
        Friend ReadOnly Property R004_B() As String
            Get
                Return ResourceManager.GetString("R004_B", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to El mapa no se dibuja..
        '''</summary>
        Friend ReadOnly Property R004_C() As String
            Get
                Return ResourceManager.GetString("R004_C", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to O mapa não é desenhado..
        '''</summary>
        Friend ReadOnly Property R004_D() As String
            Get
                Return ResourceManager.GetString("R004_D", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Die Karte wird nicht gezeichnet..
        '''</summary>
        Friend ReadOnly Property R004_E() As String
            Get
                Return ResourceManager.GetString("R004_E", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Le fond de carte doit être un fichier du type.
        '''</summary>
        Friend ReadOnly Property R005_A() As String
            Get
                Return ResourceManager.GetString("R005_A", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The base map must be a file of type.
        '''</summary>
        Friend ReadOnly Property R005_B() As String
            Get
                Return ResourceManager.GetString("R005_B", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to El mapa base debe ser un archivo del tipo.
        '''</summary>
        Friend ReadOnly Property R005_C() As String
            Get
                Return ResourceManager.GetString("R005_C", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to O mapa base deve ser um arquivo do tipo.
        '''</summary>
        Friend ReadOnly Property R005_D() As String
            Get
                Return ResourceManager.GetString("R005_D", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Die Grundkarte muss diesen Dateityp haben.
        '''</summary>
        Friend ReadOnly Property R005_E() As String
            Get
                Return ResourceManager.GetString("R005_E", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Choisissez un autre fichier..
        '''</summary>
        Friend ReadOnly Property R006_A() As String
            Get
                Return ResourceManager.GetString("R006_A", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Choose another file..
        '''</summary>
        Friend ReadOnly Property R006_B() As String
            Get
                Return ResourceManager.GetString("R006_B", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Elija otro archivo..
        '''</summary>
        Friend ReadOnly Property R006_C() As String
            Get
                Return ResourceManager.GetString("R006_C", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Escolha outro arquivo..
        '''</summary>
        Friend ReadOnly Property R006_D() As String
            Get
                Return ResourceManager.GetString("R006_D", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Wählen Sie eine andere Datei..
        '''</summary>
        Friend ReadOnly Property R006_E() As String
            Get
                Return ResourceManager.GetString("R006_E", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Pas de données.
        '''</summary>
        Friend ReadOnly Property R007_A() As String
            Get
                Return ResourceManager.GetString("R007_A", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to No data.
        '''</summary>
        Friend ReadOnly Property R007_B() As String
            Get
                Return ResourceManager.GetString("R007_B", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Sin datos.
        '''</summary>
        Friend ReadOnly Property R007_C() As String
            Get
                Return ResourceManager.GetString("R007_C", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Sem dados.
        '''</summary>
        Friend ReadOnly Property R007_D() As String
            Get
                Return ResourceManager.GetString("R007_D", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Keine Daten.
        '''</summary>
        Friend ReadOnly Property R007_E() As String
            Get
                Return ResourceManager.GetString("R007_E", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Le fichier .ai contient des dessins compressés qui ne peuvent pas être lus. Enregistrez-le sans compression..
        '''</summary>
        Friend ReadOnly Property R008_A() As String
            Get
                Return ResourceManager.GetString("R008_A", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The .ai file holds compressed drawings that cannot be read. Save it without compression..
        '''</summary>
        Friend ReadOnly Property R008_B() As String
            Get
                Return ResourceManager.GetString("R008_B", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to El archivo .ai contiene dibujos comprimidos que no se pueden leer. Guárdelo sin compresión..
        '''</summary>
        Friend ReadOnly Property R008_C() As String
            Get
                Return ResourceManager.GetString("R008_C", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to O arquivo .ai contém desenhos comprimidos que não podem ser lidos. Salve-o sem compressão..
        '''</summary>
        Friend ReadOnly Property R008_D() As String
            Get
                Return ResourceManager.GetString("R008_D", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Die .ai-Datei enthält komprimierte Zeichnungen, die nicht gelesen werden können. Speichern Sie sie ohne Komprimierung..
        '''</summary>
        Friend ReadOnly Property R008_E() As String
            Get
                Return ResourceManager.GetString("R008_E", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
