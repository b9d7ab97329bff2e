Imports System.ComponentModel

''' <summary>
''' Beschreibung, deren Text aus den Ressourcen des angegebenen Typs gelesen wird.
''' </summary>
<AttributeUsage(AttributeTargets.All)>
Public Class SRDescriptionAttribute
    Inherits DescriptionAttribute

    Private ReadOnly _resourceSource As Type
    ''' <summary>
    ''' Set after the first read, so the resource is looked up only once; from then on
    ''' DescriptionValue holds the looked-up text instead of the key.
    ''' </summary>
    Private _loaded As Boolean

    Public Sub New(resourceSource As Type, resourceName As String)
        MyBase.New(resourceName)
        _resourceSource = resourceSource
    End Sub

    Public Overrides ReadOnly Property Description As String
        Get
            If Not _loaded Then
                ' SRHelper.Get returns the key itself when the entry is missing, so an unknown key
                ' is shown as the description.
                DescriptionValue = SRHelper.Get(_resourceSource, DescriptionValue)
                _loaded = True
            End If
            Return DescriptionValue
        End Get
    End Property

End Class
