' Defines data-row entities for user logins and their per-company access rights, plus collection
' tables for those access rows and for the sign-on/sign-off records, all tied to a
' UserMngmtManager through the Ixtelix.Data base classes. Each row property reads and writes one
' named column through GetRowValue and SetRowValue, while the attributes carry the table, column,
' display and key metadata. A UMUser builds its UMCompaniesToUsers collection on first access,
' filtered on its own Key, and registers itself as that collection's parent so that inserted rows
' get the user's Key in Userkey. Foreign-key navigation (UMUser.Group, UMCompaniesToUser.User)
' looks the target up in the Manager's tables on first access and caches it in a named relation
' slot. The key setter passes that same slot name.
Imports System.ComponentModel
Imports Ixtelix.Data
Imports Ixtelix.Core

''' <inheritdoc />
<GridEditable(True), Ixtelix.Data.EntityClassMetadata(TableName:="tblUMUsers", DataTableName:="UMUsers", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=False)>
<DisplayName("Benutzerlogins")>
<Description("Tabelle: tblUMUsers. Tabel for Users which have access to the system Access rights ar either definbed for the user or by groups")>
Public Class UMUser
    Inherits DataRowObject(Of UserMngmtManager)

    ''' <summary>
    ''' Child table: tblUMCompaniesToUsers
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Browsable(False), DisplayName("Firmenzugriffe")>
    Public ReadOnly Property UMCompaniesToUsers As UMCompaniesToUsers
        Get
            ' The slot name is shared by the check, the store and the final read below, so all
            ' three must use the same string or the collection would be rebuilt on every access.
            Dim sourceKey As String = "UMCompaniesToUsers"
            ' The child table is created once per user object and then reused. It keeps the filter
            ' built from the Key value at the time of that first access, even if Key is changed
            ' afterwards.
            If GetRelObject(Of UMCompaniesToUsers)(sourceKey) Is Nothing Then
                ' Passing Me makes the new table filter on this user's Key and record this user as
                ' its parent. InsertItemCore in UMCompaniesToUsers relies on that parent to stamp
                ' Userkey.
                SetRelObject(sourceKey, New UMCompaniesToUsers(Manager, Me))
            End If

            ' The result is read back from the slot instead of using the new instance directly, so
            ' every caller receives whatever object the base class holds under this name.
            Return GetRelObject(Of UMCompaniesToUsers)(sourceKey)
        End Get
    End Property

    ''' <summary>
    ''' Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DataAnnotations.Editable(True)>
    <Browsable(True)>
    <DisplayName("Key"), Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
    <DataAnnotations.Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
    Public Property Key As Guid
        Get
            ' No fallback argument is given here, unlike the Boolean and String fields below that
            ' pass one.
            Return GetRowValue(Of System.Guid)("Key")
        End Get
        Set(ByVal Value As System.Guid)
            SetRowValue(Of System.Guid)("Key", Value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: IsADLogin. <caption=AD aktiv> <fielduse=edit> <prompt=Ist im AD definiert> <sort=2>
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DataAnnotations.Editable(True)>
    <Browsable(True)>
    <DisplayName("AD aktiv"), Description("Feld: IsADLogin. <caption=AD aktiv> <fielduse=edit> <prompt=Ist im AD definiert> <sort=2>")>
    <DataAnnotations.Display(Name:="AD aktiv", ShortName:="AD aktiv", Prompt:="Ist im AD definiert", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="IsADLogin", Usage:=Usage.Edit)>
    Public Property IsADLogin As Boolean
        Get
            ' False is passed as the fallback argument, so this property has a fixed value to
            ' return when the column holds nothing.
            Return GetRowValue(Of Boolean)("IsADLogin", False)
        End Get
        Set(ByVal Value As Boolean)
            SetRowValue(Of Boolean)("IsADLogin", Value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: ADLogin. <caption=AD Login> <fielduse=edit> <prompt=Loginname aus AD> <sort=3>
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DataAnnotations.Editable(True)>
    <Browsable(True)>
    <DisplayName("AD Login"), Description("Feld: ADLogin. <caption=AD Login> <fielduse=edit> <prompt=Loginname aus AD> <sort=3>")>
    <DataAnnotations.Display(Name:="AD Login", ShortName:="AD Login", Prompt:="Loginname aus AD", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="ADLogin", Usage:=Usage.Edit, MaxLength:=100)>
    Public Property ADLogin As String
        Get
            ' No fallback is given, so unlike Login this may come back as Nothing. The constructor
            ' starts it as String.Empty, which the AD check in validating depends on.
            Return GetRowValue(Of String)("ADLogin")
        End Get
        Set(ByVal Value As String)
            SetRowValue(Of String)("ADLogin", Value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: Login. <caption=Login> <fielduse=edit> <prompt=Lognin Name> <sort=4>
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DataAnnotations.Editable(True)>
    <Browsable(True)>
    <DisplayName("Login"), Description("Feld: Login. <caption=Login> <fielduse=edit> <prompt=Lognin Name> <sort=4>")>
    <DataAnnotations.Display(Name:="Login", ShortName:="Login", Prompt:="Lognin Name", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="Login", Usage:=Usage.Edit, MaxLength:=50, IsUnique:=True)>
    Public Property Login As String
        Get
            ' The empty-string fallback means Login does not come back as Nothing here. The
            ' metadata also marks the column as unique with a maximum of 50 characters.
            Return GetRowValue(Of String)("Login", "")
        End Get
        Set(ByVal Value As String)
            SetRowValue(Of String)("Login", Value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: Password. Pasword should be crypted <caption=Passwort> <fielduse=hidden> <prompt=Passwort eingeben> <sort=5>
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DataAnnotations.Editable(True)>
    <Browsable(True)>
    <DisplayName("Passwort"), Description("Feld: Password. Pasword should be crypted <caption=Passwort> <fielduse=hidden> <prompt=Passwort eingeben> <sort=5>")>
    <DataAnnotations.Display(Name:="Passwort", Description:="Pasword should be crypted", ShortName:="Passwort", Prompt:="Passwort eingeben", Order:=5, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="Password", Usage:=Usage.Hidden, MaxLength:=25, NoSearch:=True, NoFilter:=True)>
    Public Property [Password] As String
        Get
            ' The value is stored and returned exactly as given, and nothing in this class
            ' transforms it. The column metadata caps it at 25 characters and hides it from search
            ' and filter.
            Return GetRowValue(Of String)("Password")
        End Get
        Set(ByVal Value As String)
            SetRowValue(Of String)("Password", Value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: EmployeeKey. <caption=Mitarbeiter> <fielduse=hidden> <prompt=> <sort=6>
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DataAnnotations.Editable(True)>
    <Browsable(True)>
    <DisplayName("Mitarbeiter"), Description("Feld: EmployeeKey. <caption=Mitarbeiter> <fielduse=hidden> <prompt=> <sort=6>")>
    <DataAnnotations.Display(Name:="Mitarbeiter", ShortName:="Mitarbeiter", Order:=6, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="EmployeeKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)>
    Public Property EmployeeKey As Global.System.Nullable(Of Guid)
        Get
            ' This is nullable in the row, but the constructor sets Guid.Empty rather than
            ' Nothing, so new users start with an empty, non-null key.
            Return GetRowValue(Of System.Guid?)("EmployeeKey")
        End Get
        Set(ByVal Value As System.Guid?)
            SetRowValue(Of System.Guid?)("EmployeeKey", Value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: Notes. <caption=Notes> <fielduse=Edit> <prompt=Bemerkungen> <sort=7>
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DataAnnotations.Editable(True)>
    <Browsable(True)>
    <DisplayName("Notes"), Description("Feld: Notes. <caption=Notes> <fielduse=Edit> <prompt=Bemerkungen> <sort=7>")>
    <DataAnnotations.Display(Name:="Notes", ShortName:="Notes", Prompt:="Bemerkungen", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="Notes", Usage:=Usage.Edit, MaxLength:=2000)>
    Public Property Notes As String
        Get
            Return GetRowValue(Of String)("Notes")
        End Get
        Set(ByVal Value As String)
            SetRowValue(Of String)("Notes", Value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: GroupKey. Key to groups <caption=Zugriffsgruppe> <fielduse=edit> <prompt=Gruppenname für Zugriffsberechtigungen> <sort=8>
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DataAnnotations.Editable(False)>
    <Browsable(False)>
    <DisplayName("Zugriffsgruppe"), Description("Feld: GroupKey. Key to groups <caption=Zugriffsgruppe> <fielduse=edit> <prompt=Gruppenname für Zugriffsberechtigungen> <sort=8>")>
    <DataAnnotations.Display(Name:="Zugriffsgruppe", Description:="Key to groups", ShortName:="Zugriffsgruppe", Prompt:="Gruppenname für Zugriffsberechtigungen", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="GroupKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblUMGroups", PkFieldName:="Key")>
    Public Property GroupKey As Guid
        Get
            ' Guid.Empty here is what validating treats as "no group assigned".
            Return GetRowValue(Of System.Guid)("GroupKey")
        End Get
        Set(ByVal Value As System.Guid)
            ' The third argument is the relation name "Group", the same slot name the Group
            ' property uses for its cached UMGroup. This links a change of the key to that cached
            ' navigation object.
            SetRowValue(Of System.Guid)("GroupKey", Value, "Group")
        End Set
    End Property

    ''' <inheritdoc cref="GroupKey"/>
    <DataAnnotations.Editable(True)>
    <Browsable(True)>
    <DisplayName("Zugriffsgruppe"), Description("Feld: GroupKey. Key to groups <caption=Zugriffsgruppe> <fielduse=edit> <prompt=Gruppenname für Zugriffsberechtigungen> <sort=8>")>
    <DataAnnotations.Display(Name:="Zugriffsgruppe", Description:="Key to groups", ShortName:="Zugriffsgruppe", Prompt:="Gruppenname für Zugriffsberechtigungen", Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="GroupKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblUMGroups", PkFieldName:="Key")>
    Public ReadOnly Property Group As UMGroup
        Get
            ' The lookup runs only while the slot is empty. Because the test is Is Nothing, any
            ' access that still yields Nothing repeats the lookup on the next call.
            If GetRelObject(Of UMGroup)("Group") Is Nothing Then
                ' Without a Manager there is no group table to search, so Nothing is returned and
                ' nothing is cached. A later access after a Manager is set will try again.
                If Manager Is Nothing Then Return Nothing
                ' The group is found by matching the UMGroups "Key" column against the current
                ' GroupKey. With GroupKey still Guid.Empty, as after the constructor, the lookup
                ' searches for the empty Guid.
                SetRelObject("Group", Manager.UMGroups.FindItem("Key", GroupKey))
            End If

            Return GetRelObject(Of UMGroup)("Group")
        End Get
    End Property

    ''' <summary>
    ''' Feld: IsInactiv. Flag if active <caption=Aktiv> <fielduse=Edit> <prompt=Aktiv oder Inaktif> <sort=9>
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DataAnnotations.Editable(True)>
    <Browsable(True)>
    <DisplayName("Aktiv"), Description("Feld: IsInactiv. Flag if active <caption=Aktiv> <fielduse=Edit> <prompt=Aktiv oder Inaktif> <sort=9>")>
    <DataAnnotations.Display(Name:="Aktiv", Description:="Flag if active", ShortName:="Aktiv", Prompt:="Aktiv oder Inaktif", Order:=9, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="IsInactiv", Usage:=Usage.Edit)>
    Public Property IsInactiv As Boolean
        Get
            ' The field stores an inactive flag even though its caption reads "Aktiv", so True
            ' means inactive. An unset column falls back to False.
            Return GetRowValue(Of Boolean)("IsInactiv", False)
        End Get
        Set(ByVal Value As Boolean)
            SetRowValue(Of Boolean)("IsInactiv", Value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: IsMandant. Selektiv für Mandanten <caption=Mandantenselektion> <fielduse=Edit> <prompt=Aktiv falls selektiv für Mandanten> <sort=10>
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DataAnnotations.Editable(True)>
    <Browsable(True)>
    <DisplayName("Mandantenselektion"), Description("Feld: IsMandant. Selektiv für Mandanten <caption=Mandantenselektion> <fielduse=Edit> <prompt=Aktiv falls selektiv für Mandanten> <sort=10>")>
    <DataAnnotations.Display(Name:="Mandantenselektion", Description:="Selektiv für Mandanten", ShortName:="Mandantenselektion", Prompt:="Aktiv falls selektiv für Mandanten", Order:=10, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="IsMandant", Usage:=Usage.Edit)>
    Public Property IsMandant As Global.System.Nullable(Of Boolean)
        Get
            ' The property is nullable, yet False is supplied as the fallback, and the constructor
            ' also sets False, so a new row starts as False rather than Nothing.
            Return GetRowValue(Of System.Boolean?)("IsMandant", False)
        End Get
        Set(ByVal Value As System.Boolean?)
            SetRowValue(Of System.Boolean?)("IsMandant", Value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=11>
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DataAnnotations.Editable(False)>
    <Browsable(True)>
    <DisplayName("Aenderungsdatum"), Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=11>")>
    <DataAnnotations.Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=11, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)>
    Public Property DateEdited As Date
        Get
            ' A fixed fallback date is supplied, so the getter returns a real Date even when the
            ' column is empty. The constructor overwrites it with the creation time.
            Return GetRowValue(Of Date)("DateEdited", New Date(1900, 1, 1, 0, 0, 0))
        End Get
        Set(ByVal Value As Date)
            SetRowValue(Of Date)("DateEdited", Value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=12>
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DataAnnotations.Editable(False)>
    <Browsable(True)>
    <DisplayName("Erfasser"), Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=12>")>
    <DataAnnotations.Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=12, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
    Public Property UserEdited As String
        Get
            ' The empty-string fallback keeps this from returning Nothing. The column metadata
            ' limits it to 25 characters.
            Return GetRowValue(Of String)("UserEdited", "")
        End Get
        Set(ByVal Value As String)
            SetRowValue(Of String)("UserEdited", Value)
        End Set
    End Property

#Region "Default Constructor for object generation"
    ''' <summary>
    ''' Initializes a new instance of the <see cref="UMUser"/> class. 
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' The base constructor runs first so that the row storage used by the SetRowValue calls
        ' below exists before any field is assigned.
        MyBase.New()
        ' Starting with Guid.Empty means a new user fails validating until a group key is
        ' assigned.
        GroupKey = Guid.Empty
        EmployeeKey = Guid.Empty
        ' This sets ADLogin to an empty string rather than Nothing. The String.Equals test in
        ' validating only flags the empty string, so this initial value is what lets it catch a
        ' missing AD login.
        ADLogin = String.Empty
        Login = String.Empty
        ' Password starts empty and is stored unchanged by its setter.
        [Password] = String.Empty
        IsMandant = False
        ' The creation time and the operating-system user name of the running process become the
        ' initial audit values. Key is not assigned here.
        DateEdited = Date.Now
        ' Environment.UserName is the login name of the process's user, not this entity's Login
        ' field.
        UserEdited = Environment.UserName
    End Sub
#End Region

#Region "Old reference"
    ''' <summary>
    ''' The attribute's second argument is False, so callers still compile and only get a warning.
    ''' The property simply hands back Manager.
    ''' </summary>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" + vbNewLine +
             "Please use the ""Manager"" property from now on!", False)>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property UserMngmtManager As UserMngmtManager
        Get
            Return Manager
        End Get
    End Property
#End Region

#Region "Fake property to solve binding problems to multiple datagrids"
    ''' <summary>
    ''' Exposing the row as one of its own properties gives a grid column a property path that
    ''' resolves to the whole UMUser object.
    ''' </summary>
    <Browsable(True)>
    <[ReadOnly](True)>
    Public ReadOnly Property Myself As UMUser
        Get
            Return Me
        End Get
    End Property
#End Region
    ''' <summary>
    ''' This forwards to the base class with no extra handling, so change notification behaves
    ''' exactly as in DataRowObject.
    ''' </summary>
    Protected Overrides Sub OnPropertyChanged(propertyName As String)
        MyBase.OnPropertyChanged(propertyName)
    End Sub

    ''' <summary>
    ''' The display text is ADLogin, not Login. A user created without an AD login therefore shows
    ''' the empty string set in the constructor.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.ADLogin
    End Function

#Region "Validating"
    ''' <summary>
    ''' Every check runs even after one has failed, so each offending column gets its own error and
    ''' the caller sees all problems at once. For example, a new user with Login "abc", IsADLogin
    ''' True and no group or ADLogin returns False with errors on GroupKey and ADLogin, plus Key if
    ''' it is still empty.
    ''' </summary>
    Protected Overrides Function validating() As Boolean
        Dim bRc = True

        ' The constructor does not assign Key, so this check fails unless the key is set somewhere
        ' else before validation.
        If Key = Guid.Empty Then
            setColumnError("null", "Key")
            bRc = False
        End If
        ' In Visual Basic a Nothing string compares equal to "", so the first comparison already
        ' catches both empty and missing logins.
        If Login = "" Or Login Is Nothing Then
            SetColumnError("Login kann nicht leer sein", "Login")
            bRc = False
        End If
        ' This enforces the rule that every user belongs to an access group, matching the
        ' Guid.Empty default the constructor gives.
        If GroupKey = Guid.Empty Then
            setColumnError("Gruppe kann nicht leer sein ", "GroupKey")
            bRc = False
        End If
        ' String.Equals compares ordinally and treats Nothing as different from String.Empty. Only
        ' an empty ADLogin fails here, and only when IsADLogin is set.
        If IsADLogin AndAlso String.Equals(ADLogin, String.Empty) Then
            setColumnError("ADLogin kann nicht leer sein", "ADLogin")
            bRc = False
        End If
        Return bRc
    End Function
#End Region

#Region "Save and delete reference data"
    ''' <summary>
    ''' No dependent data is deleted with a user. In particular the cached UMCompaniesToUsers
    ''' collection is not touched by this override.
    ''' </summary>
    Protected Overrides Function DeleteReferenceData() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Saving a user writes only its own row here. Its company-access rows are not saved by this
    ''' override and must be saved through their own table.
    ''' </summary>
    Protected Overrides Function SaveReferenceData() As Boolean
        Return True
    End Function
#End Region

End Class

''' <inheritdoc />
<GridEditable(True), Ixtelix.Data.EntityClassMetadata(TableName:="tblUMCompaniesToUsers", DataTableName:="UMCompaniesToUsers", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=False)>
<DisplayName("Firmenzugriffe")>
<Description("Tabelle: tblUMCompaniesToUsers. Table for access right per user to companies")>
Public Class UMCompaniesToUsers
    Inherits Table(Of UMCompaniesToUser, UserMngmtManager)

#Region "Default Constructors for object generation"
    ''' <summary>
    ''' All constructors are Friend, so only code in this assembly, such as the manager or UMUser,
    ''' can create these tables. Each one forwards straight to the Table base.
    ''' </summary>
    Friend Sub New(ByVal manager As UserMngmtManager)
        MyBase.New(manager)
    End Sub

    ''' <summary>
    ''' noLoadData is handed to the base table unchanged and controls whether the base loads rows
    ''' during construction.
    ''' </summary>
    Friend Sub New(ByVal manager As UserMngmtManager, noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub

    ''' <summary>
    ''' The filter and sort strings are passed through as given, with no checking here.
    ''' </summary>
    Friend Sub New(ByVal manager As UserMngmtManager, filterExpression As String, sort As String)
        MyBase.New(manager, filterExpression:=filterExpression, sort:=sort)
    End Sub
    Friend Sub New(ByVal manager As UserMngmtManager, filterExpression As String)
        MyBase.New(manager, filterExpression:=filterExpression)
    End Sub

    ''' <summary>
    ''' This builds the table from the items supplied by getList, together with a sort and the table
    ''' they come from.
    ''' </summary>
    Friend Sub New(ByVal manager As UserMngmtManager, getList As Func(Of IEnumerable(Of UMCompaniesToUser)), sort As String, sourceList As UMCompaniesToUsers)
        MyBase.New(manager, getList, sort:=sort, sourceList:=sourceList)
    End Sub

    ''' <summary>
    ''' This is the same as the overload above with an empty sort string.
    ''' </summary>
    Friend Sub New(ByVal manager As UserMngmtManager, getList As Func(Of IEnumerable(Of UMCompaniesToUser)), sourceList As UMCompaniesToUsers)
        MyBase.New(manager, getList, sort:="", sourceList:=sourceList)
    End Sub
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Constructor needed for relation navigation
    ''' </summary>
    ''' <param name="manager"></param>
    ''' <remarks></remarks>
    Friend Sub New(ByVal manager As UserMngmtManager, uMUser As UMUser)
        ' The filter restricts the table to rows whose Userkey equals this user's Key in its
        ' standard Guid text form. For example, Key 3f2504e0-4f89-11d3-9a0c-0305e82c3301 gives
        ' "([Userkey] = '3f2504e0-4f89-11d3-9a0c-0305e82c3301')". uMUser must not be Nothing here.
        MyBase.New(manager, filterExpression:="([Userkey] = '" & uMUser.Key.ToString & "')")
        ' The parent is stored under "User", the name the User property reads back. Without it,
        ' InsertItemCore could not stamp new rows with the owning user's key.
        SetParentObj(Of UMUser)("User", uMUser)

    End Sub

    ''' <summary>
    ''' Gets the overlying table defind by parent child relation.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend ReadOnly Property User As UMUser
        Get
            ' This returns Nothing for tables built with any constructor other than the relation
            ' one, because only that constructor sets the parent.
            Return MyBase.GetParentObj(Of UMUser)("User")
        End Get
    End Property
#End Region


    ''' <summary>
    ''' The attribute's second argument is False, so callers get only a warning. The property just
    ''' returns the base Manager.
    ''' </summary>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" + vbNewLine +
             "Please use the ""Manager"" property from now on!", False)>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property UserMngmtManager As UserMngmtManager
        Get
            Return Manager
        End Get
    End Property

    ''' <summary>
    ''' This searches only the rows this table instance holds, so for a user-filtered table it
    ''' cannot find another user's rows.
    ''' </summary>
    Public Overloads Function ItemByPk(key As Guid) As UMCompaniesToUser
        ' An empty table returns Nothing at once. Otherwise the lookup is a linear scan where
        ' Object.Equals compares the boxed Guids by value, and the first match or Nothing is
        ' returned.
        Return If(Count <= 0, Nothing, Me.Where(Function(itm As UMCompaniesToUser) Object.Equals(itm.Key, key)).FirstOrDefault)
    End Function

    ''' <summary>
    ''' Inserts the item with the specified index into the table.
    ''' </summary>
    ''' <param name="index">The index.</param>
    ''' <param name="item">The item.</param>
    Protected Overrides Sub InsertItemCore(index As Integer, item As UMCompaniesToUser)
        ' A Nothing item is passed on to the base unchanged, without the key stamp.
        If item IsNot Nothing Then
            ' Only a table created for a specific user has a parent. In other tables the item's
            ' Userkey is left as the caller set it.
            If User IsNot Nothing Then
                ' Stamping the parent's key keeps rows added through a user's collection
                ' consistent with the collection's Userkey filter, even if the caller never set
                ' Userkey.
                item.Userkey = User.Key
            End If
        End If

        ' The base insert runs after the key is set, so the item already carries the user's key
        ' when the base class adds it.
        MyBase.InsertItemCore(index, item)
    End Sub
End Class

''' <summary>
''' This row type maps the same table as UMCompaniesToUsers and is the element type that table
''' holds.
''' </summary>
<GridEditable(True), EntityClassMetadata(TableName:="tblUMCompaniesToUsers", DataTableName:="UMCompaniesToUsers", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=False)>
<DisplayName("Firmenzugriffe")>
<Description("Tabelle: tblUMCompaniesToUsers. Table for access right per user to companies")>
Public Class UMCompaniesToUser
    Inherits DataRowObject(Of UserMngmtManager)


    ''' <summary>
    ''' Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DataAnnotations.Editable(True)>
    <Browsable(True)>
    <DisplayName("Key"), Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
    <DataAnnotations.Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
    Public Property Key As Guid
        Get
            Return GetRowValue(Of System.Guid)("Key")
        End Get
        Set(ByVal Value As System.Guid)
            SetRowValue(Of System.Guid)("Key", Value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: Userkey. <caption=> <fielduse=edit> <prompt=Key zu Benutzer> <sort=2>
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DataAnnotations.Editable(False)>
    <Browsable(False)>
    <DisplayName("Userkey"), Description("Feld: Userkey. <caption=> <fielduse=edit> <prompt=Key zu Benutzer> <sort=2>")>
    <DataAnnotations.Display(Prompt:="Key zu Benutzer", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="Userkey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblUMUsers", PkFieldName:="Key")>
    Public Property Userkey As Guid
        Get
            ' Guid.Empty is what comes back when no user has been assigned. Rows inserted through
            ' a user's collection get the key from InsertItemCore.
            Return GetRowValue(Of Guid)("Userkey")
        End Get
        Set(ByVal Value As Guid)
            ' The relation name "User" matches the slot the User property caches into, linking a
            ' change of the key to that cached user.
            SetRowValue(Of Guid)("Userkey", Value, "User")
        End Set
    End Property

    ''' <inheritdoc cref="Userkey"/>
    <DataAnnotations.Editable(True)>
    <Browsable(True)>
    <DisplayName("Userkey"), Description("Feld: Userkey. <caption=> <fielduse=edit> <prompt=Key zu Benutzer> <sort=2>")>
    <DataAnnotations.Display(Prompt:="Key zu Benutzer", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="Userkey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblUMUsers", PkFieldName:="Key")>
    Public ReadOnly Property User As UMUser
        Get
            ' The lookup repeats on every access for as long as the slot still yields Nothing.
            If GetRelObject(Of UMUser)("User") Is Nothing Then
                ' Without a Manager there is no user table to search, so Nothing is returned and
                ' nothing is cached.
                If Manager Is Nothing Then Return Nothing
                ' The user is found by matching the UMUsers "Key" column against this row's
                ' Userkey.
                SetRelObject("User", Manager.UMUsers.FindItem("Key", Userkey))
            End If

            Return GetRelObject(Of UMUser)("User")
        End Get
    End Property

    ''' <summary>
    ''' Feld: Companykey. <caption=> <fielduse=edit> <prompt=Key zur Firma> <sort=3>
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DataAnnotations.Editable(True)>
    <Browsable(True)>
    <DisplayName("Companykey"), Description("Feld: Companykey. <caption=> <fielduse=edit> <prompt=Key zur Firma> <sort=3>")>
    <DataAnnotations.Display(Prompt:="Key zur Firma", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="Companykey", Usage:=Usage.Edit)>
    Public Property Companykey As Guid
        Get
            ' Unlike Userkey, this has no relation name or foreign-key metadata, so no navigation
            ' property resolves it.
            Return GetRowValue(Of System.Guid)("Companykey")
        End Get
        Set(ByVal Value As System.Guid)
            SetRowValue(Of System.Guid)("Companykey", Value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: Accessallowed. <caption=Zugriff> <fielduse=edit> <prompt=1 = Zugriff erlaubt> <sort=4>
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DataAnnotations.Editable(True)>
    <Browsable(True)>
    <DisplayName("Zugriff"), Description("Feld: Accessallowed. <caption=Zugriff> <fielduse=edit> <prompt=1 = Zugriff erlaubt> <sort=4>")>
    <DataAnnotations.Display(Name:="Zugriff", ShortName:="Zugriff", Prompt:="1 = Zugriff erlaubt", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="Accessallowed", Usage:=Usage.Edit)>
    Public Property Accessallowed As Boolean
        Get
            ' False is the fallback, so an unset column reads as no access.
            Return GetRowValue(Of Boolean)("Accessallowed", False)
        End Get
        Set(ByVal Value As Boolean)
            SetRowValue(Of Boolean)("Accessallowed", Value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=5>
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DataAnnotations.Editable(False)>
    <Browsable(True)>
    <DisplayName("Aenderungsdatum"), Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=5>")>
    <DataAnnotations.Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)>
    Public Property DateEdited As Date
        Get
            ' A fixed fallback date keeps the getter from failing on an empty column. Nothing in
            ' this class sets a creation time, unlike the UMUser constructor.
            Return GetRowValue(Of Date)("DateEdited", New Date(1900, 1, 1, 0, 0, 0))
        End Get
        Set(ByVal Value As Date)
            SetRowValue(Of Date)("DateEdited", Value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=6>
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DataAnnotations.Editable(False)>
    <Browsable(True)>
    <DisplayName("Erfasser"), Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=6>")>
    <DataAnnotations.Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
    Public Property UserEdited As String
        Get
            ' The empty-string fallback also keeps ToString from returning Nothing.
            Return GetRowValue(Of String)("UserEdited", "")
        End Get
        Set(ByVal Value As String)
            SetRowValue(Of String)("UserEdited", Value)
        End Set
    End Property

#Region "Old reference"
    ''' <summary>
    ''' The attribute's second argument is False, so callers only get a warning. The property
    ''' returns Manager.
    ''' </summary>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" + vbNewLine +
             "Please use the ""Manager"" property from now on!", False)>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property UserMngmtManager As UserMngmtManager
        Get
            Return Manager
        End Get
    End Property
#End Region

#Region "Fake property to solve binding problems to multiple datagrids"
    ''' <summary>
    ''' A grid column can bind to the whole row through this self-reference.
    ''' </summary>
    <Browsable(True)>
    <[ReadOnly](True)>
    Public ReadOnly Property Myself As UMCompaniesToUser
        Get
            Return Me
        End Get
    End Property
#End Region

    ''' <summary>
    ''' The display text is the editing user's name, not a company or access value.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.UserEdited
    End Function

#Region "Validating"
    ''' <summary>
    ''' There are no checks, so rows with an empty Companykey or Userkey pass validation.
    ''' </summary>
    Protected Overrides Function validating() As Boolean
        Return True
    End Function
#End Region

#Region "Save and delete reference data"
    ''' <summary>
    ''' No dependent data is deleted along with this row.
    ''' </summary>
    Protected Overrides Function DeleteReferenceData() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Only this row itself is saved. There is no related data to write.
    ''' </summary>
    Protected Overrides Function SaveReferenceData() As Boolean
        Return True
    End Function
#End Region

End Class

''' <inheritdoc />
<GridEditable(True), Ixtelix.Data.EntityClassMetadata(TableName:="tblUMLCProof", DataTableName:="UMLCProof", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=False)>
<DisplayName("Registrierung der Benutzer")>
<Description("Tabelle: tblUMLCProof. Table for protocoll of sign on and sign off users for license checking")>
Public Class UMLCProofs
    Inherits Table(Of UMLCProof, UserMngmtManager)

#Region "Default Constructors for object generation"
    ''' <summary>
    ''' These are Friend constructors that forward to the Table base, so only this assembly can
    ''' create the table.
    ''' </summary>
    Friend Sub New(ByVal manager As UserMngmtManager)
        MyBase.New(manager)
    End Sub

    ''' <summary>
    ''' noLoadData is passed through to the base to control loading when the table is constructed.
    ''' </summary>
    Friend Sub New(ByVal manager As UserMngmtManager, noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub

    ''' <summary>
    ''' The filter and sort strings reach the base unchanged.
    ''' </summary>
    Friend Sub New(ByVal manager As UserMngmtManager, filterExpression As String, sort As String)
        MyBase.New(manager, filterExpression:=filterExpression, sort:=sort)
    End Sub
    Friend Sub New(ByVal manager As UserMngmtManager, filterExpression As String)
        MyBase.New(manager, filterExpression:=filterExpression)
    End Sub

    ''' <summary>
    ''' The items come from getList, with the given sort and source table.
    ''' </summary>
    Friend Sub New(ByVal manager As UserMngmtManager, getList As Func(Of IEnumerable(Of UMLCProof)), sort As String, sourceList As UMLCProofs)
        MyBase.New(manager, getList, sort:=sort, sourceList:=sourceList)
    End Sub

    ''' <summary>
    ''' This is the same as the overload above with an empty sort string.
    ''' </summary>
    Friend Sub New(ByVal manager As UserMngmtManager, getList As Func(Of IEnumerable(Of UMLCProof)), sourceList As UMLCProofs)
        MyBase.New(manager, getList, sort:="", sourceList:=sourceList)
    End Sub
#End Region

#Region "Old reference"
    ''' <summary>
    ''' The attribute's second argument is False, so callers only get a warning. The property just
    ''' returns Manager.
    ''' </summary>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" + vbNewLine +
             "Please use the ""Manager"" property from now on!", False)>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property UserMngmtManager As UserMngmtManager
        Get
            Return Manager
        End Get
    End Property
#End Region

    ''' <summary>
    ''' This searches only the rows loaded into this instance.
    ''' </summary>
    Public Overloads Function ItemByPk(key As Guid) As UMLCProof
        ' An empty table returns Nothing at once. Otherwise the rows are scanned in order and the
        ' first one whose Key equals the argument by value is returned, or Nothing if none
        ' matches.
        Return If(Count <= 0, Nothing, Me.Where(Function(itm As UMLCProof) Object.Equals(itm.Key, key)).FirstOrDefault)
    End Function
End Class
