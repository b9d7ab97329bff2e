' Maps rows of tblUMTabs onto UMTab objects and collects them in the UMTabs table class, both
' built on the Ixtelix.Data row and table base types. Attributes declare the column names, usage,
' lengths and keys. Each UMTab reads and writes its columns through GetRowValue and SetRowValue.
' It resolves related objects lazily through the shared UserMngmtManager and caches them with
' SetRelObject: its UMWindow by WindowName, and a UMWindowsToGroups list. A UMTabs created for a
' UMWindow filters on that window's name and remembers the window as parent, so inserted tabs get
' that name stamped before the base insert. Lookups by key, or by window and tab name, scan the
' loaded items in memory.
Imports System.ComponentModel
Imports Ixtelix.Data
Imports Ixtelix.Data.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema
Imports Ixtelix.Core

#Region "Item-Class"

<DisplayName("Tabs-Details")>
<Description("Tabelle: tblUMTabs. Table for store all the tab names")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblUMTabs", DataTableName:="UMTabs", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=False)>
Public Class UMTab
    Inherits DataRowObject(Of UserMngmtManager)

#Region "Fields"

    ''' <summary>
    ''' Backing store for IsTabFound; it lives only on the object and is not read from or written to
    ''' the row.
    ''' </summary>
    Private _IsTabFound As Boolean
#End Region

#Region "Relations"

    <DisplayName("Fenster zu Gruppenrechte"), Browsable(False)>
    Public ReadOnly Property UMWindowsToGroups As Ixtelix.UserManagement.Api.UMWindowsToGroups
        Get
            ' Built on first read for this manager and tab and cached under "UMWindowsToGroups";
            ' later reads return that same instance.
            If GetRelObject(Of UMWindowsToGroups)("UMWindowsToGroups") Is Nothing Then
                SetRelObject("UMWindowsToGroups", New UMWindowsToGroups(Manager, Me))
            End If
            Return GetRelObject(Of UMWindowsToGroups)("UMWindowsToGroups")
        End Get
    End Property

#End Region

#Region "Properties"

    <DisplayName("Key")>
    <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
    <Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
    <Editable(True)>
    <Browsable(True)>
    Public Property Key As Guid
        Get
            Return GetRowValue(Of Guid)("Key")
        End Get
        Set(ByVal value As Guid)
            SetRowValue(Of Guid)("Key", value)
        End Set
    End Property

    ''' <summary>
    ''' The raw foreign-key string is hidden (Browsable False, AutoGenerateField False); the same
    ''' column is shown through WindowNameObj below, which carries Order 2 and resolves to the
    ''' UMWindow record.
    ''' </summary>
    <DisplayName("Window Name")>
    <Description("Feld: WindowName. <caption=Window Name> <fielduse=edit> <prompt=Window Name> <sort=2>")>
    <Display(Name:="Window Name", ShortName:="Window Name", Prompt:="Window Name", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="WindowName", Usage:=Usage.Edit, MaxLength:=250, NoSearch:=True, NoFilter:=True, IsUnique:=True, IsForeignKey:=True, PkTableName:="tblUMWindows", PkFieldName:="WindowName")>
    <Editable(False)>
    <Browsable(False)>
    Public Property WindowName As String
        Get
            ' Passes "" as the fallback, so a tab without a window name yields an empty string;
            ' TabDisplayName below passes none.
            Return GetRowValue(Of String)("WindowName", "")
        End Get
        Set(ByVal value As String)
            ' Naming WindowNameObj ties this column change to the related-object property whose
            ' cached window is looked up from WindowName.
            SetRowValue(Of String)("WindowName", value, "WindowNameObj")
        End Set
    End Property

    <DisplayName("Window Name")>
    <Description("Feld: WindowName. <caption=Window Name> <fielduse=edit> <prompt=Window Name> <sort=2>")>
    <Display(Name:="Window Name", ShortName:="Window Name", Prompt:="Window Name", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="WindowName", Usage:=Usage.Edit, MaxLength:=250, NoSearch:=True, IsUnique:=True, IsForeignKey:=True, PkTableName:="tblUMWindows", PkFieldName:="WindowName")>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property WindowNameObj As UMWindow
        Get
            ' The window is looked up once and cached under "WindowNameObj". If no UMWindow has
            ' this WindowName, Nothing is stored, so every read searches Manager.UMWindows again
            ' until one matches.
            If GetRelObject(Of UMWindow)("WindowNameObj") Is Nothing Then
                ' A tab without a manager cannot reach the window list; Nothing is returned and
                ' nothing is cached.
                If Manager Is Nothing Then Return Nothing
                SetRelObject("WindowNameObj", Manager.UMWindows.FindItem("WindowName", WindowName))
            End If
            Return GetRelObject(Of UMWindow)("WindowNameObj")
        End Get
    End Property

    <DisplayName("Tab Name")>
    <Description("Feld: TabName. <caption=Tab Name> <fielduse=edit> <prompt=Tab Name> <sort=3>")>
    <Display(Name:="Tab Name", ShortName:="Tab Name", Prompt:="Tab Name", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="TabName", Usage:=Usage.Edit, MaxLength:=150, IsUnique:=True)>
    <Editable(True)>
    <Browsable(True)>
    Public Property TabName As String
        Get
            Return GetRowValue(Of String)("TabName", "")
        End Get
        Set(ByVal value As String)
            SetRowValue(Of String)("TabName", value)
        End Set
    End Property

    <DisplayName("Tab Display Name")>
    <Description("Feld: TabDisplayName. <caption=Tab Display Name> <fielduse=edit> <prompt=Tab Display Name> <sort=4>")>
    <Display(Name:="Tab Display Name", ShortName:="Tab Display Name", Prompt:="Tab Display Name", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="TabDisplayName", Usage:=Usage.Edit, MaxLength:=150)>
    <Editable(True)>
    <Browsable(True)>
    Public Property TabDisplayName As String
        Get
            Return GetRowValue(Of String)("TabDisplayName")
        End Get
        Set(ByVal value As String)
            SetRowValue(Of String)("TabDisplayName", value)
        End Set
    End Property

    <DisplayName("Aenderungsdatum")>
    <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=5>")>
    <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)>
    <Editable(False)>
    <Browsable(True)>
    Public Property DateEdited As DateTime
        Get
            ' When the column has no value, the getter returns the fixed fallback date built here.
            Return GetRowValue(Of DateTime)("DateEdited", New DateTime(1900, 1, 1, 0, 0, 0))
        End Get
        Set(ByVal value As DateTime)
            SetRowValue(Of DateTime)("DateEdited", value)
        End Set
    End Property

    <DisplayName("Erfasser")>
    <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=6>")>
    <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
    <Editable(False)>
    <Browsable(True)>
    Public Property UserEdited As String
        Get
            Return GetRowValue(Of String)("UserEdited", "")
        End Get
        Set(ByVal value As String)
            SetRowValue(Of String)("UserEdited", value)
        End Set
    End Property

#End Region

#Region "Manager"

#Disable Warning BC40000 ' Typ oder Element ist veraltet: Bitte verwenden Sie ab sofort das Property "Manager"! Please use the "Manager" property from now on!
    ''' <summary>
    ''' Alias of Manager, marked obsolete; the BC40000 warning is switched off only around this
    ''' declaration.
    ''' </summary>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
              "Please use the ""Manager"" property from now on!")>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property UserMngmtManager As UserMngmtManager
        Get
            Return Manager
        End Get
    End Property
#Enable Warning BC40000 ' Typ oder Element ist veraltet: Bitte verwenden Sie ab sofort das Property "Manager"! Please use the "Manager" property from now on!

#End Region

#Region "Myself"

    ''' <summary>
    ''' Exposes the item itself as a bindable property, so a grid column or binding path can reach
    ''' the whole tab object.
    ''' </summary>
    <Browsable(True)>
    <[ReadOnly](True)>
    Public ReadOnly Property Myself As UMTab
        Get
            Return Me
        End Get
    End Property

#End Region

#Region "Constructor"

    ''' <summary>
    ''' A new tab starts with IsTabFound false, DateEdited at the current local time and UserEdited
    ''' set to the user name of the running process.
    ''' </summary>
    Public Sub New()
        IsTabFound = False
        DateEdited = Now
        UserEdited = Environment.UserName
    End Sub

#End Region

#Region " String for Runtime (Item-Tab)"


    ''' <summary>
    ''' Plain in-memory flag over _IsTabFound; within this class only the constructor sets it.
    ''' </summary>
    Public Property IsTabFound As Boolean
        Get
            Return _IsTabFound
        End Get
        Set(value As Boolean)
            _IsTabFound = value
        End Set
    End Property

    Public Overrides Function ToString() As String

        ' Shows the tab by TabName, which is an empty string when the column is unset.
        Return TabName

    End Function

#End Region

#Region " Validating "

    ''' <summary>
    ''' Every tab passes, because this override makes no field checks.
    ''' </summary>
    Protected Overrides Function Validating() As Boolean

        Return True

    End Function

#End Region

#Region "Delete"

    ''' <summary>
    ''' Reports success on delete without touching any other data.
    ''' </summary>
    Protected Overrides Function DeleteReferenceData() As Boolean

        Return True

    End Function

#End Region

#Region "Save"

    ''' <summary>
    ''' Reports success on save without writing any other data.
    ''' </summary>
    Protected Overrides Function SaveReferenceData() As Boolean

        Return True

    End Function

#End Region

End Class

#End Region

#Region "Tabellen-Klasse"

<DisplayName("Tabs-Details")>
<Description("Tabelle: tblUMTabs. Table for store all the tab names")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblUMTabs", DataTableName:="UMTabs", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=False)>
Public Class UMTabs
    Inherits Table(Of UMTab, UserMngmtManager)

#Region "Constructor"

    Friend Sub New(manager As UserMngmtManager)
        MyBase.New(manager)
    End Sub

    Friend Sub New(manager As UserMngmtManager, noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub


    ''' <summary>
    ''' Create a subset of data with a filter-expression, e.g. [Nettopreis] Is Null
    ''' </summary>
    ''' <param name="manager"></param>
    ''' <param name="filterExpression">Filter-Expression, e.g. [Nettopreis] Is Null</param>
    Friend Sub New(manager As UserMngmtManager, filterExpression As String, sort As String)
        ' Passes Nothing for the item source and forwards the filter and sort unchanged.
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub

    ''' <summary>
    ''' Create a subset of data with a filter-expression, e.g. [Nettopreis] Is Null
    ''' </summary>
    ''' <param name="manager"></param>
    ''' <param name="filterExpression">Filter-Expression, e.g. [Nettopreis] Is Null</param>
    Friend Sub New(manager As UserMngmtManager, filterExpression As String)
        ' Same as above, with an empty sort string.
        MyBase.New(manager, Nothing, filterExpression, "")
    End Sub

    ''' <summary>
    ''' Create a subset of Data
    ''' </summary>
    ''' <param name="manager"></param>
    ''' <param name="sourceList"></param>
    ''' <param name="getList"></param>
    Friend Sub New(manager As UserMngmtManager, getList As Func(Of IEnumerable(Of UMTab)), sort As String, sourceList As UMTabs)
        ' Forwards getList, sort and sourceList; no filter expression is used in this form.
        MyBase.New(manager, getList, sort, sourceList)
    End Sub

    ''' <summary>
    ''' Create a subset of Data
    ''' </summary>
    ''' <param name="manager"></param>
    ''' <param name="sourceList"></param>
    ''' <param name="getList"></param>
    Friend Sub New(manager As UserMngmtManager, getList As Func(Of IEnumerable(Of UMTab)), sourceList As UMTabs)
        ' Same as above, with an empty sort string.
        MyBase.New(manager, getList, "", sourceList)
    End Sub

    Friend Sub New(manager As UserMngmtManager, uMWindow As UMWindow)
        ' Restricts the table to one window: for a window named Orders the filter becomes
        ' ([WindowName] = 'Orders').
        MyBase.New(manager, Nothing, String.Format("([WindowName] = '{0}')", uMWindow.WindowName), "")
        ' Storing the window as parent is what WindowNameObj and InsertItemCore read later.
        SetParentObj("WindowNameObj", uMWindow)
    End Sub

#End Region

#Region "Parent-Objects"

    Friend ReadOnly Property WindowNameObj As Ixtelix.UserManagement.Api.UMWindow
        Get
            ' Only the UMWindow constructor stores this parent; the other constructors set none.
            Return GetParentObj(Of UMWindow)("WindowNameObj")
        End Get
    End Property

#End Region

#Region "Manager"

#Disable Warning BC40000 ' Typ oder Element ist veraltet: Bitte verwenden Sie ab sofort das Property "Manager"! Please use the "Manager" property from now on!
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
              "Please use the ""Manager"" property from now on!")>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property UserMngmtManager As UserMngmtManager
        Get
            Return Manager
        End Get
    End Property
#Enable Warning BC40000 ' Typ oder Element ist veraltet: Bitte verwenden Sie ab sofort das Property "Manager"! Please use the "Manager" property from now on!

#End Region

#Region "Find Item by Key"

    ''' <summary>
    ''' Linear scan of the loaded items; an empty table returns Nothing at once, and a key with no
    ''' match also yields Nothing.
    ''' </summary>
    Public Function ItemByPk(key As Guid) As UMTab
        If Me.Count <= 0 Then Return Nothing
        ' Object.Equals compares the two Guids by value after boxing.
        Return Me.Where(Function(itm) Object.Equals(itm.Key, key)).FirstOrDefault
    End Function

#End Region

#Region "Find Item by index"

    ''' <summary>
    ''' Finds a tab by window name and tab name together, both columns marked unique in the
    ''' metadata. Both comparisons are ordinal and case-sensitive, so Main with General does not
    ''' match main with General.
    ''' </summary>
    Public Function ItemByUk(windowName As String, tabName As String) As UMTab
        If Me.Count <= 0 Then Return Nothing
        ' And evaluates both comparisons for every item; neither side has side effects, so the
        ' result is the same as with AndAlso.
        Return Me.Where(Function(itm) Object.Equals(itm.WindowName, windowName) And Object.Equals(itm.TabName, tabName)).FirstOrDefault

    End Function

#End Region

#Region "Insert"

    Protected Overrides Sub InsertItemCore(index As Integer, item As UMTab)

        ' In a window-bound table the item's WindowName is overwritten with the parent window's
        ' name before the base insert, so a tab added here always belongs to that window. In other
        ' tables items go in unchanged, and a Nothing item is passed on to the base as it is.
        If item IsNot Nothing Then
            If WindowNameObj IsNot Nothing Then
                item.WindowName = WindowNameObj.WindowName
            End If
        End If

        MyBase.InsertItemCore(index, item)

    End Sub

#End Region

End Class

#End Region
