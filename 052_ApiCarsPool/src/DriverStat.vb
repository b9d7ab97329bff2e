' Defines the driver-status row type and its list type. A DriverStat row reads its fields through
' GetRowValue, often with a fallback value, and writes editable fields through SetRowValue; its
' attributes give each field a display name, an order and a UI usage. A row's Drivers property
' builds a Drivers list filtered on the row's Key the first time it is read and caches it on the
' row. DriverStats loads rows through the manager, either all rows, rows matching a filter
' expression and sort, or rows taken from an existing list. ItemByPk searches only the rows
' already loaded.
Imports Gallanix.Dal
Imports Ixtelix.Data
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations

''' <summary>
'''Möglich Status der Fahrer
''' </summary>
<DisplayName("Fahrerstatus")>
<Description("Tabelle: tblDriverStat. Möglich Status der Fahrer")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblDriverStat", DataTableName:="DriverStat", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class DriverStat
  Inherits DataRowObject(Of CarsPoolManager)

  ''' <summary>
  ''' Keeps no fields of its own; every value lives in the underlying row.
  ''' </summary>
  Public Sub New()
    MyBase.New()

  End Sub

  ''' <summary>
  ''' The DescInternal getter passes "" as its fallback, so ToString shows that text when the field
  ''' has no value.
  ''' </summary>
  Public Overrides Function ToString() As String
    Return Me.DescInternal
  End Function
  ''' <summary>
  ''' Prüft ob und welche Felder Value sind
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Protected Overloads Overrides Function Validating() As Boolean
    ' Always returns True, so this class adds no field checks of its own before a save.
    Return True
  End Function
  ''' <summary>
  ''' Löscht referenzierte Objekte
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Protected Overloads Overrides Function DeleteReferenceData() As Boolean

    ' Deleting a status removes nothing else here; in particular the cached Drivers list is left
    ' untouched.
    Return True

  End Function
  ''' <summary>
  ''' Speichert referenzierte Objekte
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Protected Overloads Overrides Function SaveReferenceData() As Boolean

    ' Saving a status saves nothing else here, including changes to drivers reached through the
    ' Drivers property.
    Return True

  End Function
  ''' <summary>
  ''' Hidden from property grids; reading it loads the drivers whose StatusKey equals this row's
  ''' Key.
  ''' </summary>
  <DisplayName("Fahrer")>
  <Browsable(False)>
  Public ReadOnly Property Drivers As Drivers
    Get
      If Me.GetRelObject(Of Drivers)("Drivers") Is Nothing Then
        ' Only the first read builds the list, through the Drivers constructor that takes a
        ' DriverStat. That constructor filters on StatusKey and records this row as the list's
        ' Status parent. The list is stored under the name "Drivers".
        Me.SetRelObject("Drivers", New Drivers(Me.Manager, Me))
      End If
      ' Reads the list back from the relation store, so every call returns the one instance that
      ' was stored.
      Return Me.GetRelObject(Of Drivers)("Drivers")
    End Get
  End Property

  ''' <summary>
  ''' Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>
  ''' </summary>
  '''<remarks>Returns 00000000-0000-0000-0000-000000000000 for field Null values</remarks>
  <DisplayName("Key")>
  <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
  <Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, IsPrimaryKey:=True, NoSearch:=True, NoFilter:=True)>
  <EditableAttribute(True)>
  <Browsable(False)>
  Public ReadOnly Property [Key] As System.Guid
    Get
      ' This is the primary key, and it is read-only here. It is hidden from generated fields,
      ' search and filters.
      Return GetRowValue(Of System.Guid)("Key")
    End Get
  End Property

  ''' <summary>
  ''' Feld: DescInternal. <caption=Intern> <fielduse=edit> <prompt=Interne Beschreibung> <sort=2>
  ''' </summary>
  '''<remarks></remarks>
  <DisplayName("Intern")>
  <Description("Feld: DescInternal. <caption=Intern> <fielduse=edit> <prompt=Interne Beschreibung> <sort=2>")>
  <Display(Prompt:="Interne Beschreibung", Name:="Intern", ShortName:="Intern", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="DescInternal", Usage:=Usage.Edit, MaxLength:=50)>
  <EditableAttribute(True)>
  <Browsable(True)>
  Public Property DescInternal As String
    Get
      ' Unlike DescExternal, this getter passes "" as its fallback. The metadata limits the value
      ' to 50 characters.
      Return GetRowValue(Of String)("DescInternal", "")
    End Get
    Set(ByVal Value As String)
      SetRowValue(Of String)("DescInternal", Value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: DescExternal. <caption=Extern> <fielduse=edit> <prompt=Extern Beschreibung> <sort=3>
  ''' </summary>
  '''<remarks></remarks>
  <DisplayName("Extern")>
  <Description("Feld: DescExternal. <caption=Extern> <fielduse=edit> <prompt=Extern Beschreibung> <sort=3>")>
  <Display(Prompt:="Extern Beschreibung", Name:="Extern", ShortName:="Extern", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="DescExternal", Usage:=Usage.Edit, MaxLength:=50)>
  <EditableAttribute(True)>
  <Browsable(True)>
  Public Property DescExternal As String
    Get
      ' No fallback is passed here, so an empty field yields whatever the one-argument GetRowValue
      ' returns.
      Return GetRowValue(Of String)("DescExternal")
    End Get
    Set(ByVal Value As String)
      SetRowValue(Of String)("DescExternal", Value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: Notes. <caption=Bemerkungen> <fielduse=edit> <prompt=Notizen> <sort=4>
  ''' </summary>
  '''<remarks></remarks>
  <DisplayName("Bemerkungen")>
  <Description("Feld: Notes. <caption=Bemerkungen> <fielduse=edit> <prompt=Notizen> <sort=4>")>
  <Display(Prompt:="Notizen", Name:="Bemerkungen", ShortName:="Bemerkungen", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="Notes", Usage:=Usage.Edit, MaxLength:=2000)>
  <EditableAttribute(True)>
  <Browsable(True)>
  Public Property Notes As String
    Get
      ' The metadata allows up to 2000 characters. No fallback is passed here.
      Return GetRowValue(Of String)("Notes")
    End Get
    Set(ByVal Value As String)
      SetRowValue(Of String)("Notes", Value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=6>
  ''' </summary>
  '''<remarks></remarks>
  <DisplayName("Aenderungsdatum")>
  <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=6>")>
  <Display(Prompt:="Aenderungsdatum", Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)>
  <EditableAttribute(False)>
  <Browsable(True)>
  Public ReadOnly Property DateEdited As Date
    Get
      ' A missing date reads as 1 January 1900. The field is view-only and not editable, so it is
      ' only ever read here.
      Return GetRowValue(Of Date)("DateEdited", #1/1/1900#)
    End Get
  End Property

  ''' <summary>
  ''' Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=7>
  ''' </summary>
  '''<remarks></remarks>
  <DisplayName("Erfasser")>
  <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=7>")>
  <Display(Prompt:="Erfasser", Name:="Erfasser", ShortName:="Erfasser", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
  <EditableAttribute(False)>
  <Browsable(True)>
  Public ReadOnly Property UserEdited As String
    Get
      ' A missing value reads as "sys". The metadata caps the field at 25 characters.
      Return GetRowValue(Of String)("UserEdited", "sys")
    End Get
  End Property

  ''' <summary>
  ''' The False argument makes use of this property a compiler warning, not an error. It returns the
  ''' same object as Manager.
  ''' </summary>
  <System.Obsolete("Bitte verwenden Sie ab sofort das Property " & Chr(34) & "Manager" & Chr(34) & "!" & vbCrLf & "Please use the " & Chr(34) & "Manager" & Chr(34) & " property from now on!", False)>
  <Browsable(False)>
  <[ReadOnly](True)>
  Public ReadOnly Property CarsPoolManager() As CarsPoolManager
    Get
      Return Me.Manager
    End Get
  End Property

  ''' <summary>
  ''' Exposes the row object itself as a read-only, browsable property.
  ''' </summary>
  <Browsable(True)>
  <[ReadOnly](True)>
  Public ReadOnly Property Myself As DriverStat
    Get
      Return Me
    End Get
  End Property

End Class

''' <summary>
'''Möglich Status der Fahrer
''' </summary>
<DisplayName("Fahrerstatus")>
<Description("Tabelle: tblDriverStat. Möglich Status der Fahrer")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblDriverStat", DataTableName:="DriverStat", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class DriverStats
  Inherits Table(Of DriverStat, CarsPoolManager)

  ''' <summary>
  ''' Loads the table through the manager with the base class's default behaviour. These
  ''' constructors are Friend, so only code in this project creates the list.
  ''' </summary>
  Friend Sub New(ByVal manager As CarsPoolManager)
        MyBase.New(manager)

  End Sub

  Friend Sub New(ByVal manager As CarsPoolManager,
                          ByVal noLoadData As Boolean)
    ' Passes the noLoadData flag on to the base class, which decides whether rows are loaded.
    MyBase.New(manager, noLoadData)
  End Sub
  ''' <summary>
  '''Möglich Status der Fahrer
  ''' </summary>

  Friend Sub New(ByVal manager As CarsPoolManager, ByVal filterExpression As String, ByVal sort As String)
  ' Passes Nothing as the list source, so rows come from the filter expression and sort.
  MyBase.New(manager, Nothing, filterExpression, sort)
  End Sub
  ''' <summary>
  '''Möglich Status der Fahrer
  ''' </summary>

  Friend Sub New(ByVal manager As CarsPoolManager, ByVal filterExpression As String)
  ' Same as the constructor above, with an empty sort.
  MyBase.New(manager, Nothing, filterExpression, "")
  End Sub

  Friend Sub New(ByVal manager As CarsPoolManager, ByVal getList As System.Func(Of System.Collections.Generic.IEnumerable(Of DriverStat)), ByVal sort As String, ByVal sourceList As DriverStats)
    ' Builds the list from the getList delegate, tied to sourceList, instead of from a filter.
    MyBase.New(manager, getList, sort, sourceList)

  End Sub
  Friend Sub New(ByVal manager As CarsPoolManager, ByVal getList As System.Func(Of System.Collections.Generic.IEnumerable(Of DriverStat)), ByVal sourceList As DriverStats)
    ' Same as the constructor above, with an empty sort.
    MyBase.New(manager, getList, "", sourceList)

  End Sub
  ''' <summary>
  ''' This is an alias of Manager that the compiler warns about when used.
  ''' </summary>
  <System.Obsolete("Bitte verwenden Sie ab sofort das Property " & Chr(34) & "Manager" & Chr(34) & "!" & vbCrLf & "Please use the " & Chr(34) & "Manager" & Chr(34) & " property from now on!", False)>
  <Browsable(False)>
  <[ReadOnly](True)>
  Public ReadOnly Property CarsPoolManager() As CarsPoolManager
    Get
      Return Me.Manager
    End Get
  End Property

  ''' <summary>
  ''' Scans only the loaded rows, in list order. An empty list and a key with no match both return
  ''' Nothing.
  ''' </summary>
  Public Function ItemByPk(ByVal [key] As System.Guid) As DriverStat
    ' Object.Equals compares the two Guid values. If two rows held the same key, the first one in
    ' the list would win.
    Return If(Me.Count > 0, Enumerable.FirstOrDefault(Enumerable.Where(Of DriverStat)(Me, Function(itm As DriverStat) Object.Equals(itm.[key],[key]))), Nothing)
  End Function

End Class
