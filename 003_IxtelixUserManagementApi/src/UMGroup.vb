' Defines the row object for a user group and, in the same file, the UMUsers collection of user
' rows. A group exposes three child collections, created from the manager and this group on first
' access. Typed properties read and write the underlying columns, most with a fallback value.
' Validation requires a name and requires a license code for license groups. It also rejects a
' license code already used by another license group in the shared manager's group list.
Imports System.ComponentModel
Imports Ixtelix.Data
Imports System.ComponentModel.DataAnnotations

''' <summary>
''' Partial Class for Tabel UMGroups
''' </summary>
<DisplayName("Logingroups")>
<Description("Tabelle: tblUMGroups. Table for defining groups of user for access rights")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblUMGroups", DataTableName:="UMGroups", ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=False)>
Public Class UMGroup
    Inherits DataRowObject(Of UserMngmtManager)

    <DisplayName("Benutzerlogins")>
    <Browsable(False)>
    Public ReadOnly Property UMUsers As UMUsers
        Get
            ' The collection is created on first read and stored under the "UMUsers" key, so later
            ' reads return that same object. Its constructor filters users by this group's Key.
            If GetRelObject(Of UMUsers)("UMUsers") Is Nothing Then SetRelObject("UMUsers", New UMUsers(Manager, Me))
            Return GetRelObject(Of UMUsers)("UMUsers")
        End Get
    End Property
    <DisplayName("Gruppen zu Befehlsrechten")>
    <Browsable(False)>
    Public ReadOnly Property UMGroupsToCommands As UMGroupsToCommands
        Get
            ' Same lazy pattern for command rights, built from the manager and this group and
            ' cached under its own key.
            If GetRelObject(Of UMGroupsToCommands)("UMGroupsToCommands") Is Nothing Then SetRelObject("UMGroupsToCommands", New UMGroupsToCommands(Manager, Me))
            Return GetRelObject(Of UMGroupsToCommands)("UMGroupsToCommands")
        End Get
    End Property
    <DisplayName("Fenster zu Gruppenrechte")>
    <Browsable(False)>
    Public ReadOnly Property UMWindowsToGroups As UMWindowsToGroups
        Get
            ' Same lazy pattern for window rights.
            If GetRelObject(Of UMWindowsToGroups)("UMWindowsToGroups") Is Nothing Then SetRelObject("UMWindowsToGroups", New UMWindowsToGroups(Manager, Me))
            Return GetRelObject(Of UMWindowsToGroups)("UMWindowsToGroups")
        End Get
    End Property

    ''' Key
    <DisplayName("Key")>
    <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
    <Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False), EditableAttribute(True), Browsable(True)>
    <EntityMemberMetadata(FieldName:="Key", usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
    Public Property Key As Guid
        Get
            ' Primary key column; it is read without a fallback value, unlike most columns below.
            Return GetRowValue(Of Guid)("Key")
        End Get
        Set(value As Guid)
            SetRowValue(Of Guid)("Key", value)
        End Set
    End Property

    ''' Groupname
    ''' Name of the Group
    <DisplayName("Gruppenname")>
    <Description("Feld: Groupname. Name of the Group <caption=Gruppenname> <fielduse=edit> <prompt=Name der Gruppe> <sort=2>")>
    <Display(Name:="Gruppenname", Description:="Name of the Group", ShortName:="Gruppenname", Prompt:="Name der Gruppe", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True), EditableAttribute(True), Browsable(True)>
    <EntityMemberMetadata(FieldName:="Groupname", usage:=Usage.Edit, MaxLength:=25)>
    Public Property Groupname As String
        Get
            ' Passes "" as the fallback value. This is why ToString and Validating usually see an
            ' empty string rather than Nothing.
            Return GetRowValue(Of String)("Groupname", "")
        End Get
        Set(value As String)
            SetRowValue(Of String)("Groupname", value)
        End Set
    End Property

    ''' GroupRemarks
    ''' Renakrks the Group
    <DisplayName("Bemerkungen")>
    <Description("Feld: GroupRemarks. Renakrks the Group <caption=Bemerkungen> <fielduse=edit> <prompt=Bemerkungen zur Gruppe> <nosearch> <nofilter> <sort=3>")>
    <Display(Name:="Bemerkungen", Description:="Renakrks the Group", ShortName:="Bemerkungen", Prompt:="Bemerkungen zur Gruppe", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=False), EditableAttribute(True), Browsable(True)>
    <EntityMemberMetadata(FieldName:="GroupRemarks", usage:=Usage.Edit, MaxLength:=2000, NoFilter:=True, NoSearch:=True)>
    Public Property GroupRemarks As String
        Get
            ' Unlike Groupname, no fallback value is passed here.
            Return GetRowValue(Of String)("GroupRemarks")
        End Get
        Set(value As String)
            SetRowValue(Of String)("GroupRemarks", value)
        End Set
    End Property

    ''' IsGroupDefault
    ''' Die Standardgruppe andgeben
    <DisplayName("GruppenStandard")>
    <Description("Feld: IsGroupDefault. Die Standardgruppe andgeben <caption=GruppenStandard> <fielduse=edit> <prompt=Geben sie die standardgruppe> <sort=4>")>
    <Display(Name:="GruppenStandard", Description:="Die Standardgruppe andgeben", ShortName:="GruppenStandard", Prompt:="Geben sie die standardgruppe", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True), EditableAttribute(True), Browsable(True)>
    <EntityMemberMetadata(FieldName:="IsGroupDefault", usage:=Usage.Edit)>
    Public Property IsGroupDefault As Boolean?
        Get
            ' Nullable, yet read with False as the fallback value.
            Return GetRowValue(Of Boolean?)("IsGroupDefault", False)
        End Get
        Set(value As Boolean?)
            SetRowValue(Of Boolean?)("IsGroupDefault", value)
        End Set
    End Property

    ''' IsLicenseGroup
    ''' Angeben, ob es sich um eine Lizenzgruppe handelt
    <DisplayName("Lizenz aktiv")>
    <Description("Feld: IsLicenseGroup. Angeben, ob es sich um eine Lizenzgruppe handelt <caption=Lizenz aktiv> <fielduse=hidden> <prompt=Die Lizenz ist aktiv> <sort=5>")>
    <Display(Name:="Lizenz aktiv", Description:="Angeben, ob es sich um eine Lizenzgruppe handelt", ShortName:="Lizenz aktiv", Prompt:="Die Lizenz ist aktiv", Order:=5, AutoGenerateField:=False, AutoGenerateFilter:=False), EditableAttribute(True), Browsable(True)>
    <EntityMemberMetadata(FieldName:="IsLicenseGroup", usage:=Usage.Hidden, NoFilter:=True, NoSearch:=True)>
    Public Property IsLicenseGroup As Boolean
        Get
            Return GetRowValue(Of Boolean)("IsLicenseGroup", False)
        End Get
        Set(value As Boolean)
            SetRowValue(Of Boolean)("IsLicenseGroup", value)
        End Set
    End Property

    ''' LicenseAppCode
    ''' Geben Sie die Art der Lizenz an
    <DisplayName("Lizenz-App-Code")>
    <Description("Feld: LicenseAppCode. Geben Sie die Art der Lizenz an <caption=Lizenz-App-Code> <fielduse=hidden> <prompt=Der Code der Lizenzanwendung> <sort=6>")>
    <Display(Name:="Lizenz-App-Code", Description:="Geben Sie die Art der Lizenz an", ShortName:="Lizenz-App-Code", Prompt:="Der Code der Lizenzanwendung", Order:=6, AutoGenerateField:=False, AutoGenerateFilter:=False), EditableAttribute(True), Browsable(True)>
    <EntityMemberMetadata(FieldName:="LicenseAppCode", usage:=Usage.Hidden, NoFilter:=True, NoSearch:=True)>
    Public Property LicenseAppCode As Integer?
        Get
            ' Nullable; Nothing means no license code, which Validating rejects for license
            ' groups.
            Return GetRowValue(Of Integer?)("LicenseAppCode")
        End Get
        Set(value As Integer?)
            SetRowValue(Of Integer?)("LicenseAppCode", value)
        End Set
    End Property

    ''' DateEdited
    ''' Aenderungsdatum
    <DisplayName("Aenderungsdatum")>
    <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=7>")>
    <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True), EditableAttribute(False), Browsable(True)>
    <EntityMemberMetadata(FieldName:="DateEdited", usage:=Usage.View)>
    Public Property DateEdited As Date
        Get
            ' Falls back to 1 January 1900; the constructor normally sets the current time
            ' instead.
            Return GetRowValue(Of Date)("DateEdited", New DateTime(1900, 1, 1))
        End Get
        Set(value As Date)
            SetRowValue(Of Date)("DateEdited", value)
        End Set
    End Property

    ''' UserEdited
    ''' Erfasser
    <DisplayName("Erfasser")>
    <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=8>")>
    <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True), EditableAttribute(False), Browsable(True)>
    <EntityMemberMetadata(FieldName:="UserEdited", usage:=Usage.View, MaxLength:=25)>
    Public Property UserEdited As String
        Get
            Return GetRowValue(Of String)("UserEdited", "")
        End Get
        Set(value As String)
            SetRowValue(Of String)("UserEdited", value)
        End Set
    End Property

    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine & _
              "Please use the ""Manager"" property from now on!")>
    <Browsable(False), [ReadOnly](True)>
    Public ReadOnly Property UserMngmtManager As UserMngmtManager
        Get
            ' Alias of Manager; the Obsolete attribute only points callers to that property.
            Return Me.Manager
        End Get
    End Property

    <Browsable(True), [ReadOnly](True)>
    Public ReadOnly Property Myself As UMGroup
        Get
            ' Exposes the row itself as a browsable, read-only property.
            Return Me
        End Get
    End Property

    Public Sub New()
        ' A new group starts as neither the default group nor a license group, with no license
        ' code.
        IsGroupDefault = False
        IsLicenseGroup = False
        LicenseAppCode = Nothing
        ' Stamps the local time and the Windows user name of the running process as the last edit.
        DateEdited = DateTime.Now
        UserEdited = Environment.UserName
    End Sub

    Public Overrides Function ToString() As String
        ' Returns "" rather than Nothing for an unnamed group, because of the Groupname fallback.
        Return Groupname
    End Function

    Protected Overrides Function Validating() As Boolean
        Dim ret As Boolean = True
        ' An empty name gets the column error "null" on Groupname. Because Or does not
        ' short-circuit, both comparisons always run.
        If Groupname = "" Or Groupname Is Nothing Then
            SetColumnError("null", "Groupname")
            ret = False
        End If

        If IsLicenseGroup Then
            ' A license group must carry a license code.
            If Not LicenseAppCode.HasValue Then
                SetColumnError("Der Code der Lizenzanwendung kann nicht null sein", "LicenseAppCode")
                ret = False
            End If
        End If

        ' The code must be unique among license groups in UserMngmtManager.Instance.UMGroups,
        ' excluding this row by Equals. Example: group A is a license group with code 5. Saving
        ' group B with code 5 then fails, even if B itself is not a license group, because only
        ' the other group's flag is checked.
        If LicenseAppCode.HasValue AndAlso UserMngmtManager.Instance.UMGroups.FirstOrDefault(Function(grp) _
                                                                    Not Equals(grp, Me) AndAlso grp.IsLicenseGroup AndAlso grp.LicenseAppCode.HasValue AndAlso (grp.LicenseAppCode = Me.LicenseAppCode)) IsNot Nothing Then
            SetColumnError("Es wurde bereits eine Lizenz mit demselben Lizenz-App-Code erstellt.", "LicenseAppCode")
            ret = False
        End If

        ' Every check runs even after an earlier one fails, so all failing columns get their
        ' errors in one pass.
        Return ret
    End Function

    Protected Overrides Function DeleteReferenceData() As Boolean
        ' A group saves and deletes no dependent data itself and always reports success.
        Return True
    End Function

    Protected Overrides Function SaveReferenceData() As Boolean
        Return True
    End Function

    Protected Overrides Sub OnPropertyChanged(propertyName As String)
        Select Case propertyName
            ' When IsLicenseGroup is switched off and a code is set, the code is cleared. In every
            ' other case, a default group loses its default flag. Example: a default group with no
            ' code, switched on as a license group, gets IsGroupDefault False. A license group
            ' with code 3, switched off, keeps its default flag and loses the code.
            Case "IsLicenseGroup"
                If Not IsLicenseGroup And LicenseAppCode IsNot Nothing Then
                    LicenseAppCode = Nothing
                ElseIf IsGroupDefault Then
                    IsGroupDefault = False
                End If
        End Select

        ' The base notification runs after the dependent fields have been adjusted.
        MyBase.OnPropertyChanged(propertyName)

    End Sub

End Class

''' <summary>
''' Collection of UMUser rows for tblUMUsers. It is either unfiltered or filtered to one group and
''' linked to it.
''' </summary>
<DisplayName("Benutzerlogins")>
<Description("Tabelle: tblUMUsers. Tabel for Users which have access to the system Access rights ar either definbed for the user or by groups")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblUMUsers", DataTableName:="UMUsers", ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=False)>
Public Class UMUsers
    Inherits Table(Of UMUser, Ixtelix.UserManagement.Api.UserMngmtManager)

    Friend Sub New(manager As Ixtelix.UserManagement.Api.UserMngmtManager)
        MyBase.New(manager)
    End Sub

    Friend Sub New(manager As Ixtelix.UserManagement.Api.UserMngmtManager, noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub

    Friend Sub New(manager As Ixtelix.UserManagement.Api.UserMngmtManager, filterExpression As String, sort As String)
        ' Nothing as dbArgs selects the base overload that takes database arguments, filter and
        ' sort.
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub
    Friend Sub New(manager As Ixtelix.UserManagement.Api.UserMngmtManager, filterExpression As String)
        ' Same as above with an empty sort.
        MyBase.New(manager, Nothing, filterExpression, "")
    End Sub
    Friend Sub New(manager As Ixtelix.UserManagement.Api.UserMngmtManager, getList As Func(Of IEnumerable(Of UMUser)), sort As String, sourceList As UMUsers)
        MyBase.New(manager, getList, sort, sourceList)
    End Sub
    Friend Sub New(manager As Ixtelix.UserManagement.Api.UserMngmtManager, getList As Func(Of IEnumerable(Of UMUser)), sourceList As UMUsers)
        ' Factory-built list with an empty sort.
        MyBase.New(manager, getList, "", sourceList)
    End Sub
    Friend Sub New(manager As Ixtelix.UserManagement.Api.UserMngmtManager, uMGroup As UMGroup)
        ' The filter compares GroupKey with the group's Key as text, in the form ([GroupKey] =
        ' 'key'). The group is then stored as the parent for Group and InsertItemCore.
        MyBase.New(manager, Nothing, "([GroupKey] = '" + uMGroup.Key.ToString + "')", "")
        SetParentObj("Group", uMGroup)
    End Sub
    Friend ReadOnly Property Group As UMGroup
        Get
            ' Only the group constructor sets this parent, so collections built any other way have
            ' no group here.
            Return GetParentObj(Of UMGroup)("Group")
        End Get
    End Property

    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine & _
              "Please use the ""Manager"" property from now on!")>
    <Browsable(False), [ReadOnly](True)>
    Public ReadOnly Property UserMngmtManager As UserMngmtManager
        Get
            Return Me.Manager
        End Get
    End Property

    Public Function ItemByPk(key As Guid) As UMUser
        ' An empty collection or no match returns Nothing. Otherwise it returns the first user
        ' whose Key equals the argument, found by a linear scan.
        Return If(Me.Count <= 0, Nothing, Me.Where(Function(itm) Equals(itm.Key, key)).FirstOrDefault)
    End Function

    Public Function ItemByUk(login As String) As UMUser
        ' Login is compared with String equality, which is exact and case-sensitive, so "Admin"
        ' does not match "admin".
        Return If(Me.Count <= 0, Nothing, Me.Where(Function(itm) Equals(itm.Login, login)).FirstOrDefault)
    End Function

    Protected Overrides Sub InsertItemCore(index As Integer, item As UMUser)
        ' A user added to a group's collection gets that group's Key before insertion, so it
        ' matches the collection's GroupKey filter. A Nothing item is passed on unchanged.
        If (item IsNot Nothing) AndAlso (Group IsNot Nothing) Then item.GroupKey = Group.Key
        MyBase.InsertItemCore(index, item)
    End Sub

End Class
