Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix.Data
Imports System.Data

''' <summary>
''' Command to check the access rights to a window and feature
''' </summary>
''' 
<DisplayName("Befehlsliste")>
<Description("Tabelle: tblUMCommands. Table that contain all the commands of the application")>
<GridEditable(True)>
<Data.EntityClassMetadata(TableName:="tblUMCommands",
                          DataTableName:="UMCommands",
                          ConflictOption:=System.Data.ConflictOption.OverwriteChanges,
                          FilteringOnServer:=False)>
Public Class UMCommand
    Inherits DataRowObject(Of UserMngmtManager)

    ''' <summary>
    ''' Get the accessible commands for a crain group key as a table
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' 
    <DisplayName("Gruppen zu Befehlsrechten")>
    <Browsable(False)>
    Public ReadOnly Property UMGroupsToCommands As UMGroupsToCommands
        Get
            ' The child list is created only when the relation slot is empty. Its filter is
            ' built from this command's Key at that moment, and the filter text is not rebuilt
            ' if Key changes later.
            If GetRelObject(Of UMGroupsToCommands)("UMGroupsToCommands") Is Nothing Then
                SetRelObject("UMGroupsToCommands", New UMGroupsToCommands(Manager, Me))
            End If
            ' Reads the slot again instead of returning the new instance, so callers get
            ' whatever object is stored under "UMGroupsToCommands".
            Return GetRelObject(Of UMGroupsToCommands)("UMGroupsToCommands")
        End Get
    End Property

    ''' <summary>
    ''' Feld: Key. Primary Key
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' 
    <DisplayName("Key")>
    <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
    <Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateFilter:=False, AutoGenerateField:=False)>
    <EntityMemberMetadata(FieldName:="Key",
                            Usage:=Usage.Hidden,
                        NoSearch:=True,
                        NoFilter:=True,
                      IsPrimaryKey:=True)>
    <Editable(True)>
    <Browsable(True)>
    Public Property Key As System.Guid
        Get
            ' UMGroupsToCommand.CommandKey refers to this value, and the child list filter
            ' embeds it when first built.
            Return GetRowValue(Of System.Guid)("Key")
        End Get
        Set(ByVal p_Val As System.Guid)
            SetRowValue(Of System.Guid)("Key", p_Val)
        End Set
    End Property

    ''' <summary>
    ''' Feld: cmdName. Name of the command
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' 
    <DisplayName("Befehlsname")>
    <Description("Feld: cmdName. Name of the command <caption=Befehlsname> <fielduse=edit> <prompt=Name des Befehls> <sort=2>")>
    <Display(Name:="Befehlsname", Description:="Name of the command", ShortName:="Befehlsname", Prompt:="Name des Befehls", Order:=2, AutoGenerateFilter:=True, AutoGenerateField:=True)>
    <EntityMemberMetadata(FieldName:="cmdName",
                            Usage:=Usage.Edit,
                        MaxLength:=150)>
    <Editable(True)>
    <Browsable(True)>
    Public Property cmdName As String
        Get
            ' Passes "" as the fallback. GroupName, WindowTitle, cmdDisplayName, WindowName
            ' and TabName pass none.
            Return GetRowValue(Of String)("cmdName", "")
        End Get
        Set(ByVal p_Val As String)
            SetRowValue(Of String)("cmdName", p_Val)
        End Set
    End Property

    ''' <summary>
    ''' Feld: GroupName. Name of the Group
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' 
    <DisplayName("Gruppenname")>
    <Description("Feld: GroupName. Name der Gruppe <caption=Gruppenname> <fielduse=edit> <prompt=Bemerkungen zur Gruppe> <nosearch> <nofilter> <sort=3>")>
    <Display(Name:="Gruppenname", Description:="Name der Gruppe", ShortName:="Gruppenname", Prompt:="Bemerkungen zur Gruppe", Order:=3, AutoGenerateFilter:=False, AutoGenerateField:=True)>
    <EntityMemberMetadata(FieldName:="GroupName",
                            Usage:=Usage.Edit,
                        MaxLength:=150,
                         NoSearch:=True,
                         NoFilter:=True)>
    <Editable(True)>
    <Browsable(True)>
    Public Property GroupName As String
        Get
            ' No fallback is passed, unlike cmdName and ViewModelName.
            Return GetRowValue(Of String)("GroupName")
        End Get
        Set(ByVal p_Val As String)
            SetRowValue(Of String)("GroupName", p_Val)
        End Set
    End Property

    ''' <summary>
    ''' Feld: WindowTitle. Window Title
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' 
    <DisplayName("Fenstertitle")>
    <Description("Feld: WindowTitle. Fenster Title <caption=Fenstertitle> <fielduse=edit> <prompt=Der Title des Fensters> <sort=4>")>
    <Display(Name:="Fenstertitle", Description:="Fenster Title", ShortName:="Fenstertitle", Prompt:="Der Title des Fensters", Order:=4, AutoGenerateFilter:=True, AutoGenerateField:=True)>
    <EntityMemberMetadata(FieldName:="WindowTitle",
                            Usage:=Usage.Edit,
                        MaxLength:=250)>
    <Editable(True)>
    <Browsable(True)>
    Public Property WindowTitle As String
        Get
            Return GetRowValue(Of String)("WindowTitle")
        End Get
        Set(ByVal p_Val As String)
            SetRowValue(Of String)("WindowTitle", p_Val)
        End Set
    End Property

    ''' <summary>
    ''' Feld: DisplayName. Display Name
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' 
    <DisplayName("Anzeigename")>
    <Description("Feld: DisplayName. Anzeigenname <caption=Anzeigename> <fielduse=edit> <prompt=Anzeigename> <sort=5>")>
    <Display(Name:="Anzeigename", Description:="Anzeigenname", ShortName:="Anzeigename", Prompt:="Anzeigename", Order:=5, AutoGenerateFilter:=True, AutoGenerateField:=True)>
    <EntityMemberMetadata(FieldName:="DisplayName",
                            Usage:=Usage.Edit,
                        MaxLength:=200)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DisplayName As String
        Get
            ' The fallback here is "0", not "". CustomDisplayName treats "0" the same as an
            ' empty name, so changing this fallback means changing the checks there too.
            Return GetRowValue(Of String)("DisplayName", "0")
        End Get
        Set(ByVal p_Val As String)
            SetRowValue(Of String)("DisplayName", p_Val)
        End Set
    End Property

    ''' <summary>
    ''' Feld: cmdDisplayName. Command Display Name
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' 
    <DisplayName("Befehl Anzeigename")>
    <Description("Feld: cmdDisplayName. Befehl Name Anzeigen <caption=Befehl Anzeigename> <fielduse=hidden> <prompt=Befehl Anzeigename> <sort=6>")>
    <Display(Name:="Befehl Anzeigename", Description:="Befehl Name Anzeigen", ShortName:="Befehl Anzeigename", Prompt:="Befehl Anzeigename", Order:=6, AutoGenerateFilter:=False, AutoGenerateField:=False)>
    <EntityMemberMetadata(FieldName:="cmdDisplayName",
                            Usage:=Usage.Hidden,
                        MaxLength:=200,
                         NoSearch:=True,
                         NoFilter:=True)>
    <Editable(True)>
    <Browsable(True)>
    Public Property cmdDisplayName As String
        Get
            Return GetRowValue(Of String)("cmdDisplayName")
        End Get
        Set(ByVal p_Val As String)
            SetRowValue(Of String)("cmdDisplayName", p_Val)
        End Set
    End Property

    ''' <summary>
    ''' Feld: ViewModelName. Name of the ViewModel
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' 
    <DisplayName("ViewModelName")>
    <Description("Feld: ViewModelName. ViewModel Name <caption=ViewModelName> <fielduse=edit> <prompt=Name des ViewModel> <sort=7>")>
    <Display(Name:="ViewModelName", Description:="ViewModel Name", ShortName:="ViewModelName", Prompt:="Name des ViewModel", Order:=7, AutoGenerateFilter:=True, AutoGenerateField:=True)>
    <EntityMemberMetadata(FieldName:="ViewModelName",
                            Usage:=Usage.Edit,
                        MaxLength:=200)>
    <Editable(True)>
    <Browsable(True)>
    Public Property ViewModelName As String
        Get
            Return GetRowValue(Of String)("ViewModelName", "")
        End Get
        Set(ByVal p_Val As String)
            SetRowValue(Of String)("ViewModelName", p_Val)
        End Set
    End Property

    ''' <summary>
    ''' Feld: WindowName. Window Name
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' 
    <DisplayName("Fenster-Name")>
    <Description("Feld: WindowName. Fenster Name <caption=Fenster-Name> <fielduse=edit> <prompt=Name des Fensters> <sort=8>")>
    <Display(Name:="Fenster-Name", Description:="Fenster Name", ShortName:="Fenster-Name", Prompt:="Name des Fensters", Order:=8, AutoGenerateFilter:=True, AutoGenerateField:=True)>
    <EntityMemberMetadata(FieldName:="WindowName",
                            Usage:=Usage.Edit,
                        MaxLength:=250)>
    <Editable(True)>
    <Browsable(True)>
    Public Property WindowName As String
        Get
            Return GetRowValue(Of String)("WindowName")
        End Get
        Set(ByVal p_Val As String)
            SetRowValue(Of String)("WindowName", p_Val)
        End Set
    End Property

    ''' <summary>
    ''' Feld: TabName. Tab Name
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' 
    <DisplayName("Tab Name")>
    <Description("Feld: TabName. Tab Name <caption=Tab Name> <fielduse=edit> <prompt=Tab Name> <sort=9>")>
    <Display(Name:="Tab Name", Description:="Tab Name", ShortName:="Tab Name", Prompt:="Tab Name", Order:=9, AutoGenerateFilter:=True, AutoGenerateField:=True)>
    <EntityMemberMetadata(FieldName:="TabName",
                            Usage:=Usage.Edit,
                        MaxLength:=150)>
    <Editable(True)>
    <Browsable(True)>
    Public Property TabName As String
        Get
            Return GetRowValue(Of String)("TabName")
        End Get
        Set(ByVal p_Val As String)
            SetRowValue(Of String)("TabName", p_Val)
        End Set
    End Property

    ''' <summary>
    ''' Feld: SortOrderMenu. Menü Sortierung
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' 
    <DisplayName("Menü Sortierung")>
    <Description("Feld: SortOrderMenu. Menü Sortierung <caption=Menü Sortierung> <fielduse=edit> <prompt=Menü Sortierung> <sort=10>")>
    <Display(Name:="Menü Sortierung", Description:="Menü Sortierung", ShortName:="Menü Sortierung", Prompt:="Menü Sortierung", Order:=10, AutoGenerateFilter:=True, AutoGenerateField:=True)>
    <EntityMemberMetadata(FieldName:="SortOrderMenu",
                            Usage:=Usage.Edit)>
    <Editable(True)>
    <Browsable(True)>
    Public Property SortOrderMenu As System.Nullable(Of Integer)
        Get
            ' Nullable, so a record without a menu position stays Nothing instead of becoming
            ' 0.
            Return GetRowValue(Of System.Nullable(Of Integer))("SortOrderMenu")
        End Get
        Set(ByVal p_Val As System.Nullable(Of Integer))
            SetRowValue(Of System.Nullable(Of Integer))("SortOrderMenu", p_Val)
        End Set
    End Property

    ''' <summary>
    ''' Feld: DateEdited. Date edited
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' 
    <DisplayName("Aenderungsdatum")>
    <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=11>")>
    <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=11, AutoGenerateFilter:=True, AutoGenerateField:=True)>
    <EntityMemberMetadata(FieldName:="DateEdited",
                            Usage:=Usage.View)>
    <Editable(False)>
    <Browsable(True)>
    Public Property DateEdited As System.DateTime
        Get
            ' 1 Jan 1900 is the fallback passed for this date.
            Return GetRowValue(Of System.DateTime)("DateEdited", #1/1/1900#)
        End Get
        Set(ByVal p_Val As System.DateTime)
            SetRowValue(Of System.DateTime)("DateEdited", p_Val)
        End Set
    End Property

    ''' <summary>
    ''' Feld: UserEdited. User edited
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' 
    <DisplayName("Erfasser")>
    <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=12>")>
    <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=12, AutoGenerateFilter:=True, AutoGenerateField:=True)>
    <EntityMemberMetadata(FieldName:="UserEdited",
                            Usage:=Usage.View,
                        MaxLength:=25)>
    <Editable(False)>
    <Browsable(True)>
    Public Property UserEdited As String
        Get
            Return GetRowValue(Of String)("UserEdited", "")
        End Get
        Set(ByVal p_Val As String)
            SetRowValue(Of String)("UserEdited", p_Val)
        End Set
    End Property

    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine & "Please use the ""Manager"" property from now on!")>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property UserMngmtManager As UserMngmtManager
        Get
            ' Same object as Manager, kept only as an obsolete alias.
            Return Manager
        End Get
    End Property

    ''' <summary>
    ''' Give back itself to enable Binding in Window if UMCommand is null
    ''' </summary>
    ''' <returns></returns>
    '''
    <Browsable(True)>
    <[ReadOnly](True)>
    Public ReadOnly Property Myself As UMCommand
        Get
            ' Returns the instance itself, so a binding can target the whole object through a
            ' property path.
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Get or set the acces flag for command and group
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    '''
    Public Property CmdAccess As Boolean

    ''' <summary>
    ''' Get or set the flag IsCommandFound for command
    ''' </summary>
    ''' <returns></returns>
    Public Property IsCommandFound As Boolean

    ''' <summary>
    ''' Initializes a new instance of the <see cref="UMCommand" /> class.
    ''' Date and user for the edit record are used to do traceable
    ''' </summary>
    '''
    Public Sub New()

        ' CmdAccess and IsCommandFound are plain properties, not row fields. They start False
        ' and are never read from or written to the row.
        IsCommandFound = False
        ' DateTime.Now is local time, not UTC, and is stamped on every construction.
        DateEdited = DateTime.Now
        ' Environment.UserName is the account running the process. The UserEdited column
        ' allows 25 characters.
        UserEdited = Environment.UserName

    End Sub
    ''' <summary>
    ''' Concate cmdDisplayName and DisplayName to show in grid
    ''' </summary>
    ''' <returns> cmdDisplayName (DisplayName) or cmdDisplayName or DisplayName  </returns>
    '''
    Public ReadOnly Property CustomDisplayName As String
        Get

            Dim strlocal As String

            ' Example: cmdDisplayName "Save" and DisplayName "Orders" give "Save (Orders)".
            ' DisplayName "0" or "" gives "Save", and an empty cmdDisplayName gives "Orders".
            ' VB's "=" treats a Nothing string as "", so a null cmdDisplayName counts as empty
            ' here.
            If Not cmdDisplayName = "" AndAlso Not DisplayName = "0" AndAlso Not DisplayName = "" Then
                strlocal = $"{cmdDisplayName} ({DisplayName})"
            ElseIf Not DisplayName = "0" AndAlso Not DisplayName = "" Then
                strlocal = DisplayName
            ElseIf Not cmdDisplayName = "" Then
                strlocal = cmdDisplayName
            Else : strlocal = Nothing
            End If

            Return strlocal

        End Get
    End Property

    ''' <summary>
    ''' To show the display name in the grid under control parameters
    ''' </summary>
    ''' <returns></returns>
    '''
    Public Overrides Function ToString() As String

        ' Text displays of the object show cmdName, not CustomDisplayName.
        Return cmdName

    End Function

    '
    ' The following methods may be overrided to extend the default validation
    ' and persisting mechanisms. 
    '

    ''' <summary>
    ''' Mandatory checks or rules are filled for a record in the <see cref="UMCommand" /> table
    ''' </summary>
    ''' <returns>True or false</returns>
    '''
    Protected Overrides Function Validating() As Boolean

        ' Always True; no field rule is checked here.
        Return True

    End Function

    ''' <summary>
    ''' Checks before deleting the record. By default returns True
    ''' </summary>
    ''' <returns>True or false</returns>
    Protected Overrides Function DeleteReferenceData() As Boolean

        ' Always True; rows in UMGroupsToCommands that refer to this command's Key are not
        ' checked here.
        Return True

    End Function

    ''' <summary>
    ''' By default returns True
    ''' </summary>
    ''' <returns>True or false</returns>
    Protected Overrides Function SaveReferenceData() As Boolean

        ' Always True; related rows are not saved from here.
        Return True

    End Function

End Class
