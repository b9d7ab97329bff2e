' Defines the types of digital system (tblDigitalTypes) that devices belong to: each DigitalType
' row has a key, a mandatory description and edit stamps, and DigitalTypes is its table. A type
' reaches its devices through the lazily created Devices property. That property builds a Devices
' list filtered on the type's key, with the type registered as parent, so devices added to that
' list receive the key. Unlike the device tables, this class is marked GridEditable True.
Imports Api.Common
Imports Api.General
Imports Api.LanguageData
Imports Api.Gm
Imports Api.GoodsMovement
Imports Api.IntraComDataService
Imports Api.ReportServer

Imports Ixtelix.Data
Imports Ixtelix.Data.Utils
Imports Ixtelix.Core

Imports System.ComponentModel.DataAnnotations

Imports Gallanix.Dal

<System.ComponentModel.DisplayName("Digitalart")>
<System.ComponentModel.Description("Tabelle: tblDigitalTypes. base table for digital types like mobile scanner, rfid reader, etc.")>
<GridEditableAttribute(True)>
<EntityClassMetadata(TableName:="tblDigitalTypes", DataTableName:="DigitalTypes",
ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class DigitalType
Inherits DataRowObject(Of TechnicalDataManager)

''' <summary>
''' Text form is the description, or "" through the getter's default argument.
''' </summary>
Public Overrides Function ToString() As String
    Return Me.Desc
End Function


''' <summary>
''' Accepts every row without checks, so even an empty Desc passes here despite its Required
''' attribute.
''' </summary>
Protected Overrides Function Validating() As Boolean
	Return True
End Function

''' <summary>
''' Returns True without touching Devices, so deleting a type leaves its devices and their
''' DigitalTypeKey as they are.
''' </summary>
Protected Overrides Function DeleteReferenceData() As Boolean
	Return True
End Function

''' <summary>
''' Returns True without saving the cached Devices list.
''' </summary>
Protected Overrides Function SaveReferenceData() As Boolean
	Return True
End Function


  ''' <summary>Mobilgeräte</summary>
  <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA2227")>
  <System.ComponentModel.DisplayName("Mobilgeräte")>
  <System.ComponentModel.Browsable(False)>
  Public ReadOnly Property Devices() As Devices
    Get
      ' The first read creates a Devices list filtered on this type and caches it; later reads
      ' reuse the same list instead of building a new one, so items added to it stay in it.
      If GetRelObject(Of Devices)("Devices") Is Nothing Then
        SetRelObject("Devices", New Devices(Me.Manager, Me))
      End If
      Return GetRelObject(Of Devices)("Devices")
    End Get
  End Property

<System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA2227")>
  <System.ComponentModel.DisplayName("Key")>
<System.ComponentModel.Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
  <Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  <System.ComponentModel.Browsable(False)>
Public ReadOnly Property Key() As System.Guid
    Get
      ' Primary key, read-only here; its text is what the Devices list filters DigitalTypeKey
      ' against.
      Return GetRowValue(Of System.Guid)("Key")
    End Get
  End Property


<System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA2227")>
  <System.ComponentModel.DisplayName("Digitaltyp")>
<System.ComponentModel.Description("Feld: Desc. <caption=Digitaltyp> <fielduse=mand> <prompt=Bitte geben Sie einen Namen für das digitale System ein...> <sort=2>")>
  <Display(Name:="Digitaltyp", ShortName:="Digitaltyp", Prompt:="Bitte geben Sie einen Namen für das digitale System ein...", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="Desc", Usage:=Usage.Mandatory, MaxLength:=100)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  <System.ComponentModel.DataAnnotations.Required()>
  <System.ComponentModel.Browsable(True)>
  Public Property Desc() As String
    Get
      ' Required and marked mandatory with at most 100 characters in metadata; the getter falls
      ' back to "".
      Return GetRowValue(Of String)("Desc", "")
    End Get
    Set(ByVal value As String)
      SetRowValue(Of String)("Desc", value)
    End Set
  End Property


<System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA2227")>
  <System.ComponentModel.DisplayName("Erfassungsdatum")>
<System.ComponentModel.Description("Feld: DateEdited. <caption=Erfassungsdatum> <fielduse=hidden> <prompt=> <sort=4>")>
  <Display(Name:="Erfassungsdatum", ShortName:="Erfassungsdatum", Order:=4, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  <System.ComponentModel.Browsable(True)>
  Public ReadOnly Property DateEdited() As System.DateTime
    Get
      ' Hidden edit date with the 1900-01-01 default; no setter exists here.
      Return GetRowValue(Of System.DateTime)("DateEdited", New System.DateTime(1900, 1, 1, 0, 0, 0))
    End Get
  End Property

<System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA2227")>
  <System.ComponentModel.DisplayName("Erfasser")>
<System.ComponentModel.Description("Feld: UserEdited. <caption=Erfasser> <fielduse=hidden> <prompt=> <sort=5>")>
  <Display(Name:="Erfasser", ShortName:="Erfasser", Order:=5, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.Hidden, MaxLength:=25, NoSearch:=True, NoFilter:=True)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  <System.ComponentModel.Browsable(True)>
  Public ReadOnly Property UserEdited() As String
    Get
      ' Hidden editor name, defaulting to "sys".
      Return GetRowValue(Of String)("UserEdited", "sys")
    End Get
  End Property


  <System.ObsoleteAttribute("Bitte verwenden Sie ab sofort das Property ""Manager""!" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Please use the ""Manager"" property from now on!", False)>
  <System.ComponentModel.Browsable(False)>
  <System.ComponentModel.ReadOnly(True)>
  Public ReadOnly Property TechnicalDataManager() As TechnicalDataManager
    Get
      ' Same object as Manager; the obsolete marking only raises a warning.
      Return Me.Manager
    End Get
  End Property


  ''' <summary>
  ''' Greift auf die Instanz der abgeleiteten Klasse zu
  ''' </summary>
<System.ComponentModel.Browsable(True)>
<System.ComponentModel.ReadOnly(True)>
Public ReadOnly Property Myself() As DigitalType
	Get
      ' Returns this same instance.
      Return Me
	End Get
End Property

End Class

<System.ComponentModel.DisplayName("Digitalart")>
<System.ComponentModel.Description("Tabelle: tblDigitalTypes. base table for digital types like mobile scanner, rfid reader, etc.")>
<GridEditableAttribute(True)>
<EntityClassMetadata(TableName:="tblDigitalTypes", DataTableName:="DigitalTypes",
  ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class DigitalTypes
  Inherits Table(Of DigitalType, TechnicalDataManager)


  ''' <summary>
  ''' Constructors forward to the base Table; filter overloads pass Nothing as the item function and
  ''' "" as a missing sort.
  ''' </summary>
  Friend Sub New(ByVal manager As TechnicalDataManager)
    MyBase.New(manager)
  End Sub

  Friend Sub New(ByVal manager As TechnicalDataManager, ByVal noLoadData As Boolean)
    MyBase.New(manager, noLoadData)
  End Sub

  Friend Sub New(ByVal manager As TechnicalDataManager, ByVal filterExpression As String, ByVal sort As String)
    MyBase.New(manager, Nothing, filterExpression, sort)
  End Sub

  Friend Sub New(ByVal manager As TechnicalDataManager, ByVal filterExpression As String)
    MyBase.New(manager, Nothing, filterExpression, "")
  End Sub

  Friend Sub New(ByVal manager As TechnicalDataManager, ByVal getList As System.Func(Of IEnumerable(Of DigitalType)), ByVal sort As String, ByVal sourceList As DigitalTypes)
    MyBase.New(manager, getList, sort, sourceList)
  End Sub

  Friend Sub New(ByVal manager As TechnicalDataManager, ByVal getList As System.Func(Of IEnumerable(Of DigitalType)), ByVal sourceList As DigitalTypes)
    MyBase.New(manager, getList, "", sourceList)
  End Sub


  <System.ObsoleteAttribute("Bitte verwenden Sie ab sofort das Property ""Manager""!" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Please use the ""Manager"" property from now on!", False)>
  <System.ComponentModel.Browsable(False)>
  <System.ComponentModel.ReadOnly(True)>
  Public ReadOnly Property TechnicalDataManager() As TechnicalDataManager
    Get
      Return Me.Manager
    End Get
  End Property


  ' READ BY PK
  ''' <summary> Read item by Primary Key using the list </summary>
  Public Function ItemByPk(ByVal key As System.Guid) As DigitalType
    ' Returns Nothing for an empty list, otherwise the first type with an equal Key.
    Return If(Me.Count <= 0, Nothing, Me.Where(Function(itm) Equals(itm.Key, key)).FirstOrDefault)
  End Function

End Class
