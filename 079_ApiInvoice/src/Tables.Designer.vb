#Region "Invoice Tables"

<ComponentModel.DisplayName("Druckereinstellungen pro Benutzer")>
<ComponentModel.Description("Tabelle: tblPrintDefsUser. Savings of printer definition per user")>
<Ixtelix.Data.GridEditable(False)>
<Ixtelix.Data.EntityClassMetadata(TableName:="tblPrintDefsUser", DataTableName:="PrintDefsUser",
    ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class PrintDefsUser
    Inherits Ixtelix.Data.DataRowObject(Of InvoiceManager)

    Public Sub New()
    End Sub

#Region "Public Methods"
    Protected Overrides Function Validating() As Boolean
        Return True
    End Function

    Protected Overrides Function DeleteReferenceData() As Boolean
        Return True
    End Function

    Protected Overrides Function SaveReferenceData() As Boolean
        Return True
    End Function
#End Region

    <ComponentModel.Browsable(False)>
    <System.ComponentModel.ReadOnly(True)>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
              "Please use the ""Manager"" property from now on!", False)>
    Public ReadOnly Property InvoiceManager() As InvoiceManager
        Get
            Return Manager
        End Get
    End Property

    <ComponentModel.Browsable(True)>
    <System.ComponentModel.ReadOnly(True)>
    Public ReadOnly Property Myself() As PrintDefsUser
        Get
            Return Me
        End Get
    End Property

    Public ReadOnly Property LoginName As String
        Get
            If String.IsNullOrWhiteSpace(User) Then User = Environment.UserName
            Return User
        End Get
    End Property

#Region "Overrides - Miscellaneous"
    Public Overrides Function ToString() As String
        Return User
    End Function
#End Region

#Region "Column accessors"

#Region "Key"
    <ComponentModel.DisplayName("Key")>
    <ComponentModel.Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
    <ComponentModel.DataAnnotations.Editable(True)>
    <ComponentModel.DataAnnotations.Display(Name:="Key", ShortName:="Key",
                           Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <ComponentModel.Browsable(False)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="Key", Usage:=Ixtelix.Data.Usage.Hidden, NoSearch:=True,
                                    NoFilter:=True, IsPrimaryKey:=True)>
    Public ReadOnly Property Key As Guid
        Get
            Return GetRowValue(Of Guid)("Key")
        End Get
    End Property
#End Region

#Region "User"
    <ComponentModel.DisplayName("Loginname")>
    <ComponentModel.Description("Feld: User. Relation to login of user <caption=Loginname> <fielduse=mand> <prompt=Benutzername> <sort=2>")>
    <ComponentModel.DataAnnotations.Editable(True)>
    <ComponentModel.DataAnnotations.Required()>
    <ComponentModel.DataAnnotations.Display(Name:="Loginname", Description:="Relation to login of user", ShortName:="Loginname", Prompt:="Benutzername",
                           Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <ComponentModel.Browsable(True)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="User", Usage:=Ixtelix.Data.Usage.Mandatory, MaxLength:=25)>
    Public Property User() As String
        Get
            Return GetRowValue(Of String)("User", "")
        End Get
        Set(value As String)
            SetRowValue(Of String)("User", value)
        End Set
    End Property
#End Region

#Region "PtrDefNameKey"
    <ComponentModel.Browsable(False)> <ComponentModel.DataAnnotations.Editable(False)>
    <ComponentModel.DisplayName("Drucker")>
    <ComponentModel.Description("Feld: PtrDefNameKey. <caption=Drucker> <fielduse=edit> <prompt=Name des Druckers> <sort=3>")>
    <ComponentModel.DataAnnotations.Display(Name:="Drucker", ShortName:="Drucker",
                                            Prompt:="Name des Druckers",
                                            AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="PtrDefNameKey", Usage:=Ixtelix.Data.Usage.Edit,
            NoSearch:=True, NoFilter:=True, IsForeignKey:=True,
            PkTableName:="tblPrinterDefNames", PkFieldName:="Key")>
    Public Property PtrDefNameKey() As Guid
        Get
            Return GetRowValue(Of Guid)("PtrDefNameKey")
        End Get
        Set(value As Guid)
            SetRowValue(Of Guid)("PtrDefNameKey", value, "PtrDefName")
        End Set
    End Property

    <ComponentModel.Browsable(True)> <ComponentModel.DataAnnotations.Editable(True)>
    <ComponentModel.DisplayName("Drucker")>
    <ComponentModel.Description("Feld: PtrDefNameKey. <caption=Drucker> <fielduse=edit> <prompt=Name des Druckers> <sort=3>")>
    <ComponentModel.DataAnnotations.Display(Name:="Drucker", ShortName:="Drucker",
                                            Prompt:="Name des Druckers",
                                            Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="PtrDefNameKey", Usage:=Ixtelix.Data.Usage.Edit,
            NoSearch:=True, IsForeignKey:=True,
            PkTableName:="tblPrinterDefNames", PkFieldName:="Key")>
    Public ReadOnly Property PtrDefName() As PrinterDefName
        Get
            If GetRelObject(Of PrinterDefName)("PtrDefName") Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                SetRelObject("PtrDefName", Manager.PrinterDefNames.FindItem("Key", PtrDefNameKey))
            End If

            Return GetRelObject(Of PrinterDefName)("PtrDefName")
        End Get
    End Property
#End Region

#Region "PtrSettings"
    <ComponentModel.Browsable(True)> <ComponentModel.DataAnnotations.Editable(True)>
    <ComponentModel.DisplayName("Druckereinstellungen")>
    <ComponentModel.Description("Feld: PtrSettings. Druckereinstellungen Binär gespeichert <caption=Druckereinstellungen> <fielduse=hidden> <prompt=Einstellungen des Druckers> <sort=4>")>
    <ComponentModel.DataAnnotations.Display(Name:="Druckereinstellungen", Description:="Druckereinstellungen Binär gespeichert", ShortName:="Druckereinstellungen",
                                            Prompt:="Einstellungen des Druckers",
                                            Order:=4, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="PtrSettings", Usage:=Ixtelix.Data.Usage.Hidden, MaxLength:=-1, NoSearch:=True, NoFilter:=True)>
    Public Property PtrSettings() As String
        Get
            Return GetRowValue(Of String)("PtrSettings")
        End Get
        Set(value As String)
            SetRowValue(Of String)("PtrSettings", value)
        End Set
    End Property

    Public Property PrinterSettings() As System.Drawing.Printing.PrinterSettings
        Get
            If String.IsNullOrWhiteSpace(Me.PtrSettings) Then
                Return Nothing
            Else
                Return Ixtelix.Windows.Tools.PrinterSettingsExtensions.SettingFromString(Me.PtrSettings)
            End If
        End Get
        Set(value As System.Drawing.Printing.PrinterSettings)
            If value Is Nothing Then
                Me.PtrSettings = Nothing
            Else
                Me.PtrSettings = Nothing
                Me.PtrSettings = Ixtelix.Windows.Tools.PrinterSettingsExtensions.SettingToString(value)
            End If

            Me.OnPropertyChanged("PrinterName")
        End Set
    End Property

    <ComponentModel.DataAnnotations.Display(Name:="Printername", ShortName:="Printername", Prompt:="Name des Printers",
                                            Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=False)>
    Public ReadOnly Property PrinterName As String
        Get
            If Me.PrinterSettings Is Nothing Then Return Nothing
            Return Me.PrinterSettings.PrinterName
        End Get
    End Property
#End Region

#Region "DateEdited"
    <ComponentModel.DisplayName("Aenderungsdatum")>
    <ComponentModel.Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=6>")>
    <ComponentModel.DataAnnotations.Editable(False)>
    <ComponentModel.DataAnnotations.Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum",
                                            Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <ComponentModel.Browsable(True)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="DateEdited", Usage:=Ixtelix.Data.Usage.View)>
    Public ReadOnly Property DateEdited As Date
        Get
            Return GetRowValue(Of Date)("DateEdited", New Date(1900, 1, 1))
        End Get
    End Property
#End Region

#Region "UserEdited"
    <ComponentModel.DisplayName("Erfasser")>
    <ComponentModel.Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=7>")>
    <ComponentModel.DataAnnotations.Editable(False)>
    <ComponentModel.DataAnnotations.Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser",
                                            Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <ComponentModel.Browsable(True)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="UserEdited", Usage:=Ixtelix.Data.Usage.View, MaxLength:=25)>
    Public ReadOnly Property UserEdited() As String
        Get
            Return GetRowValue(Of String)("UserEdited", "sys")
        End Get
    End Property
#End Region

#End Region

End Class

<ComponentModel.DisplayName("Logische Druckernamen")>
<ComponentModel.Description("Tabelle: tblPrinterDefNames. table storing the printerdefinitions per user for the documents which have a virtual printer name")>
<Ixtelix.Data.GridEditable(True)>
<Ixtelix.Data.EntityClassMetadata(TableName:="tblPrinterDefNames", DataTableName:="PrinterDefNames",
    ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class PrinterDefNames
    Inherits Gallanix.Dal.Table(Of PrinterDefName, InvoiceManager)

    Friend Sub New(manager As InvoiceManager)
        MyBase.New(manager)
    End Sub

    Friend Sub New(manager As InvoiceManager, noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub

    Friend Sub New(manager As InvoiceManager, filterExpression As String, sort As String)
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub

    Friend Sub New(manager As InvoiceManager, filterExpression As String)
        MyBase.New(manager, Nothing, filterExpression, "")
    End Sub

    Friend Sub New(manager As InvoiceManager, getList As Func(Of IEnumerable(Of PrinterDefName)), sort As String, sourceList As PrinterDefNames)
        MyBase.New(manager, getList, sort, sourceList)
    End Sub

    Friend Sub New(manager As InvoiceManager, getList As Func(Of IEnumerable(Of PrinterDefName)), sourceList As PrinterDefNames)
        MyBase.New(manager, getList, "", sourceList)
    End Sub

    <ComponentModel.Browsable(False)>
    <System.ComponentModel.ReadOnly(True)>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
              "Please use the ""Manager"" property from now on!", False)>
    Public ReadOnly Property InvoiceManager() As InvoiceManager
        Get
            Return Manager
        End Get
    End Property

    Public Function ItemByPk(ByVal key As Guid) As PrinterDefName
        If Count <= 0 Then Return Nothing
        Return (From itm As PrinterDefName In Me Where Equals(itm.Key, key)).FirstOrDefault
    End Function

End Class

<ComponentModel.DisplayName("Logische Druckernamen")>
<ComponentModel.Description("Tabelle: tblPrinterDefNames. table storing the printerdefinitions per user for the documents which have a virtual printer name")>
<Ixtelix.Data.GridEditable(True)>
<Ixtelix.Data.EntityClassMetadata(TableName:="tblPrinterDefNames", DataTableName:="PrinterDefNames",
    ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class PrinterDefName
    Inherits Ixtelix.Data.DataRowObject(Of InvoiceManager)

    Public Sub New()
    End Sub

#Region "Public Methods"
    Protected Overrides Function Validating() As Boolean
        Return True
    End Function

    Protected Overrides Function DeleteReferenceData() As Boolean
        Return True
    End Function

    Protected Overrides Function SaveReferenceData() As Boolean
        Return True
    End Function
#End Region

    <ComponentModel.Browsable(False)>
    <System.ComponentModel.ReadOnly(True)>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
              "Please use the ""Manager"" property from now on!", False)>
    Public ReadOnly Property InvoiceManager() As InvoiceManager
        Get
            Return Manager
        End Get
    End Property

    <ComponentModel.Browsable(True)>
    <System.ComponentModel.ReadOnly(True)>
    Public ReadOnly Property Myself() As PrinterDefName
        Get
            Return Me
        End Get
    End Property

#Region "Overrides - Miscellaneous"
    Public Overrides Function ToString() As String
        Return DefName
    End Function
#End Region

#Region "Relations and Group accessors (ReadOnly)"
    <ComponentModel.Browsable(False)>
    <ComponentModel.DisplayName("Druckereinstellungen pro Benutzer")>
    Public ReadOnly Property PrintDefsUsers() As PrintDefsUsers
        Get
            If GetRelObject(Of PrintDefsUsers)("PrintDefsUsers") Is Nothing Then
                SetRelObject("PrintDefsUsers", New PrintDefsUsers(Manager, Me))
            End If
            Return GetRelObject(Of PrintDefsUsers)("PrintDefsUsers")
        End Get
    End Property
    <ComponentModel.Browsable(False)>
    <ComponentModel.DisplayName("Dokumententypen")>
    Public ReadOnly Property DocTypes() As DocTypes
        Get
            If GetRelObject(Of DocTypes)("DocTypes") Is Nothing Then
                SetRelObject("DocTypes", New DocTypes(Manager, Me))
            End If
            Return GetRelObject(Of DocTypes)("DocTypes")
        End Get
    End Property
#End Region

#Region "Column accessors"

#Region "Key"
    <ComponentModel.DisplayName("Key")>
    <ComponentModel.Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <nosearch> <nofilter> <sort=1>")>
    <ComponentModel.DataAnnotations.Editable(True)>
    <ComponentModel.DataAnnotations.Display(Name:="Key", ShortName:="Key",
                           Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <ComponentModel.Browsable(False)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="Key", Usage:=Ixtelix.Data.Usage.Hidden,
        NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
    Public ReadOnly Property Key As Guid
        Get
            Return GetRowValue(Of Guid)("Key")
        End Get
    End Property
#End Region

#Region "DefName"
    <ComponentModel.DisplayName("Printername")>
    <ComponentModel.Description("Feld: DefName. <caption=Printername> <fielduse=edit> <prompt=Name des Printerobjektes> <sort=2>")>
    <ComponentModel.DataAnnotations.Editable(True)>
    <ComponentModel.DataAnnotations.Display(Name:="Printername", ShortName:="Printername", Prompt:="Name des Printerobjektes",
                                            Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <ComponentModel.Browsable(True)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="DefName", Usage:=Ixtelix.Data.Usage.Edit, MaxLength:=30)>
    Public Property DefName() As String
        Get
            Return GetRowValue(Of String)("DefName", "")
        End Get
        Set(value As String)
            SetRowValue(Of String)("DefName", value)
        End Set
    End Property
#End Region

#Region "Desc"
    <ComponentModel.DisplayName("Bemerkungen")>
    <ComponentModel.Description("Feld: Desc. Notes for printer definitions <caption=Bemerkungen> <fielduse=edit> <prompt=Bemerkungen> <sort=3>")>
    <ComponentModel.DataAnnotations.Editable(True)>
    <ComponentModel.DataAnnotations.Display(Name:="Bemerkungen", Description:="Notes for printer definitions", ShortName:="Bemerkungen", Prompt:="Bemerkungen",
                                            Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <ComponentModel.Browsable(True)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="Desc", Usage:=Ixtelix.Data.Usage.Edit, MaxLength:=500)>
    Public Property Desc() As String
        Get
            Return GetRowValue(Of String)("Desc")
        End Get
        Set(value As String)
            SetRowValue(Of String)("Desc", value)
        End Set
    End Property
#End Region

#Region "DateEdited"
    <ComponentModel.DisplayName("Aenderungsdatum")>
    <ComponentModel.Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <nosearch> <nofilter> <sort=5>")>
    <ComponentModel.DataAnnotations.Editable(False)>
    <ComponentModel.DataAnnotations.Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum",
                                            Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=False)>
    <ComponentModel.Browsable(True)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="DateEdited", Usage:=Ixtelix.Data.Usage.View,
        NoSearch:=True, NoFilter:=True)>
    Public ReadOnly Property DateEdited As Date
        Get
            Return GetRowValue(Of Date)("DateEdited", New Date(1900, 1, 1))
        End Get
    End Property
#End Region

#Region "UserEdited"
    <ComponentModel.DisplayName("Erfasser")>
    <ComponentModel.Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=6>")>
    <ComponentModel.DataAnnotations.Editable(False)>
    <ComponentModel.DataAnnotations.Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser",
                                            Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <ComponentModel.Browsable(True)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="UserEdited", Usage:=Ixtelix.Data.Usage.View, MaxLength:=25)>
    Public ReadOnly Property UserEdited() As String
        Get
            Return GetRowValue(Of String)("UserEdited", "sys")
        End Get
    End Property
#End Region

#End Region

End Class

#End Region
