''' <summary>
''' One feature of a layer. Its public fields are read by the drawing code through late binding, so
''' renaming a field breaks those callers only at run time.
''' </summary>
Public Class Obj_ElementCartographique
    'Propriétés de l'objet Obj_ElementCartographique 
    Public iden As String 'identifiant de l'element
    Public segment As Long 'uniquement pour les calques multisegments
    Public CoordAI As PointF() 'Coordonnées d'un objet exprimées en Ai; noter l'usage du format de point "F"
    ' le format Point ne contient pas de valeurs décimales, PointF en contient...
    Public CoordAIBis As PointF() 'Coordonnées d'un objet exprimées en Ai avant changement de repere
    ''' <summary>
    ''' Whole pixel positions, unlike the PointF coordinates above. The point-layer drawing code
    ''' uses only index 0 as the position.
    ''' </summary>
    Public CoordEcran As Point() 'Coordonnées d'un objet exprimées en pixels sur l'image à l'écran
    Public XminElement, YminElement As Double 'enveloppe du terrain d'un indicateur 
    Public XmaxElement, YmaxElement As Double 'enveloppe du terrain d'un indicateur
    Public CouleurContour As Color ' couleur de contour des polygones
    Public CouleurInterieur As Color ' couleur interieur des polygones des objets surfaciques qui en sont pourvus
    ' utiliser RGB, voir commande .FromArgb(R, V, B)

    ' Méthodes associées à l'objet Obj_ElementCartographique
    Public Sub AfficherIden()
        MsgBox(iden)
    End Sub

End Class
