Option Strict On
Option Explicit On
Option Infer Off

Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.Data
Imports Ixtelix.Data


''' <summary>
''' Tabelle: tblUMWindowsToGroups. Table for rights per Windows for each group
''' </summary>
<DisplayName("Fenster zu Gruppenrechte"), Description("Tabelle: tblUMWindowsToGroups. Table for rights per Windows for each group"), GridEditableAttribute(True), EntityClassMetadata(TableName:="tblUMWindowsToGroups", DataTableName:="UMWindowsToGroups", ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=False)>
Public Class UMWindowsToGroups
    Inherits Table(Of UMWindowsToGroup, UserMngmtManager)

    ''' <summary>
    ''' Standard-Ctor mit Angabe des BasisManagers
    ''' </summary>
    ''' <param name="manager">Der Basis Manager, der für die Persistenz verantwortlich ist</param>
    Friend Sub New(manager As UserMngmtManager)
        MyBase.New(manager)
    End Sub

    ''' <summary>
    ''' Standard-Ctor wenn Daten aus der DB nicht übernommen werden sollen, da sie
    ''' z.B. von Elternobjekten bereitgestellt werden.
    ''' </summary>
    ''' <param name="manager">Der Basis Manager, der für die Persistenz verantwortlich ist</param>
    ''' <param name="noLoadData">If TRUE, no data will be loaded from database</param>
    Friend Sub New(manager As UserMngmtManager, noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub

    ''' <summary>
    ''' Konstruktor zum anlegen von Tabellen für eine Verwendung in ASP.Net MVC 
    ''' für das Model mit Sortierung auf dem Client
    ''' </summary>
    ''' <param name="manager">Der Manager für den Datenzugriff</param>
    ''' <param name="filterExpression">Ein Filterstring für den Zugriff auf den zugehörigen Manager (Where SQL-Statement)</param>
    ''' <param name="sort">Die Spaltennamen, die sortiert werden sollen, aufgetrennt mit Beistrich und mit angehängt ASC für aufsteigende Sortierung</param>
    Friend Sub New(manager As UserMngmtManager, filterExpression As String, sort As String)
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub

    ''' <summary>
    ''' Konstruktor zum anlegen von Tabellen für eine Verwendung in ASP.Net MVC 
    ''' für das Model. Die Sortierung wird nicht auf dem Client gemacht.
    ''' </summary>
    ''' <param name="manager">Der Manager für den Datenzugriff</param>
    ''' <param name="filterExpression">Ein Filterstring für den Zugriff auf den zugehörigen Manager (Where SQL-Statement)</param>
    Friend Sub New(manager As UserMngmtManager, filterExpression As String)
        MyBase.New(manager, Nothing, filterExpression, "")
    End Sub

    ''' <summary>
    ''' Konstruktor zum anlegen einer "Sicht" für die Tabelle als Kopie der Basis-Tabelle
    ''' </summary>
    ''' <param name="manager">Der Basis Manager, der für die Persistenz verantwortlich ist</param>
    ''' <param name="getList">Die Prozedur zum holen der Daten (List(Of T)) aus dem Basis-Manager</param>
    ''' <param name="sort">Die Spaltennamen, die sortiert werden sollen, aufgetrennt mit Beistrich und mit angehängt ASC für aufsteigende Sortierung 
    ''' (für Client Sicht normalerweise leer)</param>
    ''' <param name="sourceList">Die Tabelle, die als Quelle für Erstellung einer "Sicht" verwendet wird, wenn getList Nothing ist</param>
    Friend Sub New(manager As UserMngmtManager, getList As Func(Of IEnumerable(Of UMWindowsToGroup)), sort As String, sourceList As UMWindowsToGroups)
        MyBase.New(manager, getList, sort, sourceList)
    End Sub

    ''' <summary>
    ''' Konstruktor zum anlegen einer "Sicht" für die Tabelle als Kopie der Basis-Tabelle mit Sortierung
    ''' </summary>
    ''' <param name="manager">Der Basis Manager, der für die Persistenz verantwortlich ist</param>
    ''' <param name="getList">Die Prozedur zum holen der Daten (List(Of T)) aus dem Basis-Manager</param>
    ''' <param name="sourceList">Die Tabelle, die als Quelle für Erstellung einer "Sicht" verwendet wird, wenn getList Nothing ist</param>
    Friend Sub New(manager As UserMngmtManager, getList As Func(Of IEnumerable(Of UMWindowsToGroup)), sourceList As UMWindowsToGroups)
        MyBase.New(manager, getList, "", sourceList)
    End Sub


    Friend Sub New(manager As UserMngmtManager, uMGroup As UMGroup)
        ' The filter embeds Key.ToString(), the hyphenated 36-character form, quoted as
        ' ([GroupKey] = 'xxxxxxxx-xxxx-xxxx-xxxx-xxxxxxxxxxxx'). The key is captured here, so
        ' a later change to the group's Key does not change the filter. MyBase.New must run
        ' first, so the base constructor runs before the parent is registered and cannot see
        ' Group.
        MyBase.New(manager, Nothing, "([GroupKey] = '" & uMGroup.Key.ToString() & "')", "")
        ' Registers the parent under "Group", the name read back by the Group property and by
        ' InsertItemCore.
        Me.SetParentObj(Of UMGroup)("Group", uMGroup)
    End Sub

    Friend Sub New(manager As UserMngmtManager, uMWindow As UMWindow)
        ' Like the group constructor but filtered on WindowKey. Only the Window parent is
        ' registered, so Group and Tab stay Nothing for this table.
        MyBase.New(manager, Nothing, "([WindowKey] = '" & uMWindow.Key.ToString() & "')", "")
        Me.SetParentObj(Of UMWindow)("Window", uMWindow)
    End Sub

    Friend Sub New(manager As UserMngmtManager, uMTab As UMTab)
        ' Filtered on TabKey. Rows whose TabKey is null never satisfy an equality filter, so
        ' they are not loaded here.
        MyBase.New(manager, Nothing, "([TabKey] = '" & uMTab.Key.ToString() & "')", "")
        Me.SetParentObj(Of UMTab)("Tab", uMTab)
    End Sub

    ''' <summary>
    ''' Set only by the group constructor. It is Nothing for tables created by any other
    ''' constructor, and then InsertItemCore leaves GroupKey alone.
    ''' </summary>
    Friend ReadOnly Property Group As UMGroup
        Get
            Return Me.GetParentObj(Of UMGroup)("Group")
        End Get
    End Property

    ''' <summary>
    ''' Set only by the window constructor, otherwise Nothing.
    ''' </summary>
    Friend ReadOnly Property Window As UMWindow
        Get
            Return Me.GetParentObj(Of UMWindow)("Window")
        End Get
    End Property

    ''' <summary>
    ''' Set only by the tab constructor, otherwise Nothing.
    ''' </summary>
    Friend ReadOnly Property Tab As UMTab
        Get
            Return Me.GetParentObj(Of UMTab)("Tab")
        End Get
    End Property


    ''' <summary>
    ''' Der Basis Manager
    ''' </summary>
    ''' <value>The manager.</value>
    ''' <remarks>Wird für die Persistenz verwendet, auch bei allen ChildItems.</remarks>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine & _
              "Please use the ""Manager"" property from now on!"), Browsable(False), [ReadOnly](True)> _
    Public ReadOnly Property UserMngmtManager() As UserMngmtManager
        Get
            Return Me.Manager
        End Get
    End Property

    ''' <summary>
    ''' Primarykey is unique
    ''' </summary>
    ''' <param name="key">The value of the Primarykey</param>
    ''' <returns>Item if found or NOTHING</returns>
    Public Shadows Function ItemByPk(ByVal key As Guid) As UMWindowsToGroup
        ' An empty table returns Nothing before the query is built.
        If Me.Count <= 0 Then
            Return Nothing
        End If
        ' Shadows hides the base ItemByPk only for callers typed as UMWindowsToGroups. The
        ' scan is linear and returns the first row with an equal Guid, or Nothing.
        Return (From itm In Me Where Object.Equals(itm.Key, key)).FirstOrDefault()
    End Function

    ''' <summary>
    ''' Setzt beim Einfügen die Schlüssel der Elternobjekte
    ''' </summary>
    ''' <param name="index">Position, an der eingefügt wird</param>
    ''' <param name="item">Der einzufügende Satz</param>
    Protected Overrides Sub InsertItemCore(ByVal index As Integer, ByVal item As UMWindowsToGroup)
        ' A Nothing item skips the stamping and is passed to the base unchanged.
        If item IsNot Nothing Then
            ' A key is overwritten only when this table was created with that parent. A table
            ' from the group constructor sets GroupKey and leaves WindowKey and TabKey as the
            ' caller set them. The keys are stamped before the base insert, so the row carries
            ' its parent keys when it is added.
            If Me.Group IsNot Nothing Then
                item.GroupKey = Me.Group.Key
            End If
            If Me.Window IsNot Nothing Then
                item.WindowKey = Me.Window.Key
            End If
            If Me.Tab IsNot Nothing Then
                item.TabKey = Me.Tab.Key
            End If
        End If
        MyBase.InsertItemCore(index, item)
    End Sub

End Class

''' <summary>
''' Tabelle: tblUMWindowsToGroups. Table for rights per Windows for each group
''' </summary>
<DisplayName("Fenster zu Gruppenrechte"), Description("Tabelle: tblUMWindowsToGroups. Table for rights per Windows for each group"), GridEditableAttribute(True), EntityClassMetadata(TableName:="tblUMWindowsToGroups", DataTableName:="UMWindowsToGroups", ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=False)>
Public Class UMWindowsToGroup
    Inherits DataRowObject(Of UserMngmtManager)

    ''' <summary>
    ''' PK-Feld: Key
    ''' </summary>
    <DisplayName("Key"), Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>"), Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False), EntityMemberMetadata(fieldName:="Key", usage:=Usage.Hidden, noSearch:=True, noFilter:=True, isPrimaryKey:=True), Editable(True), Browsable(True)>
    Public Property [Key]() As Guid
        Get
            Return Me.GetRowValue(Of Guid)("Key")
        End Get
        Set(value As Guid)
            Me.SetRowValue(Of Guid)("Key", value)
        End Set
    End Property

    ''' <summary>
    ''' PFK-Feld: GroupKey
    ''' Die Referenz bezieht sich auf "Group". FieldName ist "Key"
    ''' </summary>
    <DisplayName("GroupKey"), Description("Feld: GroupKey. <caption=> <fielduse=edit> <prompt=Key zur Gruppe> <sort=2>"), Display(Prompt:="Key zur Gruppe", AutoGenerateField:=False, AutoGenerateFilter:=False), EntityMemberMetadata(fieldName:="GroupKey", usage:=Usage.Edit, noSearch:=True, noFilter:=True, isForeignKey:=True, pkTableName:="tblUMGroups", pkFieldName:="Key"), Editable(False), Browsable(False)>
    Public Property GroupKey() As Guid
        Get
            Return Me.GetRowValue(Of Guid)("GroupKey")
        End Get
        Set(ByVal value As Guid)
            ' The third argument names "Group", the same relation name under which the Group
            ' property caches the parent it looked up for this key.
            Me.SetRowValue(Of Guid)("GroupKey", value, "Group")
        End Set
    End Property

    ''' <summary>
    ''' Referenzierter Satz in der Eltern-Tabelle: UMGroup (Read only!)
    ''' <para>CodeRelation: Eine-Gruppe (UMGroups) 1 ist Eltern von Mehrere-Gruppenrechte (UMWindowsToGroups) n</para>
    ''' </summary>
    <DisplayName("GroupKey"), Description("Feld: GroupKey. <caption=> <fielduse=edit> <prompt=Key zur Gruppe> <sort=2>"), Display(Prompt:="Key zur Gruppe", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True), EntityMemberMetadata(fieldName:="GroupKey", usage:=Usage.Edit, noSearch:=True, isForeignKey:=True, pkTableName:="tblUMGroups", pkFieldName:="Key"), Editable(True), Browsable(True)>
    Public ReadOnly Property [Group]() As UMGroup
        Get
            ' The group is resolved lazily from Manager.UMGroups by GroupKey and cached under
            ' "Group". When no group has that key, Nothing is stored, so this check is true
            ' again and the lookup repeats on every read.
            If Me.GetRelObject(Of UMGroup)("Group") Is Nothing Then
                ' Without a manager there is nothing to search. Nothing is returned and
                ' nothing is cached, so a later read with a manager present can still resolve.
                If Me.Manager Is Nothing Then
                    Return Nothing
                End If
                Me.SetRelObject("Group", Me.Manager.UMGroups.FindItem("Key", Me.GroupKey))
            End If
            Return Me.GetRelObject(Of UMGroup)("Group")
        End Get
    End Property

    ''' <summary>
    ''' PFK-Feld: WindowKey
    ''' Die Referenz bezieht sich auf "Window". FieldName ist "Key"
    ''' </summary>
    <DisplayName("WindowKey"), Description("Feld: WindowKey. <caption=> <fielduse=edit> <prompt=Fenster Key> <sort=3>"), Display(Prompt:="Fenster Key", AutoGenerateField:=False, AutoGenerateFilter:=False), EntityMemberMetadata(fieldName:="WindowKey", usage:=Usage.Edit, noSearch:=True, noFilter:=True, isForeignKey:=True, pkTableName:="tblUMWindows", pkFieldName:="Key"), Editable(False), Browsable(False)>
    Public Property WindowKey() As Guid
        Get
            Return Me.GetRowValue(Of Guid)("WindowKey")
        End Get
        Set(ByVal value As Guid)
            ' The third argument names "Window", the relation cached by the Window property.
            Me.SetRowValue(Of Guid)("WindowKey", value, "Window")
        End Set
    End Property

    ''' <summary>
    ''' Referenzierter Satz in der Eltern-Tabelle: UMWindow (Read only!)
    ''' <para>CodeRelation: Ein-Window (UMWindows) 1 ist Eltern von Mehrere-Gruppenrechte (UMWindowsToGroups) n</para>
    ''' </summary>
    <DisplayName("WindowKey"), Description("Feld: WindowKey. <caption=> <fielduse=edit> <prompt=Fenster Key> <sort=3>"), Display(Prompt:="Fenster Key", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True), EntityMemberMetadata(fieldName:="WindowKey", usage:=Usage.Edit, noSearch:=True, isForeignKey:=True, pkTableName:="tblUMWindows", pkFieldName:="Key"), Editable(True), Browsable(True)>
    Public ReadOnly Property Window() As UMWindow
        Get
            ' Same lazy lookup as Group, against Manager.UMWindows by WindowKey and cached
            ' under "Window". A missing window is looked up again on every read.
            If Me.GetRelObject(Of UMWindow)("Window") Is Nothing Then
                If Me.Manager Is Nothing Then
                    Return Nothing
                End If
                Me.SetRelObject("Window", Me.Manager.UMWindows.FindItem("Key", Me.WindowKey))
            End If
            Return Me.GetRelObject(Of UMWindow)("Window")
        End Get
    End Property

    ''' <summary>
    ''' Nullable PFK-Feld: TabKey
    ''' Die Referenz bezieht sich auf "Tab". FieldName ist "Key"
    ''' </summary>
    <DisplayName("TabKey"), Description("Feld: TabKey. <caption=> <fielduse=edit> <prompt=Tab Key> <sort=4>"), Display(Prompt:="Tab Key", AutoGenerateField:=False, AutoGenerateFilter:=False), EntityMemberMetadata(fieldName:="TabKey", usage:=Usage.Edit, noSearch:=True, noFilter:=True, isForeignKey:=True, pkTableName:="tblUMTabs", pkFieldName:="Key"), Editable(False), Browsable(False)>
    Public Property TabKey() As Guid?
        Get
            ' Nullable, so a rights row need not reference a tab, and the getter returns
            ' Nothing for a null column.
            Return Me.GetRowValue(Of Guid?)("TabKey")
        End Get
        Set(ByVal value As Guid?)
            ' The third argument names "Tab", the relation cached by the Tab property.
            Me.SetRowValue(Of Guid?)("TabKey", value, "Tab")
        End Set
    End Property

    ''' <summary>
    ''' Referenzierter Satz in der Eltern-Tabelle: UMTab (Read only!)
    ''' <para>CodeRelation: Ein-Tab (UMTabs) 1 ist Eltern von Mehrere-Gruppenrechte (UMWindowsToGroups) n</para>
    ''' </summary>
    <DisplayName("TabKey"), Description("Feld: TabKey. <caption=> <fielduse=edit> <prompt=Tab Key> <sort=4>"), Display(Prompt:="Tab Key", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True), EntityMemberMetadata(fieldName:="TabKey", usage:=Usage.Edit, noSearch:=True, isForeignKey:=True, pkTableName:="tblUMTabs", pkFieldName:="Key"), Editable(True), Browsable(True)>
    Public ReadOnly Property Tab() As UMTab
        Get
            If Me.GetRelObject(Of UMTab)("Tab") Is Nothing Then
                If Me.Manager Is Nothing Then
                    Return Nothing
                End If
                ' TabKey is passed as Guid?, so when it is Nothing, FindItem receives Nothing.
                ' A Nothing result is retried on the next read, as for Group.
                Me.SetRelObject("Tab", Me.Manager.UMTabs.FindItem("Key", Me.TabKey))
            End If
            Return Me.GetRelObject(Of UMTab)("Tab")
        End Get
    End Property

    ''' <summary>
    ''' Nullable DB-Field: SysModuleNbr
    ''' </summary>
    <DisplayName("SysModuleNbr"), Description("Feld: SysModuleNbr. <caption=> <fielduse=edit> <prompt=Modulnummer> <sort=5>"), Display(Prompt:="Modulnummer", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True), EntityMemberMetadata(fieldName:="SysModuleNbr", usage:=Usage.Edit), Editable(True), Browsable(True)>
    Public Property SysModuleNbr() As Integer?
        Get
            ' There is no fallback, so a null column yields Nothing.
            Return Me.GetRowValue(Of Integer?)("SysModuleNbr")
        End Get
        Set(ByVal value As Integer?)
            Me.SetRowValue(Of Integer?)("SysModuleNbr", value)
        End Set
    End Property

    ''' <summary>
    ''' NOT Nullable DB-Field: Access, Default=0
    ''' </summary>
    <DisplayName("Access"), Description("Feld: Access. 0 = None, 1 = Normal, 2 = View only <sort=6>"), Display(Description:="0 = None, 1 = Normal, 2 = View only", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True), EntityMemberMetadata(fieldName:="Access", usage:=Usage.Edit), Editable(True), Browsable(True)>
    Public Property Access() As Integer
        Get
            ' Falls back to 0 for a null column. Per the field description, 0 = None, 1 =
            ' Normal and 2 = View only. No range check is made here or in Validating, so other
            ' integers pass through.
            Return Me.GetRowValue(Of Integer)("Access", 0)
        End Get

        Set(ByVal value As Integer)
            Me.SetRowValue(Of Integer)("Access", value)
        End Set

    End Property

    ''' <summary>
    ''' NOT Nullable DB-Field: DisableAddDelete, Default=0
    ''' </summary>
    <DisplayName("DisableAddDelete"), Description("Feld: DisableAddDelete. <sort=7>"), Display(Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True), EntityMemberMetadata(fieldName:="DisableAddDelete", usage:=Usage.Edit), Editable(True), Browsable(True)>
    Public Property DisableAddDelete() As Integer
        Get
            ' Stored as an Integer, not a Boolean, with 0 for a null column. No range is
            ' enforced here.
            Return Me.GetRowValue(Of Integer)("DisableAddDelete", 0)
        End Get

        Set(ByVal value As Integer)
            Me.SetRowValue(Of Integer)("DisableAddDelete", value)
        End Set

    End Property

    ''' <summary>
    ''' NOT Nullable DB-Field: DateEdited
    ''' </summary>
    <DisplayName("Aenderungsdatum"), Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=8>"), Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True), EntityMemberMetadata(fieldName:="DateEdited", usage:=Usage.View), Editable(False), Browsable(True)>
    Public Property DateEdited() As DateTime
        Get
            Return Me.GetRowValue(Of DateTime)("DateEdited", New Date(1900, 1, 1))
        End Get

        Set(ByVal value As DateTime)
            Me.SetRowValue(Of DateTime)("DateEdited", value)
        End Set

    End Property

    ''' <summary>
    ''' Nullable DB-Field: UserEdited, max. length=25
    ''' </summary>
    <DisplayName("Erfasser"), Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=9>"), Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=9, AutoGenerateField:=True, AutoGenerateFilter:=True), EntityMemberMetadata(fieldName:="UserEdited", usage:=Usage.View, maxLength:=25), Editable(False), Browsable(True)>
    Public Property UserEdited() As String
        Get
            Return Me.GetRowValue(Of String)("UserEdited", "")
        End Get
        Set(ByVal value As String)
            Me.SetRowValue(Of String)("UserEdited", value)
        End Set
    End Property

    ''' <summary>
    ''' Der Basis Manager
    ''' </summary>
    ''' <value>The manager.</value>
    ''' <remarks>Wird für die Persistenz verwendet, auch bei allen ChildItems.</remarks>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine & _
              "Please use the ""Manager"" property from now on!"), Browsable(False), [ReadOnly](True)> _
    Public ReadOnly Property UserMngmtManager() As UserMngmtManager
        Get
            Return Me.Manager
        End Get
    End Property


    ''' <summary>
    ''' Property für eine Himmelsrichtung: Ich selbst
    ''' </summary>
    ''' <value>Myself</value>
    <Browsable(True), [ReadOnly](True)>
    Public ReadOnly Property Myself() As UMWindowsToGroup
        Get
            Return Me
        End Get

    End Property

    ''' <summary>
    ''' Konstruktor
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' The creation time and the operating-system user of the running process are stamped
        ' when the object is created.
        Me.DateEdited = DateTime.Now
        Me.UserEdited = Environment.UserName
    End Sub


    ''' <summary>
    ''' Typische Darstellung eines DB-Satzes
    ''' </summary>
    ''' <returns>Aufbereitete Darstellung</returns>
    Public Overrides Function ToString() As String
        ' Shows the editing user, not the group, window or tab, so rights rows edited by the
        ' same user display the same text.
        Return Me.UserEdited
    End Function

    ''' <summary>
    ''' Validierung der Werte des Datenobjektes. Ev. von Childs.
    ''' </summary>
    ''' <returns>TRUE wenn alles ok ist, FALSE wenn ein Wert ungültig ist</returns>
    Protected Overrides Function Validating() As Boolean
        ' Always returns True, so no Access range or parent key presence is checked on
        ' validation.
        Return True
    End Function

    ''' <summary>
    ''' Löschen von zusammengesetzten Objekten oder andere Dinge, 
    ''' die als Datenbankoperationen gemacht werden müssen,
    ''' muss in dieser Methode gemacht werden
    ''' </summary>
    ''' <returns>TRUE wenn erfolgreich, andernfalls Exception oder FALSE eingeben</returns>
    Protected Overrides Function DeleteReferenceData() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Speichern von zusammengesetzten Objekten oder andere Dinge, 
    ''' die als Datenbankoperationen gemacht werden müssen,
    ''' muss in dieser Methode gemacht werden
    ''' </summary>
    ''' <returns>TRUE wenn erfolgreich, andernfalls Exception oder FALSE eingeben</returns>
    Protected Overrides Function SaveReferenceData() As Boolean

        Return True
    End Function

End Class
