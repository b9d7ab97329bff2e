Option Strict On
Option Explicit On


'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
 Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
Public Class ContainersCleaningStrings
    
    Private Shared resourceMan As Global.System.Resources.ResourceManager
    
    Private Shared resourceCulture As Global.System.Globalization.CultureInfo
    
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
    Friend Sub New()
        MyBase.New
    End Sub
    
    '''<summary>
    '''  Returns the cached ResourceManager instance used by this class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Api.ContainersCleaning.ContainersCleaningStrings", GetType(ContainersCleaningStrings).Assembly)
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
    Public Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set
            resourceCulture = value
        End Set
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Barcode bestaat al!.
    '''</summary>
    Public Shared ReadOnly Property ErrorBarCodeExists() As String
        Get
            Return ResourceManager.GetString("ErrorBarCodeExists", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Geef waarde in!.
    '''</summary>
    Public Shared ReadOnly Property ErrorMustEnterData() As String
        Get
            Return ResourceManager.GetString("ErrorMustEnterData", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Verzamelplaats specificeren!.
    '''</summary>
    Public Shared ReadOnly Property ErrorMustSelectCollectionLocation() As String
        Get
            Return ResourceManager.GetString("ErrorMustSelectCollectionLocation", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Container specificeren!.
    '''</summary>
    Public Shared ReadOnly Property ErrorMustSelectContainer() As String
        Get
            Return ResourceManager.GetString("ErrorMustSelectContainer", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Tour specificeren!.
    '''</summary>
    Public Shared ReadOnly Property ErrorMustSelectTour() As String
        Get
            Return ResourceManager.GetString("ErrorMustSelectTour", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Deze container is ook al geregistreerd op deze locatie!.
    '''</summary>
    Public Shared ReadOnly Property ErrorScanIdAlreadyRecordedAtLocation() As String
        Get
            Return ResourceManager.GetString("ErrorScanIdAlreadyRecordedAtLocation", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Dit barcode wordt al gebruikt op deze locatie op deze datum/nachttour!.
    '''</summary>
    Public Shared ReadOnly Property ErrorScanIdAlreadyRecordedOnDateForLocation() As String
        Get
            Return ResourceManager.GetString("ErrorScanIdAlreadyRecordedOnDateForLocation", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to De tour kan niet tweemaal geactiveerd worden.
    '''</summary>
    Public Shared ReadOnly Property ErrorTourCanNotDoubleActivate() As String
        Get
            Return ResourceManager.GetString("ErrorTourCanNotDoubleActivate", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Het registreren van een barcode is slechts toegestaan indien het aantal gelijk is aan 1.
    '''</summary>
    Public Shared ReadOnly Property RegisteringScanIdAllowedOnlyIfAmountEqualsOne() As String
        Get
            Return ResourceManager.GetString("RegisteringScanIdAllowedOnlyIfAmountEqualsOne", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Komt twee maal voor bij locatie: &lt;BR&gt;- {0} &lt;br&gt;- {1}..
    '''</summary>
    Public Shared ReadOnly Property TwoOrMoreContainersWithSameScanIDInTourAddress() As String
        Get
            Return ResourceManager.GetString("TwoOrMoreContainersWithSameScanIDInTourAddress", resourceCulture)
        End Get
    End Property
End Class
