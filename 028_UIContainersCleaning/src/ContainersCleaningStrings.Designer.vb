'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
Public Class ContainersCleaningStrings

    Private Shared resourceMan As Global.System.Resources.ResourceManager

    Private Shared resourceCulture As Global.System.Globalization.CultureInfo

    Friend Sub New()
        MyBase.New()
    End Sub

    '''<summary>
    '''  Liefert die zwischengespeicherte ResourceManager-Instanz, die von dieser Klasse verwendet wird.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                resourceMan = New Global.System.Resources.ResourceManager("UI.ContainersCleaning.ContainersCleaningStrings", GetType(ContainersCleaningStrings).Assembly)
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

    Public Shared ReadOnly Property MsgExistWithSameScanID() As String
        Get
            Return ResourceManager.GetString("MsgExistWithSameScanID", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MsgQstnSortLocationsByPlace() As String
        Get
            Return ResourceManager.GetString("MsgQstnSortLocationsByPlace", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MsgQuestionAreYouSureWantToDeleteSelectedTour() As String
        Get
            Return ResourceManager.GetString("MsgQuestionAreYouSureWantToDeleteSelectedTour", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MsgQuestionContainerMirroredDeleteFromAllTours() As String
        Get
            Return ResourceManager.GetString("MsgQuestionContainerMirroredDeleteFromAllTours", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MsgQuestionReallyWantToDeleteEntry() As String
        Get
            Return ResourceManager.GetString("MsgQuestionReallyWantToDeleteEntry", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MsgQuestionSureWantToDeleteContainer() As String
        Get
            Return ResourceManager.GetString("MsgQuestionSureWantToDeleteContainer", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MsgScanIdCanOnlyBeChangedfQuantityEqualsOne() As String
        Get
            Return ResourceManager.GetString("MsgScanIdCanOnlyBeChangedfQuantityEqualsOne", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MsgTextActivateForAllCostomers() As String
        Get
            Return ResourceManager.GetString("MsgTextActivateForAllCostomers", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MsgTextContainerWasMirroredForTour() As String
        Get
            Return ResourceManager.GetString("MsgTextContainerWasMirroredForTour", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MsgTextSameTourAlreadyActiveAtThisAddress() As String
        Get
            Return ResourceManager.GetString("MsgTextSameTourAlreadyActiveAtThisAddress", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MsgTextTourChargingLocationsCannotBeDeleted() As String
        Get
            Return ResourceManager.GetString("MsgTextTourChargingLocationsCannotBeDeleted", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MsgTextTourDeactivatedActivateInManager() As String
        Get
            Return ResourceManager.GetString("MsgTextTourDeactivatedActivateInManager", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MsgTextTourIsNotSelected() As String
        Get
            Return ResourceManager.GetString("MsgTextTourIsNotSelected", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MsgTextTourWillBeDeactivatedForAllCustomers() As String
        Get
            Return ResourceManager.GetString("MsgTextTourWillBeDeactivatedForAllCustomers", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MsgTitleContainersMirrored() As String
        Get
            Return ResourceManager.GetString("MsgTitleContainersMirrored", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MsgTitleDeleteContainer() As String
        Get
            Return ResourceManager.GetString("MsgTitleDeleteContainer", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property MsgTitleTourManagement() As String
        Get
            Return ResourceManager.GetString("MsgTitleTourManagement", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property TitleExistWithSameScanID() As String
        Get
            Return ResourceManager.GetString("TitleExistWithSameScanID", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property TitleRegisteringScanIdWithIncorrectAmount() As String
        Get
            Return ResourceManager.GetString("TitleRegisteringScanIdWithIncorrectAmount", resourceCulture)
        End Get
    End Property
End Class
