Imports Gallanix.Dal
Imports Ixtelix.Data
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations

''' <summary>
'''Table for definitions of qualifications of the drivers
'This qualifitaion have to checked in the Vehicles table against the driver and the vehicle ; if they have he same quali
''' </summary>
<DisplayName("Fahrerqualifikation")>
<Description("Tabelle: tblDriverQuali. Table for definitions of qualifications of the drivers This qualifitaion have to checked in the Vehicles table against the driver and the vehicle ; if they have he same quali")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblDriverQuali", DataTableName:="DriverQuali", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class DriverQuali
  Inherits DataRowObject(Of CarsPoolManager)

  ''' <summary>
  ''' A row of tblDriverQuali. By the class attributes, a save overwrites changes others made to
  ''' the same row (ConflictOption.OverwriteChanges), and filtering runs on the server.
  ''' </summary>
  Public Sub New()
    MyBase.New()

  End Sub

  ''' <summary>
  ''' Shows the description. QualiDesc falls back to "" for a null field, so this never returns
  ''' Nothing.
  ''' </summary>
  Public Overrides Function ToString() As String
    Return Me.QualiDesc
  End Function
  ''' <summary>
  ''' Prüft ob und welche Felder Value sind
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Protected Overloads Overrides Function Validating() As Boolean
    ' Every row passes. The MaxLength limits in the attributes (50 and 2000) are not checked
    ' here.
    Return True
  End Function
  ''' <summary>
  ''' Löscht referenzierte Objekte
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Protected Overloads Overrides Function DeleteReferenceData() As Boolean

    ' Removes no dependent records. Vehicles and DriverToDriverqualis rows that point at this
    ' qualification are not touched by this method.
    Return True

  End Function
  ''' <summary>
  ''' Speichert referenzierte Objekte
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Protected Overloads Overrides Function SaveReferenceData() As Boolean

    ' This method saves none of the related lists held by the row.
    Return True

  End Function
  <DisplayName("Fahrzeuge")>
  <Browsable(False)>
  Public ReadOnly Property Vehicles As Vehicles
    Get
      ' Built on first access and cached under the name "Vehicles". The name must match in the
      ' check, the store and the read. Otherwise the check always finds nothing and a new list
      ' is built on every access.
      If Me.GetRelObject(Of Vehicles)("Vehicles") Is Nothing Then
        Me.SetRelObject("Vehicles", New Vehicles(Me.Manager, Me))
      End If
      Return Me.GetRelObject(Of Vehicles)("Vehicles")
    End Get
  End Property
  <DisplayName("Fahrerqualifikationen")>
  <Browsable(False)>
  Public ReadOnly Property DriverToDriverqualis As DriverToDriverqualis
    Get
      ' Same lazy pattern, cached under "DriverToDriverqualis", with this row passed as parent.
      If Me.GetRelObject(Of DriverToDriverqualis)("DriverToDriverqualis") Is Nothing Then
        Me.SetRelObject("DriverToDriverqualis", New DriverToDriverqualis(Me.Manager, Me))
      End If
      Return Me.GetRelObject(Of DriverToDriverqualis)("DriverToDriverqualis")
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
      Return GetRowValue(Of System.Guid)("Key")
    End Get
  End Property

  ''' <summary>
  ''' Feld: QualiDesc. <caption=Qualifikation> <fielduse=edit> <prompt=Beschreibung der Qualifikation> <sort=2>
  ''' </summary>
  '''<remarks></remarks>
  <DisplayName("Qualifikation")>
  <Description("Feld: QualiDesc. <caption=Qualifikation> <fielduse=edit> <prompt=Beschreibung der Qualifikation> <sort=2>")>
  <Display(Prompt:="Beschreibung der Qualifikation", Name:="Qualifikation", ShortName:="Qualifikation", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="QualiDesc", Usage:=Usage.Edit, MaxLength:=50)>
  <EditableAttribute(True)>
  <Browsable(True)>
  Public Property QualiDesc As String
    Get
      ' A null field reads as "". Notes, below, passes no fallback.
      Return GetRowValue(Of String)("QualiDesc", "")
    End Get
    Set(ByVal Value As String)
      SetRowValue(Of String)("QualiDesc", Value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: Notes. <caption=Bemerkungen> <fielduse=edit> <prompt=Bemerkungen zur Qualifikation> <sort=3>
  ''' </summary>
  '''<remarks></remarks>
  <DisplayName("Bemerkungen")>
  <Description("Feld: Notes. <caption=Bemerkungen> <fielduse=edit> <prompt=Bemerkungen zur Qualifikation> <sort=3>")>
  <Display(Prompt:="Bemerkungen zur Qualifikation", Name:="Bemerkungen", ShortName:="Bemerkungen", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="Notes", Usage:=Usage.Edit, MaxLength:=2000)>
  <EditableAttribute(True)>
  <Browsable(True)>
  Public Property Notes As String
    Get
      ' No fallback is given, so a null field comes back as whatever GetRowValue yields without
      ' one.
      Return GetRowValue(Of String)("Notes")
    End Get
    Set(ByVal Value As String)
      SetRowValue(Of String)("Notes", Value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=5>
  ''' </summary>
  '''<remarks></remarks>
  <DisplayName("Aenderungsdatum")>
  <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=5>")>
  <Display(Prompt:="Aenderungsdatum", Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)>
  <EditableAttribute(False)>
  <Browsable(True)>
  Public ReadOnly Property DateEdited As Date
    Get
      ' A null date reads as 1/1/1900. Test for that value, not Nothing or Date.MinValue, to
      ' find rows never edited.
      Return GetRowValue(Of Date)("DateEdited", #1/1/1900#)
    End Get
  End Property

  ''' <summary>
  ''' Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=6>
  ''' </summary>
  '''<remarks></remarks>
  <DisplayName("Erfasser")>
  <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=6>")>
  <Display(Prompt:="Erfasser", Name:="Erfasser", ShortName:="Erfasser", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
  <EditableAttribute(False)>
  <Browsable(True)>
  Public ReadOnly Property UserEdited As String
    Get
      ' A null editor reads as "sys". There is only a getter because the field is ExposeOnly: it
      ' is shown but not written through this class.
      Return GetRowValue(Of String)("UserEdited", "sys")
    End Get
  End Property

  ''' <summary>
  ''' IsError is False, so callers get a compiler warning rather than a build error. The property
  ''' returns the same object as Manager.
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
  ''' Returns the row itself, so a bound grid can offer a column holding the whole object.
  ''' </summary>
  <Browsable(True)>
  <[ReadOnly](True)>
  Public ReadOnly Property Myself As DriverQuali
    Get
      Return Me
    End Get
  End Property

End Class

''' <summary>
'''Table for definitions of qualifications of the drivers
'This qualifitaion have to checked in the Vehicles table against the driver and the vehicle ; if they have he same quali
''' </summary>
<DisplayName("Fahrerqualifikation")>
<Description("Tabelle: tblDriverQuali. Table for definitions of qualifications of the drivers This qualifitaion have to checked in the Vehicles table against the driver and the vehicle ; if they have he same quali")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblDriverQuali", DataTableName:="DriverQuali", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class DriverQualis
  Inherits Table(Of DriverQuali, CarsPoolManager)

  Friend Sub New(ByVal manager As CarsPoolManager)
        MyBase.New(manager)

  End Sub

  Friend Sub New(ByVal manager As CarsPoolManager,
                          ByVal noLoadData As Boolean)
    MyBase.New(manager, noLoadData)
  End Sub
  ''' <summary>
  '''Table for definitions of qualifications of the drivers
  'This qualifitaion have to checked in the Vehicles table against the driver and the vehicle ; if they have he same quali
  ''' </summary>

  Friend Sub New(ByVal manager As CarsPoolManager, ByVal filterExpression As String, ByVal sort As String)
  ' Passes Nothing as the item source, so the rows come from the filter and sort expressions.
  MyBase.New(manager, Nothing, filterExpression, sort)
  End Sub
  ''' <summary>
  '''Table for definitions of qualifications of the drivers
  'This qualifitaion have to checked in the Vehicles table against the driver and the vehicle ; if they have he same quali
  ''' </summary>

  Friend Sub New(ByVal manager As CarsPoolManager, ByVal filterExpression As String)
  ' Same as above, with an empty sort string.
  MyBase.New(manager, Nothing, filterExpression, "")
  End Sub

  Friend Sub New(ByVal manager As CarsPoolManager, ByVal getList As System.Func(Of System.Collections.Generic.IEnumerable(Of DriverQuali)), ByVal sort As String, ByVal sourceList As DriverQualis)
    MyBase.New(manager, getList, sort, sourceList)

  End Sub
  ''' <summary>
  ''' Same as the overload above, with an empty sort string.
  ''' </summary>
  Friend Sub New(ByVal manager As CarsPoolManager, ByVal getList As System.Func(Of System.Collections.Generic.IEnumerable(Of DriverQuali)), ByVal sourceList As DriverQualis)
    MyBase.New(manager, getList, "", sourceList)

  End Sub
  <System.Obsolete("Bitte verwenden Sie ab sofort das Property " & Chr(34) & "Manager" & Chr(34) & "!" & vbCrLf & "Please use the " & Chr(34) & "Manager" & Chr(34) & " property from now on!", False)>
  <Browsable(False)>
  <[ReadOnly](True)>
  Public ReadOnly Property CarsPoolManager() As CarsPoolManager
    Get
      Return Me.Manager
    End Get
  End Property

  ''' <summary>
  ''' Linear scan that returns the first row whose Key equals key. Returns Nothing when the table
  ''' is empty or nothing matches. An empty Guid matches rows whose Key field is null, since those
  ''' read as the empty Guid.
  ''' </summary>
  Public Function ItemByPk(ByVal [key] As System.Guid) As DriverQuali
    Return If(Me.Count > 0, Enumerable.FirstOrDefault(Enumerable.Where(Of DriverQuali)(Me, Function(itm As DriverQuali) Object.Equals(itm.[key],[key]))), Nothing)
  End Function

End Class
