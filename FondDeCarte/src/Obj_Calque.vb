''' <summary>
''' One layer of the base map. Its public fields are read by the drawing code through late binding,
''' so their names must stay as they are.
''' </summary>
Public Class Obj_Calque
    'Propriétés de l'objet Obj_Calque
    Public NomCalque As String 'nom du calque, lu avant le point dans le fichier AI
    Public TypeCalque As String '"surfacique", "lineaire" ou "ponctuel", selon le suffixe .S, .L ou .P
    Public ElementsCalques As Object = New Collection 'unités cartographiques du calque (Obj_ElementCartographique), base 1
    Public XminCalque, YminCalque As Double 'emprise du calque à l'écran
    Public XmaxCalque, YmaxCalque As Double 'emprise du calque à l'écran

End Class
