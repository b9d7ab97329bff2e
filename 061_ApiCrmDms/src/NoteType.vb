' Maps rows of tblNoteTypes to NoteType objects and groups them in the NoteTypes table class, both
' tied to a CrmDmsManager. Properties read and write their columns through GetRowValue and
' SetRowValue. The CustomerNotes relation is created on first access and cached on the row, and
' the overrides add no validation or dependent-data handling. No property change touches other
' rows here. NoteTypes only forwards its constructor arguments to the base table and adds a lookup
' by primary key.
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.Data
Imports Ixtelix
Imports Ixtelix.Data
Imports Gallanix.Dal
Imports System.Linq
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations

''' <summary>
''' Base table for definition of types of notes
''' </summary>
<EntityClassMetadata(TableName:="tblNoteTypes", DataTableName:="NoteTypes", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
<DisplayName("CRM-Typen"), Description("Tabelle: tblNoteTypes. Base table for definition of types of notes")>
<GridEditable(True)>
Public Class NoteType
  Inherits DataRowObject(Of CrmDmsManager)


#Region "Relations"

  <DisplayName("Adressennotizen")>
  <Browsable(False)>
  Public ReadOnly Property CustomerNotes() As CustomerNotes
    Get
      ' Built once with this row as parent and cached under "CustomerNotes", so repeated reads
      ' return the same collection object.
      If GetRelObject(Of CustomerNotes)("CustomerNotes") Is Nothing Then
        SetRelObject("CustomerNotes", New CustomerNotes(Manager, Me))
      End If
      Return GetRelObject(Of CustomerNotes)("CustomerNotes")
    End Get
  End Property


#End Region

#Region "Standard-Properties"

  <DisplayName("Key")>
  <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
  <Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
  <Editable(True)>
  <Browsable(False)>
  Public ReadOnly Property Key() As Guid
    Get
      ' Read-only primary key taken from the row; it is the value ItemByPk compares against.
      Return GetRowValue(Of Guid)("Key")
    End Get
  End Property

  <DisplayName("Notiztyp")>
  <Description("Feld: NoteType. Type of note shortname <caption=Notiztyp> <fielduse=edit> <prompt=Kurzbeschreibung der Notiz> <sort=2>")>
  <Display(Name:="Notiztyp", ShortName:="Notiztyp", Description:="Type of note shortname", Prompt:="Kurzbeschreibung der Notiz", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="NoteType", Usage:=Usage.Edit, MaxLength:=50)>
  <Editable(True)>
  <Browsable(True)>
  Public Property NoteType() As String
    Get
      ' Passes an empty string as fallback, so ToString and lists show a row without short name as
      ' blank rather than Nothing.
      Return GetRowValue(Of String)("NoteType", "")
    End Get
    Set
      SetRowValue(Of String)("NoteType", Value)
    End Set
  End Property

  <DisplayName("Beschreibung")>
  <Description("Feld: NoteTypeDesc. <caption=Beschreibung> <fielduse=edit> <prompt=Erläuterung zum Typ> <sort=3>")>
  <Display(Name:="Beschreibung", ShortName:="Beschreibung", Prompt:="Erläuterung zum Typ", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="NoteTypeDesc", Usage:=Usage.Edit, MaxLength:=100)>
  <Editable(True)>
  <Browsable(True)>
  Public Property NoteTypeDesc() As String
    Get
      ' No default is given here, unlike NoteType, yet a missing description reads as "" too.
      Return GetRowValue(Of String)("NoteTypeDesc")
    End Get
    Set
      SetRowValue(Of String)("NoteTypeDesc", Value)
    End Set
  End Property

  <DisplayName("Aenderungsdatum")>
  <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=hidden> <prompt=Aenderungsdatum> <sort=5>")>
  <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=5, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property DateEdited() As DateTime
    Get
      ' Fallback is midnight on 1 January 1900; with no setter, the edit date is only read through
      ' this class.
      Return GetRowValue(Of DateTime)("DateEdited", New DateTime(1900, 1, 1, 0, 0, 0))
    End Get
  End Property

  <DisplayName("Erfasser")>
  <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=hidden> <prompt=Erfasser> <sort=6>")>
  <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=6, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.Hidden, MaxLength:=25, NoSearch:=True, NoFilter:=True)>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property UserEdited() As String
    Get
      ' Fallback editor name is "sys"; read-only like DateEdited.
      Return GetRowValue(Of String)("UserEdited", "sys")
    End Get
  End Property
#End Region

#Region "ToString"

  Public Overrides Function ToString() As String
    ' Shows only the short name, e.g. "Anruf". Two types with the same short name therefore
    ' display identically.
    Return NoteType
  End Function

#End Region

#Region "Overrides"
  ''' <summary>
  ''' Every row passes validation. Deleting or saving needs no dependent data here, so these
  ''' overrides return True unconditionally.
  ''' </summary>
  Protected Overrides Function Validating() As Boolean

    Return True
  End Function

  Protected Overrides Function DeleteReferenceData() As Boolean

    Return True
  End Function

  Protected Overrides Function SaveReferenceData() As Boolean

    Return True
  End Function

#End Region

#Region "Accessor Properties (nur gültig, wenn Schema geladen ist)"

  <Browsable(False)>
  <[ReadOnly](True)>
  <System.Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
        "Please use the ""Manager"" property from now on!")>
  Public ReadOnly Property CrmDmsManager() As CrmDmsManager
    Get
      ' Obsolete alias that returns Manager unchanged; new code reads Manager directly.
      Return Manager
    End Get
  End Property

#End Region

#Region "Übergabe self als Object für Xaml-Binding von Nav-Properties"
  <Browsable(True)>
  <[ReadOnly](True)>
  Public ReadOnly Property Myself() As NoteType
    Get
      ' Hands out the row itself so XAML can bind a navigation property to the whole object.
      Return Me
    End Get
  End Property
#End Region

End Class

''' <summary>
''' Base table for definition of types of notes
''' </summary>
<EntityClassMetadata(TableName:="tblNoteTypes", DataTableName:="NoteTypes", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
<DisplayName("CRM-Typen"), Description("Tabelle: tblNoteTypes. Base table for definition of types of notes")>
<GridEditable(True)>
Public Class NoteTypes
  Inherits Table(Of NoteType, CrmDmsManager)

  ''' <summary>
  ''' Forwards to the Table base. The filter overloads pass Nothing in place of a list function, and
  ''' overloads lacking a sort pass an empty string.
  ''' </summary>
  Friend Sub New(ByVal manager As CrmDmsManager)
    MyBase.New(manager)
  End Sub

  Friend Sub New(ByVal manager As CrmDmsManager, ByVal noLoadData As Boolean)
    MyBase.New(manager, noLoadData)
  End Sub

  Friend Sub New(ByVal manager As CrmDmsManager, ByVal filterExpression As String, ByVal [sort] As String)
    MyBase.New(manager, Nothing, filterExpression, [sort])
  End Sub

  Friend Sub New(ByVal manager As CrmDmsManager, ByVal filterExpression As String)
    MyBase.New(manager, Nothing, filterExpression, "")
  End Sub

  ''' <summary>
  ''' Takes rows from a getList function plus a source NoteTypes table instead of a filter; both go
  ''' to the base unchanged.
  ''' </summary>
  Friend Sub New(ByVal manager As CrmDmsManager, ByVal getList As Func(Of IEnumerable(Of NoteType)),
                 ByVal sort As String, ByVal sourceList As NoteTypes)
    MyBase.New(manager, getList, sort, sourceList)
  End Sub

  Friend Sub New(ByVal manager As CrmDmsManager, ByVal getList As Func(Of IEnumerable(Of NoteType)),
                 ByVal sourceList As NoteTypes)
    MyBase.New(manager, getList, "", sourceList)
  End Sub


  <Browsable(False)>
  <[ReadOnly](True)>
  <System.Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
        "Please use the ""Manager"" property from now on!")>
  Public ReadOnly Property CrmDmsManager() As CrmDmsManager
    Get
      Return Manager
    End Get
  End Property

  Public Overloads Function ItemByPk(ByVal key As Guid) As NoteType
    ' An empty table returns Nothing at once; otherwise the rows are walked in order and the first
    ' whose Key equals the argument is returned, or Nothing when no row matches.
    Return If(Count <= 0, Nothing, Me.Where(Function(itm) itm.Key = key).FirstOrDefault())
  End Function

End Class
