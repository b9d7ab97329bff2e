Imports System.ComponentModel

''' <summary>
''' Kategorie, deren Text aus den Ressourcen des angegebenen Typs gelesen wird.
''' </summary>
<AttributeUsage(AttributeTargets.All)>
Public Class SRCategoryAttribute
    Inherits CategoryAttribute

    Private ReadOnly _resourceSource As Type

    Public Sub New(resourceSource As Type, resourceName As String)
        MyBase.New(resourceName)
        _resourceSource = resourceSource
    End Sub

    Protected Overrides Function GetLocalizedString(value As String) As String
        Return SRHelper.Get(_resourceSource, value)
    End Function

End Class
