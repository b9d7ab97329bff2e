' Defines the car type entity and its typed list, both backed by the same table through the base
' row and table classes. CarType reads and writes its fields by name through GetRowValue and
' SetRowValue. Each of its three nullable account keys is paired with a read-only property that
' looks up the matching row in the financial manager's Accounts list once and caches it under that
' property's name. OnPropertyChanged forwards each key change to its paired name so bound views
' refresh both. CarTypes only passes its constructor arguments to the base Table and adds a lookup
' by primary key.
Imports System.Xml.Serialization
Imports Gallanix.Dal
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix.Data


<Description("Tabelle: tblCarTypes. Type of cars")> <DisplayName("Fahrzeugarten")>
<GridEditableAttribute(False)>
<EntityClassMetadataAttribute(TableName:="tblCarTypes", DataTableName:="CarTypes", FilteringOnServer:=True, ConflictOption:=ConflictOption.OverwriteChanges)>
Public Class CarType
    Inherits DataRowObject(Of CarsPoolManager)

    ''' <summary>
    ''' Desc falls back to an empty string when the field has no value, so a new, unfilled row shows
    ''' as empty text rather than Nothing.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Desc
    End Function

    ''' <summary>
    ''' Accepts every row unchanged; the mandatory Desc and the length limits are only declared in
    ''' the metadata attributes, not checked here.
    ''' </summary>
    Protected Overrides Function Validating() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Performs no extra deletion of related data and reports success, so deleting a car type
    ''' depends only on the base class.
    ''' </summary>
    Protected Overrides Function DeleteReferenceData() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Saves no related data and reports success, leaving the whole save to the base class.
    ''' </summary>
    Protected Overrides Function SaveReferenceData() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Raises a second notification for the related-object name before the key's own. Setting
    ''' AccKey calls this method with "Acc", which matches no case and reaches the base, and then
    ''' the base gets "AccKey", so listeners see "Acc" first. Names without a case pass straight
    ''' through.
    ''' </summary>
    Protected Overrides Sub OnPropertyChanged(ByVal propertyName As String)
        Select Case propertyName
            Case "AccKey"
                OnPropertyChanged("Acc")
            Case "CostCenterKey"
                OnPropertyChanged("CostCenter")
            Case "ProfitCenterKey"
                OnPropertyChanged("ProfitCenter")
        End Select

        MyBase.OnPropertyChanged(propertyName)
    End Sub

    <DisplayName("Fahrzeuge")> <System.ComponentModel.Browsable(False)>
    Public ReadOnly Property Vehicles() As Vehicles
        Get
            ' Builds the vehicle list for this type on first read and stores it under "Vehicles",
            ' so later reads return the same instance and not a new list.
            If GetRelObject(Of Vehicles)("Vehicles") Is Nothing Then
                SetRelObject("Vehicles", New Vehicles(Me.Manager, Me))
            End If
            Return GetRelObject(Of Vehicles)("Vehicles")
        End Get
    End Property


    <DisplayName("Key")>
    <Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="Key", NoSearch:=True, IsPrimaryKey:=True, NoFilter:=True, Usage:=Usage.Hidden)>
    <Editable(True)> <System.ComponentModel.Browsable(False)> <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
    Public ReadOnly Property Key As Guid
        Get
            ' Primary key with no setter, so code outside the base row handling cannot change it.
            Return GetRowValue(Of Guid)("Key")
        End Get
    End Property


    <DisplayName("Fahrzeugtyp")>
    <Display(Name:="Fahrzeugtyp", Prompt:="Typ des Fahrzeuges", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=2, ShortName:="Fahrzeugtyp")>
    <EntityMemberMetadata(FieldName:="Desc", Usage:=Usage.Mandatory, MaxLength:=25)>
    <Editable(True)> <System.ComponentModel.Browsable(True)> <Description("Feld: Desc. <caption=Fahrzeugtyp> <fielduse=man> <prompt=Typ des Fahrzeuges> <sort=2>")>
    Public Property Desc As String
        Get
            ' Unlike Notice, Desc passes an explicit empty-string default.
            Return GetRowValue(Of String)("Desc", "")
        End Get
        Set(value As String)
            SetRowValue(Of String)("Desc", value)
        End Set
    End Property


    <DisplayName("Bemerkungen")>
    <Display(Name:="Bemerkungen", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=3, ShortName:="Bemerkungen", Prompt:="Bemerkungen")>
    <EntityMemberMetadata(FieldName:="Notice", Usage:=Usage.Edit, MaxLength:=2000)>
    <Editable(True)> <System.ComponentModel.Browsable(True)> <Description("Feld: Notice. <caption=Bemerkungen> <fielduse=edit> <prompt=Bemerkungen> <sort=3>")>
    Public Property Notice As String
        Get
            Return GetRowValue(Of String)("Notice")
        End Get
        Set(value As String)
            SetRowValue(Of String)("Notice", value)
        End Set
    End Property


    <DisplayName("Kontonummer")>
    <Display(Name:="Kontonummer", ShortName:="Kontonummer", Prompt:="Kontonummer", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="AccKey", Usage:=Usage.Edit, IsForeignKey:=True, NoFilter:=True, NoSearch:=True, PkFieldName:="Key", PkTableName:="tblAccounts")>
    <Editable(False)> <System.ComponentModel.Browsable(False)> <Description("Feld: AccKey. <caption=Kontonummer> <fielduse=edit> <prompt=Kontonummer> <sort=4>")>
    Public Property AccKey As Guid?
        Get
            ' Nothing here means no account is assigned to this type.
            Return GetRowValue(Of Guid?)("AccKey")
        End Get
        Set(value As Guid?)
            ' Passes "Acc" as the related name along with the key, tying the key to the Acc
            ' property.
            SetRowValue(Of Guid?)("AccKey", value, "Acc")
        End Set
    End Property

    <DisplayName("Kontonummer")>
    <Display(Name:="Kontonummer", Prompt:="Kontonummer", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True, ShortName:="Kontonummer")>
    <EntityMemberMetadata(FieldName:="AccKey", Usage:=Usage.Edit, IsForeignKey:=True, NoSearch:=True, PkFieldName:="Key", PkTableName:="tblAccounts")>
    <Editable(True)> <System.ComponentModel.Browsable(True)> <Description("Feld: AccKey. <caption=Kontonummer> <fielduse=edit> <prompt=Kontonummer> <sort=4>")>
    Public ReadOnly Property Acc As DataRowObject
        Get
            ' Looks up only when nothing is cached. If Manager, Application or FinancialManager is
            ' missing, it returns Nothing without caching, so a later read tries again. Otherwise
            ' it searches Accounts for a "Key" equal to AccKey and caches the result. If that
            ' search also yields Nothing, the cache stays empty and the search repeats on every
            ' read.
            If GetRelObject(Of DataRowObject)("Acc") Is Nothing Then
                If Me.Manager Is Nothing Then Return Nothing
                If Me.Manager.Application Is Nothing Then Return Nothing
                If Me.Manager.Application.FinancialManager Is Nothing Then Return Nothing
                Me.SetRelObject("Acc", Me.Manager.Application.FinancialManager.Accounts.FindItem("Key", AccKey))
            End If
            Return GetRelObject(Of DataRowObject)("Acc")
        End Get
    End Property

    <DisplayName("Kostenstelle")>
    <Display(Name:="Kostenstelle", ShortName:="Kostenstelle", Prompt:="Kostenstelle", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="CostCenterKey", Usage:=Usage.Edit, IsForeignKey:=True, NoFilter:=True, NoSearch:=True, PkFieldName:="Key", PkTableName:="tblAccounts")>
    <Editable(False)> <System.ComponentModel.Browsable(False)> <Description("Feld: CostCenterKey. <caption=Kostenstelle> <fielduse=edit> <prompt=Kostenstelle> <sort=5>")>
    Public Property CostCenterKey As Guid?
        Get
            Return GetRowValue(Of Guid?)("CostCenterKey")
        End Get
        Set(value As Guid?)
            SetRowValue(Of Guid?)("CostCenterKey", value, "CostCenter")
        End Set
    End Property

    <DisplayName("Kostenstelle")>
    <Display(Name:="Kostenstelle", Prompt:="Kostenstelle", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True, ShortName:="Kostenstelle")>
    <EntityMemberMetadata(FieldName:="CostCenterKey", Usage:=Usage.Edit, IsForeignKey:=True, NoSearch:=True, PkFieldName:="Key", PkTableName:="tblAccounts")>
    <Editable(True)> <System.ComponentModel.Browsable(True)> <Description("Feld: CostCenterKey. <caption=Kostenstelle> <fielduse=edit> <prompt=Kostenstelle> <sort=5>")>
    Public ReadOnly Property CostCenter As DataRowObject
        Get
            ' Follows the same lazy pattern as Acc, but uses CostCenterKey. It also searches the
            ' Accounts list, which matches PkTableName tblAccounts in the metadata.
            If GetRelObject(Of DataRowObject)("CostCenter") Is Nothing Then
                If Me.Manager Is Nothing Then Return Nothing
                If Me.Manager.Application Is Nothing Then Return Nothing
                If Me.Manager.Application.FinancialManager Is Nothing Then Return Nothing
                Me.SetRelObject("CostCenter", Me.Manager.Application.FinancialManager.Accounts.FindItem("Key", CostCenterKey))
            End If
            Return GetRelObject(Of DataRowObject)("CostCenter")
        End Get
    End Property


    <DisplayName("Kostenträger")>
    <Display(Name:="Kostenträger", ShortName:="Kostenträger", Prompt:="Kostenträger", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="ProfitCenterKey", Usage:=Usage.Edit, IsForeignKey:=True, NoFilter:=True, NoSearch:=True, PkFieldName:="Key", PkTableName:="tblAccounts")>
    <Editable(False)> <System.ComponentModel.Browsable(False)> <Description("Feld: ProfitCenterKey. <caption=Kostenträger> <fielduse=edit> <prompt=Kostenträger> <sort=6>")>
    Public Property ProfitCenterKey As Guid?
        Get
            Return GetRowValue(Of Guid?)("ProfitCenterKey")
        End Get
        Set(value As Guid?)
            SetRowValue(Of Guid?)("ProfitCenterKey", value, "ProfitCenter")
        End Set
    End Property

    <DisplayName("Kostenträger")>
    <Display(Name:="Kostenträger", Prompt:="Kostenträger", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True, ShortName:="Kostenträger")>
    <EntityMemberMetadata(FieldName:="ProfitCenterKey", Usage:=Usage.Edit, IsForeignKey:=True, NoSearch:=True, PkFieldName:="Key", PkTableName:="tblAccounts")>
    <Editable(True)> <System.ComponentModel.Browsable(True)> <Description("Feld: ProfitCenterKey. <caption=Kostenträger> <fielduse=edit> <prompt=Kostenträger> <sort=6>")>
    Public ReadOnly Property ProfitCenter As DataRowObject
        Get
            ' Follows the same lazy pattern as Acc for ProfitCenterKey, also in the Accounts list;
            ' a missing manager link returns Nothing without caching.
            If GetRelObject(Of DataRowObject)("ProfitCenter") Is Nothing Then
                If Me.Manager Is Nothing Then Return Nothing
                If Me.Manager.Application Is Nothing Then Return Nothing
                If Me.Manager.Application.FinancialManager Is Nothing Then Return Nothing
                Me.SetRelObject("ProfitCenter", Me.Manager.Application.FinancialManager.Accounts.FindItem("Key", ProfitCenterKey))
            End If
            Return GetRelObject(Of DataRowObject)("ProfitCenter")
        End Get
    End Property


    <DisplayName("Aenderungsdatum")>
    <Display(Name:="Aenderungsdatum", Prompt:="Aenderungsdatum", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=8, ShortName:="Aenderungsdatum")>
    <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)>
    <Editable(False)> <System.ComponentModel.Browsable(True)> <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=8>")>
    Public ReadOnly Property DateEdited As Date
        Get
            ' A row without an edit date reports a fixed default date instead of failing, so
            ' sorting and display always have a value.
            Return GetRowValue(Of Date)("DateEdited", New Date(1900, 1, 1))
        End Get
    End Property


    <DisplayName("Erfasser")>
    <Display(Name:="Erfasser", Prompt:="Erfasser", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=9, ShortName:="Erfasser")>
    <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
    <Editable(False)> <System.ComponentModel.Browsable(True)> <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=9>")>
    Public ReadOnly Property UserEdited As String
        Get
            ' Falls back to "sys" when no editing user is stored.
            Return GetRowValue(Of String)("UserEdited", "sys")
        End Get
    End Property

    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False), System.ComponentModel.Browsable(False), System.ComponentModel.ReadOnly(True)>
    Public ReadOnly Property CarsPoolManager As CarsPoolManager
        Get
            ' Kept for older callers. Because the Obsolete flag is False, using it gives a
            ' compiler warning, not an error, and it returns the same Manager.
            Return Manager
        End Get
    End Property

    <System.ComponentModel.Browsable(True)> <System.ComponentModel.ReadOnly(True)>
    Public ReadOnly Property Myself As CarType
        Get
            ' Returns the instance itself, so binding and grid code can reach the whole object
            ' through a property.
            Return Me
        End Get
    End Property

End Class

#Region "List of CarType"

''' <summary>
''' Carries the same table metadata as CarType, so the list and its items map to the same table,
''' tblCarTypes.
''' </summary>
<Description("Tabelle: tblCarTypes. Type of cars")> <DisplayName("Fahrzeugarten")>
<GridEditableAttribute(False)>
<EntityClassMetadataAttribute(TableName:="tblCarTypes", DataTableName:="CarTypes", FilteringOnServer:=True, ConflictOption:=ConflictOption.OverwriteChanges)>
Public Class CarTypes
    Inherits Table(Of CarType, CarsPoolManager)

    ''' <summary>
    ''' Loads through the base Table with only the manager.
    ''' </summary>
    Friend Sub New(ByVal manager As CarsPoolManager)
        MyBase.New(manager)
    End Sub

    ''' <summary>
    ''' The noLoadData flag goes unchanged to the base constructor, which decides whether rows are
    ''' read at construction.
    ''' </summary>
    Friend Sub New(ByVal manager As CarsPoolManager, noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub

    Friend Sub New(manager As CarsPoolManager, ByVal filterExpression As String, ByVal sort As String)
        ' Passes Nothing for the list delegate, so the base works from the filter expression and
        ' sort string.
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub

    Friend Sub New(manager As CarsPoolManager, ByVal filterExpression As String)
        ' Same as the filtered constructor, with an empty sort string.
        MyBase.New(manager, Nothing, filterExpression, "")
    End Sub

    Friend Sub New(ByVal manager As CarsPoolManager, ByVal getList As System.Func(Of IEnumerable(Of CarType)), ByVal sort As String, ByVal sourceList As CarTypes)
        ' Builds the list from the getList delegate instead of a filter, passing sourceList
        ' through with the sort.
        MyBase.New(manager, getList, sort, sourceList)
    End Sub

    Friend Sub New(ByVal manager As CarsPoolManager, ByVal getList As System.Func(Of IEnumerable(Of CarType)), ByVal sourceList As CarTypes)
        ' Delegate-based construction with an empty sort string.
        MyBase.New(manager, getList, "", sourceList)
    End Sub

    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False), System.ComponentModel.Browsable(False), System.ComponentModel.ReadOnly(True)> _
    Public ReadOnly Property CarsPoolManager As CarsPoolManager
        Get
            ' Obsolete alias for Manager on the list, matching the one on CarType.
            Return Manager
        End Get
    End Property

    ''' <summary>
    ''' Shadows hides the base member of the same name only when called through a CarTypes
    ''' reference. An empty list returns Nothing at once. Otherwise it scans the items in order and
    ''' compares Key with Object.Equals, returning the first match or Nothing. With duplicate keys,
    ''' the earliest item wins.
    ''' </summary>
    Public Shadows Function ItemByPk(ByVal key As Guid) As CarType
        If Count <= 0 Then
            Return Nothing
        Else
            Return Me.Where(Function(itm) Object.Equals(itm.Key, key)).FirstOrDefault()
        End If
    End Function

End Class
#End Region
