' Maps rows of tblUMWindowsToModules onto UMWindowsToModule items, collected by the
' UMWindowsToModules table class. Each row links a window, held as its Guid Key in WindowKey, to a
' module number in SysModuleNbr. Items read and write columns through the row accessors and
' resolve their UMWindow lazily through Manager.UMWindows by key, caching the result. A table
' created for a UMWindow filters on that window's key and remembers it as parent. InsertItemCore
' then writes that key into each inserted item before the base insert. Only a lookup by primary
' key is offered; it scans the loaded items.
Imports System.ComponentModel
Imports Ixtelix.Data
Imports Ixtelix.Data.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

#Region "Item-Class"

<DisplayName("Fenster zu Modulen Rechte")>
<Description("Tabelle: tblUMWindowsToModules. Table for rights per Windows against available modules")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblUMWindowsToModules", DataTableName:="UMWindowsToModules", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=False)>
Public Class UMWindowsToModule
    Inherits DataRowObject(Of UserMngmtManager)

#Region "Properties"

    <DisplayName("Key")>
    <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
    <Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
    <Editable(True)>
    <Browsable(True)>
    Public Property Key As Guid
        Get
            ' Primary key of the row per the metadata, hidden from generated grid fields and
            ' filters.
            Return GetRowValue(Of Guid)("Key")
        End Get
        Set(ByVal value As Guid)
            SetRowValue(Of Guid)("Key", value)
        End Set
    End Property

    <DisplayName("SysModuleNbr")>
    <Description("Feld: SysModuleNbr. <caption=> <fielduse=edit> <prompt=Modulnummer> <sort=2>")>
    <Display(Prompt:="Modulnummer", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="SysModuleNbr", Usage:=Usage.Edit)>
    <Editable(True)>
    <Browsable(True)>
    Public Property SysModuleNbr As Integer
        Get
            ' An unset module number reads as 0.
            Return GetRowValue(Of Integer)("SysModuleNbr", 0)
        End Get
        Set(ByVal value As Integer)
            SetRowValue(Of Integer)("SysModuleNbr", value)
        End Set
    End Property

    ''' <summary>
    ''' The raw key is hidden (Browsable False, AutoGenerateField False); the same column is shown
    ''' through Window below, which carries Order 3.
    ''' </summary>
    <DisplayName("WindowKey")>
    <Description("Feld: WindowKey. <caption=> <fielduse=edit> <prompt=Fenster key> <sort=3>")>
    <Display(Prompt:="Fenster key", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="WindowKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblUMWindows", PkFieldName:="Key")>
    <Editable(False)>
    <Browsable(False)>
    Public Property WindowKey As Guid
        Get
            Return GetRowValue(Of Guid)("WindowKey")
        End Get
        Set(ByVal value As Guid)
            ' Naming "Window" ties this key change to the related-object property whose cached
            ' window is looked up from WindowKey.
            SetRowValue(Of Guid)("WindowKey", value, "Window")
        End Set
    End Property

    <DisplayName("WindowKey")>
    <Description("Feld: WindowKey. <caption=> <fielduse=edit> <prompt=Fenster key> <sort=3>")>
    <Display(Prompt:="Fenster key", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="WindowKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblUMWindows", PkFieldName:="Key")>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property Window As UMWindow
        Get
            ' The window is found by matching its Key column against WindowKey and cached under
            ' "Window". When no window matches, Nothing is stored and the search runs again on the
            ' next read.
            If GetRelObject(Of UMWindow)("Window") Is Nothing Then
                ' Without a manager there is no window list to search, so Nothing is returned and
                ' nothing is cached.
                If Manager Is Nothing Then Return Nothing
                SetRelObject("Window", Manager.UMWindows.FindItem("Key", WindowKey))
            End If
            Return GetRelObject(Of UMWindow)("Window")
        End Get
    End Property

    <DisplayName("Aenderungsdatum")>
    <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=4>")>
    <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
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
    <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=5>")>
    <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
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
    ''' Exposes the item itself as a bindable property, so a binding path can reach the whole row
    ''' object.
    ''' </summary>
    <Browsable(True)>
    <[ReadOnly](True)>
    Public ReadOnly Property Myself As UMWindowsToModule
        Get
            Return Me
        End Get
    End Property

#End Region

#Region "Constructor"

    ''' <summary>
    ''' A new row starts with DateEdited at the current local time and UserEdited set to the user
    ''' name of the running process.
    ''' </summary>
    Public Sub New()
        DateEdited = Now
        UserEdited = Environment.UserName
    End Sub

#End Region

#Region " String for Runtime (Item-Tab)"

    Public Overrides Function ToString() As String

        ' Shows the row by the name of its editor, not by window or module, so rows edited by the
        ' same user look alike in a list.
        Return UserEdited

    End Function

#End Region

#Region " Validating "

    ''' <summary>
    ''' Every row passes, because this override makes no field checks.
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

<DisplayName("Fenster zu Modulen Rechte")>
<Description("Tabelle: tblUMWindowsToModules. Table for rights per Windows against available modules")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblUMWindowsToModules", DataTableName:="UMWindowsToModules", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=False)>
Public Class UMWindowsToModules
    Inherits Table(Of UMWindowsToModule, UserMngmtManager)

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
    Friend Sub New(manager As UserMngmtManager, getList As Func(Of IEnumerable(Of UMWindowsToModule)), sort As String, sourceList As UMWindowsToModules)
        ' Forwards getList, sort and sourceList; no filter expression is used in this form.
        MyBase.New(manager, getList, sort, sourceList)
    End Sub

    ''' <summary>
    ''' Create a subset of Data
    ''' </summary>
    ''' <param name="manager"></param>
    ''' <param name="sourceList"></param>
    ''' <param name="getList"></param>
    Friend Sub New(manager As UserMngmtManager, getList As Func(Of IEnumerable(Of UMWindowsToModule)), sourceList As UMWindowsToModules)
        ' Same as above, with an empty sort string.
        MyBase.New(manager, getList, "", sourceList)
    End Sub

    Friend Sub New(manager As UserMngmtManager, uMWindow As UMWindow)
        ' Restricts the table to one window's rows: Guid.ToString gives the 36-character
        ' hyphenated form, so the filter reads ([WindowKey] = '<that key>').
        MyBase.New(manager, Nothing, String.Format("([WindowKey] = '{0}')", uMWindow.Key.ToString), "")
        ' The window stored as parent is what the Window property and InsertItemCore read later.
        SetParentObj("Window", uMWindow)
    End Sub

#End Region

#Region "Parent-Objects"

    Friend ReadOnly Property Window As Ixtelix.UserManagement.Api.UMWindow
        Get
            ' Only the UMWindow constructor stores this parent; the other constructors set none,
            ' and then this returns no window.
            Return GetParentObj(Of UMWindow)("Window")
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
    ''' Linear scan of the loaded items; an empty table returns Nothing at once, and an unmatched
    ''' key also yields Nothing.
    ''' </summary>
    Public Function ItemByPk(key As Guid) As UMWindowsToModule
        If Me.Count <= 0 Then Return Nothing
        ' Object.Equals compares the two Guids by value after boxing.
        Return Me.Where(Function(itm) Object.Equals(itm.Key, key)).FirstOrDefault
    End Function

#End Region

#Region "Insert"

    Protected Overrides Sub InsertItemCore(index As Integer, item As UMWindowsToModule)

        ' In a window-bound table the parent window's Key overwrites the item's WindowKey before
        ' the base insert, so the row always links to that window. In other tables items go in
        ' unchanged, and a Nothing item is passed on to the base as it is.
        If item IsNot Nothing Then
            If Window IsNot Nothing Then
                item.WindowKey = Window.Key
            End If
        End If

        MyBase.InsertItemCore(index, item)

    End Sub

#End Region

End Class

#End Region
