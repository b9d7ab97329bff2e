Imports System.ComponentModel

Public Module HelperFunctions

    ''' <summary>
    ''' Gibt den Text des DescriptionAttribute (auch SRDescription) eines Enum-Werts zurück, ohne
    ''' Attribut den Namen des Werts.
    ''' </summary>
    Public Function GetEnumDescription(value As [Enum]) As String
        If value Is Nothing Then Throw New ArgumentNullException("value")
        Dim field = value.GetType().GetField(value.ToString())
        If field Is Nothing Then Return value.ToString()
        Dim attr = TryCast(Attribute.GetCustomAttribute(field, GetType(DescriptionAttribute)), DescriptionAttribute)
        Return If(attr Is Nothing, value.ToString(), attr.Description)
    End Function

End Module
