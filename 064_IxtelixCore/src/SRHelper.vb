Imports System.Reflection
Imports System.Resources

''' <summary>
''' Liest Texte (z.B. der SR*-Attribute) aus den Ressourcen eines Typs.
''' </summary>
''' <remarks>Ein Typ mit einer statischen Eigenschaft ResourceManager (Designer-Klasse einer .resx) oder
''' Manager (Modul ResMngr) liefert seinen eigenen ResourceManager; sonst wird die eingebettete Ressource
''' mit dem vollen Namen des Typs gelesen. Ein fehlender Eintrag gibt den Schlüssel zurück.</remarks>
Public Module SRHelper

    Private Const PropFlags As BindingFlags = BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic

    Public Function [Get](resourceSource As Type, resourceName As String) As String
        If resourceSource Is Nothing OrElse String.IsNullOrEmpty(resourceName) Then Return resourceName
        Dim rm As ResourceManager = Nothing
        For Each propName As String In {"ResourceManager", "Manager"}
            Dim prop As PropertyInfo = resourceSource.GetProperty(propName, PropFlags)
            If prop IsNot Nothing AndAlso GetType(ResourceManager).IsAssignableFrom(prop.PropertyType) Then
                rm = DirectCast(prop.GetValue(Nothing, Nothing), ResourceManager)
                Exit For
            End If
        Next
        If rm Is Nothing Then rm = New ResourceManager(resourceSource)
        Dim text As String = rm.GetString(resourceName)
        Return If(text, resourceName)
    End Function

End Module
