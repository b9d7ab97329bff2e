Imports System.ComponentModel

''' <summary>
''' Anzeigename, dessen Text aus den Ressourcen des angegebenen Typs gelesen wird.
''' </summary>
<AttributeUsage(AttributeTargets.Class Or AttributeTargets.Method Or AttributeTargets.Property Or AttributeTargets.Event Or AttributeTargets.Field)>
Public Class SRDisplayNameAttribute
    Inherits DisplayNameAttribute

    Private ReadOnly _resourceSource As Type
    Private _loaded As Boolean

    Public Sub New(resourceSource As Type, resourceName As String)
        ' The base keeps resourceName as DisplayNameValue until DisplayName is first read.
        MyBase.New(resourceName)
        _resourceSource = resourceSource
    End Sub

    Public Overrides ReadOnly Property DisplayName As String
        Get
            If Not _loaded Then
                ' Overwrites the stored key with the looked-up text, so later reads skip the
                ' lookup; a missing entry leaves the key, e.g. key "Amount" with no entry is shown
                ' as "Amount".
                DisplayNameValue = SRHelper.Get(_resourceSource, DisplayNameValue)
                _loaded = True
            End If
            Return DisplayNameValue
        End Get
    End Property

End Class
