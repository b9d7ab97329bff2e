' Holds the group-to-command access table: UMGroupsToCommands is the collection, and
' UMGroupsToCommand is one row with a command key, a group key, a module number and an Access
' flag. A collection built for one UMGroup or one UMCommand filters the table by that parent's key
' and stores the parent. It later writes that parent's key into every row inserted through it.
' Each row resolves its Command and Group on demand by looking up its foreign key in the manager's
' UMCommands or UMGroups table, and caches the object it finds. New rows record the current time
' and Windows user name when they are constructed.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix.Data
Imports System.Data

''' <summary>
''' Contains access rihts for a command and group
''' </summary>
'''
<DisplayName("Gruppen zu Befehlsrechten")>
<Description("Tabelle: tblUMGroupsToCommands. Table for access right per commnad to groups")>
<GridEditable(True)>
<Data.EntityClassMetadata(TableName:="tblUMGroupsToCommands",
                          DataTableName:="UMGroupsToCommands",
                          ConflictOption:=System.Data.ConflictOption.OverwriteChanges,
                          FilteringOnServer:=False)>
Public Class UMGroupsToCommands
    Inherits Table(Of UMGroupsToCommand, UserMngmtManager)

    ''' <summary>
    ''' Passes only the manager to the base table, so the base class's default loading and filtering
    ''' apply.
    ''' </summary>
    Friend Sub New(manager As UserMngmtManager)
        MyBase.New(manager)

    End Sub

    ''' <summary>
    ''' Forwards noLoadData unchanged to the base table, which decides whether the rows are read
    ''' right away.
    ''' </summary>
    Friend Sub New(manager As UserMngmtManager, noLoadData As Boolean)
        MyBase.New(manager, noLoadData)

    End Sub

    ''' <summary>
    ''' Uses named arguments so that sort and filterExpression reach the right base parameters
    ''' whatever order the base declares them in.
    ''' </summary>
    Friend Sub New(manager As UserMngmtManager,
                   filterExpression As String,
                   sort As String)
        MyBase.New(manager, sort:=sort, filterExpression:=filterExpression)
    End Sub

    ''' <summary>
    ''' Filters with the given expression and leaves the sort at the base default.
    ''' </summary>
    Friend Sub New(manager As UserMngmtManager,
                   filterExpression As String)
        MyBase.New(manager, filterExpression:=filterExpression)
    End Sub

    ''' <summary>
    ''' Builds the collection from the rows that the getList delegate yields, sorted by sort.
    ''' sourceList is handed to the base together with them.
    ''' </summary>
    Friend Sub New(manager As UserMngmtManager,
                   getList As Func(Of IEnumerable(Of UMGroupsToCommand)),
                   sort As String,
                   sourceList As UMGroupsToCommands)
        MyBase.New(manager, getList, sort, sourceList)
    End Sub

    ''' <summary>
    ''' Same as the delegate overload above, but leaves the sort at the base default.
    ''' </summary>
    Friend Sub New(manager As UserMngmtManager,
                   getList As Func(Of IEnumerable(Of UMGroupsToCommand)),
                   sourceList As UMGroupsToCommands)
        MyBase.New(manager, getList, sourceList:=sourceList)
    End Sub

    Friend Sub New(manager As UserMngmtManager, uMGroup As UMGroup)

        ' For a group key of 3f2504e0-4f89-11d3-9a0c-0305e82c3301 the filter becomes ([GroupKey] =
        ' '3f2504e0-4f89-11d3-9a0c-0305e82c3301'). The bracket and column name come from NameOf,
        ' and the quoted key comes from Guid.ToString. A Nothing uMGroup throws a
        ' NullReferenceException here, before any parent is stored.
        MyBase.New(manager, filterExpression:=$"([{NameOf(UMGroupsToCommand.GroupKey)}] = '{uMGroup.Key.ToString()}')")
        ' Stores the group under the same name that the Group property reads, so InsertItemCore
        ' can later copy its key into new rows.
        SetParentObj(Of UMGroup)(NameOf(Group), uMGroup)

    End Sub
    Friend Sub New(manager As UserMngmtManager, uMCommand As UMCommand)

        ' Same pattern as the group constructor, but filters on the CommandKey column with the
        ' command's Guid.
        MyBase.New(manager, filterExpression:=$"([{NameOf(UMGroupsToCommand.CommandKey)}] = '{uMCommand.Key.ToString()}')")
        ' Stores the command under the name that the Command property reads. Rows inserted into
        ' this collection therefore get this command's key.
        SetParentObj(Of UMCommand)(NameOf(Command), uMCommand)

    End Sub


    Friend ReadOnly Property Group As UMGroup
        Get
            ' In this class only the UMGroup constructor stores this parent. InsertItemCore tests
            ' it for Nothing before using it.
            Return GetParentObj(Of UMGroup)(NameOf(Group))
        End Get
    End Property

    Friend ReadOnly Property Command As UMCommand
        Get
            ' In this class only the UMCommand constructor stores this parent, and InsertItemCore
            ' tests it for Nothing.
            Return GetParentObj(Of UMCommand)(NameOf(Command))
        End Get
    End Property

    ''' <summary>
    ''' Find a Item by its primary keys in the tblUMGroupsToCommands
    ''' </summary>
    ''' <returns>Item found or nothing</returns>
    ''' 
    Public Function ItemByPk(key As Guid) As UMGroupsToCommand

        ' An empty table returns Nothing without scanning. Otherwise the rows are searched one by
        ' one, and the shared Object.Equals compares the two boxed Guids by value. If keys were
        ' duplicated, the first match in enumeration order would be returned.
        Return If(Count > 0,
            [Where](Function(itm) Equals(itm.Key, key)).FirstOrDefault,
            Nothing)

    End Function


    ''' <summary>
    ''' Adds the parent link before the row enters the collection. A row added to a group's
    ''' collection gets that group's key even if the caller set another one.
    ''' </summary>
    Protected Overrides Sub InsertItemCore(index As Integer, item As UMGroupsToCommand)

        ' A Nothing item is still passed on to the base insertion, just without keys being
        ' assigned.
        If item IsNot Nothing Then
            If Group IsNot Nothing Then
                ' Overwrites GroupKey, which goes through the row's setter and therefore also
                ' names the Group relation in its SetRowValue call.
                item.GroupKey = Group.Key
            End If
            If Command IsNot Nothing Then
                item.CommandKey = Command.Key
            End If
        End If

        ' The base call comes last so that the row already carries its parent keys when it is
        ' inserted.
        MyBase.InsertItemCore(index, item)

    End Sub

    ''' <summary>
    ''' Kept as an alias that returns the same object as Manager.
    ''' </summary>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine & "Please use the ""Manager"" property from now on!")>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property UserMngmtManager As UserMngmtManager
        Get
            Return Manager
        End Get
    End Property

End Class

''' <summary>
''' Contains access rights for command with group
''' </summary>
'''
<DisplayName("Gruppen zu Befehlsrechten")>
<Description("Tabelle: tblUMGroupsToCommands. Table for access right per commnad to groups")>
<GridEditable(True)>
<Data.EntityClassMetadata(TableName:="tblUMGroupsToCommands",
                          DataTableName:="UMGroupsToCommands",
                          ConflictOption:=System.Data.ConflictOption.OverwriteChanges,
                          FilteringOnServer:=False)>
Public Class UMGroupsToCommand
    Inherits DataRowObject(Of UserMngmtManager)


    ''' <summary>
    ''' Feld: Key. <caption=Key> <fielduse=hidden> <prompt=Gruppen zu Befehlen key> <sort=1>
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    '''
    <DisplayName("Key")>
    <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=Gruppen zu Befehlen key> <sort=1>")>
    <Display(Name:="Key", ShortName:="Key", Prompt:="Gruppen zu Befehlen key", Order:=1, AutoGenerateFilter:=False, AutoGenerateField:=False)>
    <EntityMemberMetadata(FieldName:="Key",
                            Usage:=Usage.Hidden,
                        NoSearch:=True,
                        NoFilter:=True,
                      IsPrimaryKey:=True)>
    <Editable(True)>
    <Browsable(True)>
    Public Property Key As System.Guid
        Get
            ' Primary key of the link row. ItemByPk compares against this value.
            Return GetRowValue(Of System.Guid)("Key")
        End Get
        Set(ByVal p_Val As System.Guid)
            SetRowValue(Of System.Guid)("Key", p_Val)
        End Set
    End Property

    ''' <summary>
    ''' Feld: CommandKey. Key of the command
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    '''
    <DisplayName("CommandKey")>
    <Description("Feld: CommandKey. <caption=> <fielduse=edit> <prompt=Key Command> <sort=2>")>
    <Display(Prompt:="Key Command", AutoGenerateFilter:=False, AutoGenerateField:=False)>
    <EntityMemberMetadata(FieldName:="CommandKey",
                            Usage:=Usage.Edit,
                        NoSearch:=True,
                        NoFilter:=True,
                       IsForeignKey:=True,
                          PkTableName:="tblUMCommands",
                          PkFieldName:="Key")>
    <Editable(False)>
    <Browsable(False)>
    Public Property CommandKey As System.Guid
        Get
            Return GetRowValue(Of System.Guid)("CommandKey")
        End Get
        Set(ByVal p_Val As System.Guid)
            ' Passes NameOf(Command) as the third argument, so the key change names the relation
            ' that the Command property caches under that name.
            SetRowValue(Of System.Guid)("CommandKey", p_Val, NameOf(Command))
        End Set
    End Property

    ''' <summary>
    ''' Feld: CommandKey. The related command
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    '''
    <DisplayName("CommandKey")>
    <Description("Feld: CommandKey. <caption=> <fielduse=edit> <prompt=Key Command> <sort=2>")>
    <Display(Prompt:="Key Command", Order:=2, AutoGenerateFilter:=True, AutoGenerateField:=True)>
    <EntityMemberMetadata(FieldName:="CommandKey",
                            Usage:=Usage.Edit,
                        NoSearch:=True,
                       IsForeignKey:=True,
                          PkTableName:="tblUMCommands",
                          PkFieldName:="Key")>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property Command As UMCommand
        Get
            ' Lazy lookup: the related command is read only on first access and is cached
            ' afterwards.
            If GetRelObject(Of UMCommand)(NameOf(Command)) Is Nothing Then
                If Manager Is Nothing Then
                    ' Without a manager there is no table to search. Nothing is returned and
                    ' nothing is cached, so a later access tries again.
                    Return Nothing
                Else
                    ' Searches the manager's UMCommands for the row whose Key field equals
                    ' CommandKey. If FindItem finds nothing, the cache stays empty and the next
                    ' read repeats the search.
                    SetRelObject(NameOf(Command), Manager.UMCommands.FindItem(NameOf(UMCommand.Key), CommandKey))
                End If
            End If
            Return GetRelObject(Of UMCommand)(NameOf(Command))
        End Get
    End Property

    ''' <summary>
    ''' Feld: GroupKey. Key of the Group
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    '''
    <DisplayName("GroupKey")>
    <Description("Feld: GroupKey. <caption=> <fielduse=edit> <prompt=Key Group> <sort=3>")>
    <Display(Prompt:="Key Group", AutoGenerateFilter:=False, AutoGenerateField:=False)>
    <EntityMemberMetadata(FieldName:="GroupKey",
                            Usage:=Usage.Edit,
                        NoSearch:=True,
                        NoFilter:=True,
                       IsForeignKey:=True,
                          PkTableName:="tblUMGroups",
                          PkFieldName:="Key")>
    <Editable(False)>
    <Browsable(False)>
    Public Property GroupKey As System.Guid
        Get
            Return GetRowValue(Of System.Guid)("GroupKey")
        End Get
        Set(ByVal p_Val As System.Guid)
            ' Passes NameOf(Group) as the third argument, mirroring the CommandKey setter, so the
            ' change names the cached Group relation.
            SetRowValue(Of System.Guid)("GroupKey", p_Val, NameOf(Group))
        End Set
    End Property

    ''' <summary>
    ''' Feld: GroupKey. The related Group
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    '''
    <DisplayName("GroupKey")>
    <Description("Feld: GroupKey. <caption=> <fielduse=edit> <prompt=Key Group> <sort=3>")>
    <Display(Prompt:="Key Group", Order:=3, AutoGenerateFilter:=True, AutoGenerateField:=True)>
    <EntityMemberMetadata(FieldName:="GroupKey",
                            Usage:=Usage.Edit,
                        NoSearch:=True,
                       IsForeignKey:=True,
                          PkTableName:="tblUMGroups",
                          PkFieldName:="Key")>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property Group As UMGroup
        Get
            ' Resolves the group the same way Command resolves the command: check the cache, then
            ' search the manager's table.
            If GetRelObject(Of UMGroup)(NameOf(Group)) Is Nothing Then
                If Manager Is Nothing Then
                    ' Returns Nothing and caches nothing when no manager is attached.
                    Return Nothing
                Else
                    ' Looks up GroupKey in the Key field of UMGroups and caches the result. A
                    ' failed lookup is retried on the next read.
                    SetRelObject(NameOf(Group), Manager.UMGroups.FindItem(NameOf(UMGroup.Key), GroupKey))
                End If
            End If
            Return GetRelObject(Of UMGroup)(NameOf(Group))
        End Get
    End Property

    ''' <summary>
    ''' Feld: SysModuleNbr. <caption=> <fielduse=edit> <prompt=Modulnummer> <sort=4>
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    '''
    <DisplayName("SysModuleNbr")>
    <Description("Feld: SysModuleNbr. <caption=> <fielduse=edit> <prompt=Modulnummer> <sort=4>")>
    <Display(Prompt:="Modulnummer", Order:=4, AutoGenerateFilter:=True, AutoGenerateField:=True)>
    <EntityMemberMetadata(FieldName:="SysModuleNbr",
                            Usage:=Usage.Edit)>
    <Editable(True)>
    <Browsable(True)>
    Public Property SysModuleNbr As System.Nullable(Of Integer)
        Get
            ' Nullable, so a row can leave the module number unset.
            Return GetRowValue(Of System.Nullable(Of Integer))("SysModuleNbr")
        End Get
        Set(ByVal p_Val As System.Nullable(Of Integer))
            SetRowValue(Of System.Nullable(Of Integer))("SysModuleNbr", p_Val)
        End Set
    End Property

    ''' <summary>
    ''' Feld: Access. <caption=Access> <fielduse=edit> <prompt=1 = Access> <sort=5>
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    '''
    <DisplayName("Access")>
    <Description("Feld: Access. <caption=Access> <fielduse=edit> <prompt=1 = Access> <sort=5>")>
    <Display(Name:="Access", ShortName:="Access", Prompt:="1 = Access", Order:=5, AutoGenerateFilter:=True, AutoGenerateField:=True)>
    <EntityMemberMetadata(FieldName:="Access",
                            Usage:=Usage.Edit)>
    <Editable(True)>
    <Browsable(True)>
    Public Property Access As Boolean
        Get
            ' False is passed to GetRowValue as the fallback value, so a row without a stored
            ' value reads as having no access.
            Return GetRowValue(Of Boolean)("Access", False)
        End Get
        Set(ByVal p_Val As Boolean)
            SetRowValue(Of Boolean)("Access", p_Val)
        End Set
    End Property

    ''' <summary>
    ''' Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=6>
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    '''
    <DisplayName("Aenderungsdatum")>
    <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=6>")>
    <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=6, AutoGenerateFilter:=True, AutoGenerateField:=True)>
    <EntityMemberMetadata(FieldName:="DateEdited",
                            Usage:=Usage.View)>
    <Editable(False)>
    <Browsable(True)>
    Public Property DateEdited As System.DateTime
        Get
            ' #1/1/1900# is the fallback date that GetRowValue receives for this field.
            Return GetRowValue(Of System.DateTime)("DateEdited", #1/1/1900#)
        End Get
        Set(ByVal p_Val As System.DateTime)
            SetRowValue(Of System.DateTime)("DateEdited", p_Val)
        End Set
    End Property

    ''' <summary>
    ''' Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=7>
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    '''
    <DisplayName("Erfasser")>
    <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=7>")>
    <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=7, AutoGenerateFilter:=True, AutoGenerateField:=True)>
    <EntityMemberMetadata(FieldName:="UserEdited",
                            Usage:=Usage.View,
                        MaxLength:=25)>
    <Editable(False)>
    <Browsable(True)>
    Public Property UserEdited As String
        Get
            ' An empty string is the fallback passed to GetRowValue, which keeps ToString from
            ' returning Nothing through this getter.
            Return GetRowValue(Of String)("UserEdited", "")
        End Get
        Set(ByVal p_Val As String)
            SetRowValue(Of String)("UserEdited", p_Val)
        End Set
    End Property

    ''' <summary>
    ''' Alias of Manager for existing callers.
    ''' </summary>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine & "Please use the ""Manager"" property from now on!")>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property UserMngmtManager As UserMngmtManager
        Get
            Return Manager
        End Get
    End Property

    ''' <summary>
    ''' Give back itself to enable Binding in Window
    ''' </summary>
    ''' <returns></returns>
    '''
    <Browsable(True)>
    <[ReadOnly](True)>
    Public ReadOnly Property Myself As UMGroupsToCommand
        Get
            ' Returns the row itself so a binding can target the row as a whole.
            Return Me
        End Get
    End Property

    Public Sub New()

        ' Every row created through this constructor starts with the current local time, including
        ' rows that are later filled from data.
        DateEdited = DateTime.Now
        ' Records the Windows account running the process as the editor.
        UserEdited = Environment.UserName

    End Sub

    Public Overrides Function ToString() As String

        ' Returns the editing user's name rather than a key, so a row shows as its editor when
        ' displayed as text.
        Return UserEdited

    End Function


    '
    ' The following methods may be overrided to extend the default validation
    ' and persisting mechanisms. 
    '

    Protected Overrides Function Validating() As Boolean

        ' Accepts every row. Stricter rules belong in this override.
        Return True

    End Function

    Protected Overrides Function DeleteReferenceData() As Boolean

        ' Allows every delete without checking dependent data.
        Return True

    End Function

    Protected Overrides Function SaveReferenceData() As Boolean

        ' Reports success without saving any related data.
        Return True

    End Function


End Class
