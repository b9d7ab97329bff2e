' Exposes entries of the UI.Address.AddressStrings resources as shared read-only string
' properties, one fixed key each. Every property reads through ResourceManager, which builds its
' manager on first use and caches it. Each property also passes the shared Culture value, so
' setting Culture changes the language of all later reads.
Option Strict On
Option Explicit On

Imports System


'''<summary>
'''  Eine stark typisierte Ressourcenklasse zum Suchen von lokalisierten Zeichenfolgen usw.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
 Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
Public Class AddressStrings
    
    Private Shared resourceMan As Global.System.Resources.ResourceManager
    
    ''' <summary>
    ''' Stays Nothing until Culture is set, and Nothing makes every lookup use the current thread's
    ''' CurrentUICulture.
    ''' </summary>
    Private Shared resourceCulture As Global.System.Globalization.CultureInfo
    
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
    Friend Sub New()
        MyBase.New
    End Sub
    
    '''<summary>
    '''  Gibt die zwischengespeicherte ResourceManager-Instanz zurück, die von dieser Klasse verwendet wird.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            ' The base name is fixed, so the embedded resources must carry exactly this name in
            ' this assembly, or lookups throw MissingManifestResourceException.
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("UI.Address.AddressStrings", GetType(AddressStrings).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property
    
    '''<summary>
    '''  Überschreibt die CurrentUICulture-Eigenschaft des aktuellen Threads für alle
    '''  Ressourcenzuordnungen, die diese stark typisierte Ressourcenklasse verwenden.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set
            resourceCulture = value
        End Set
    End Property
    
    ''' <summary>
    ''' Key names must match the resource entries exactly, since the ResourceManager compares them
    ''' case-sensitively unless IgnoreCase is set.
    ''' </summary>
    Public Shared ReadOnly Property AddressWindowTitle() As String
        Get
            ' GetString returns Nothing when the key is absent both in the chosen culture and in
            ' all of its fallback cultures.
            Return ResourceManager.GetString("AddressWindowTitle", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property FilterMsgAdr() As String
        Get
            Return ResourceManager.GetString("FilterMsgAdr", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgInvalidAPIKey() As String
        Get
            Return ResourceManager.GetString("MsgInvalidAPIKey", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgInvEmailAddCantBeEmptyIfBillingPathMailIsChecked() As String
        Get
            Return ResourceManager.GetString("MsgInvEmailAddCantBeEmptyIfBillingPathMailIsChecked", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgTextGoogleKeyNotFound() As String
        Get
            Return ResourceManager.GetString("MsgTextGoogleKeyNotFound", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgTitleInvalidAPIKey() As String
        Get
            Return ResourceManager.GetString("MsgTitleInvalidAPIKey", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgTitleInvalidEMail() As String
        Get
            Return ResourceManager.GetString("MsgTitleInvalidEMail", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgWrongInvoiceEmailFormat() As String
        Get
            ' Like every property here, this reads one fixed key, so a key renamed in the
            ' resources but not here yields Nothing.
            Return ResourceManager.GetString("MsgWrongInvoiceEmailFormat", resourceCulture)
        End Get
    End Property
End Class
