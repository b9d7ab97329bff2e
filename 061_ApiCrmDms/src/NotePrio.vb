' Maps rows of tblNotePrio to NotePrio objects and groups them in the NotePrios table class, both
' tied to a CrmDmsManager. Each property reads and writes its column through GetRowValue and
' SetRowValue, and the CustomerNotes relation is created on first access and then cached on the
' row. The only behaviour beyond column access is in OnPropertyChanged. When a priority becomes
' the default, or its NoteOrCrm scope changes, it searches Manager.NotePrios and clears IsDefault
' on rows whose scope overlaps. NotePrios only forwards constructor arguments to its base table
' and adds a lookup by primary key.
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
''' Base table for definition of priority of notes
''' </summary>
<EntityClassMetadata(TableName:="tblNotePrio", DataTableName:="NotePrio", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
<DisplayName("Prioritäten"), Description("Tabelle: tblNotePrio. ase table for definition of priority of notes")>
<GridEditable(True)>
Public Class NotePrio
  Inherits DataRowObject(Of CrmDmsManager)


#Region "Relations"

  ''' <summary>
  ''' Built once with this row as parent and stored under "CustomerNotes", so later reads return the
  ''' same cached collection.
  ''' </summary>
  <DisplayName("Adressennotizen")>
  <Browsable(False)>
  Public ReadOnly Property CustomerNotes() As CustomerNotes
    Get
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
      Return GetRowValue(Of Guid)("Key")
    End Get
  End Property

  <DisplayName("Code-Nr.")>
  <Description("Feld: Number. Shortdesc of priority <caption=Code-Nr.> <fielduse=edit> <prompt=Code-Nr. der Priorität> <sort=2>")>
  <Display(Name:="Code-Nr.", ShortName:="Code-Nr.", Description:="Shortdesc of priority", Prompt:="Code-Nr. der Priorität", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="Number", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property Number() As Integer
    Get
      ' Passes 0 as fallback, so a row without a number shows as "0 - ..." in ToString.
      Return GetRowValue(Of Integer)("Number", 0)
    End Get
    Set
      SetRowValue(Of Integer)("Number", Value)
    End Set
  End Property

  <DisplayName("Name")>
  <Description("Feld: Name. Description of priority <caption=Name> <fielduse=edit> <prompt=Name der Priorität> <sort=3>")>
  <Display(Name:="Name", ShortName:="Name", Description:="Description of priority", Prompt:="Name der Priorität", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="Name", Usage:=Usage.Edit, MaxLength:=100)>
  <Editable(True)>
  <Browsable(True)>
  Public Property Name() As String
    Get
      Return GetRowValue(Of String)("Name")
    End Get
    Set
      SetRowValue(Of String)("Name", Value)
    End Set
  End Property

  <DisplayName("Ist Standard")>
  <Description("Feld: IsDefault. <caption=Ist Standard> <fielduse=edit> <prompt=Ist Standard> <sort=4>")>
  <Display(Name:="Ist Standard", ShortName:="Ist Standard", Prompt:="Ist Standard", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="IsDefault", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property IsDefault() As Boolean
    Get
      Return GetRowValue(Of Boolean)("IsDefault", False)
    End Get
    Set
      SetRowValue(Of Boolean)("IsDefault", Value)
    End Set
  End Property

  <DisplayName("NoteOrCrm")>
  <Description("Feld: NoteOrCrm. 0 = Both, 1 = Note, 2 = Crm <fielduse=edit> <prompt=Notiz oder Crm Typ> <sort=5>")>
  <Display(Description:="0 = Both, 1 = Note, 2 = Crm", Prompt:="Notiz oder Crm Typ", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="NoteOrCrm", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property NoteOrCrm() As PriorityType?
    Get
      ' Falls back to PriorityType.Both, so a priority without a stored scope counts as applying
      ' to notes and CRM entries alike in the default checks below.
      Return GetRowValue(Of PriorityType?)("NoteOrCrm", PriorityType.Both)
    End Get
    Set
      SetRowValue(Of PriorityType?)("NoteOrCrm", Value)
    End Set
  End Property

  <DisplayName("Aenderungsdatum")>
  <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=hidden> <prompt=Aenderungsdatum> <sort=7>")>
  <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=7, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property DateEdited() As DateTime
    Get
      ' Fallback is midnight on 1 January 1900; there is no setter, so the edit date is only read
      ' through this class.
      Return GetRowValue(Of DateTime)("DateEdited", New DateTime(1900, 1, 1, 0, 0, 0))
    End Get
  End Property

  <DisplayName("Erfasser")>
  <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=hidden> <prompt=Erfasser> <sort=8>")>
  <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=8, AutoGenerateField:=False, AutoGenerateFilter:=False)>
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
    ' Joins number and name, e.g. Number 3 and Name "Hoch" give "3 - Hoch"; a Name of Nothing
    ' concatenates as empty, giving "3 - ".
    Return Number.ToString & " - " & Name
  End Function

#End Region

#Region "Overrides"
  ''' <summary>
  ''' Accepts every row unconditionally; none of the three overrides adds validation or
  ''' dependent-data handling.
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

  ''' <summary>
  ''' Adjusts other rows in Manager.NotePrios first, and only afterwards passes every property name
  ''' on to MyBase.OnPropertyChanged.
  ''' </summary>
  Protected Overrides Sub OnPropertyChanged(ByVal propertyName As String)
    Select Case propertyName

      Case "IsDefault"
        ' Only switching a row to default clears others. If clearing another row's flag notifies
        ' that row, this guard keeps it from clearing further rows.
        If IsDefault = True Then

          Dim lst As List(Of NotePrio) = New List(Of NotePrio)

          ' A Both row conflicts with every other default; a Note or Crm row only with defaults of
          ' its own scope or of Both. Example: A (Note, default), B (Crm, default), C (Both,
          ' default); making D (Note) default clears A and C but keeps B, while making D (Both)
          ' default clears A, B and C.
          If NoteOrCrm = PriorityType.Both Then
            lst = Manager.NotePrios.Where(Function(itm) itm.IsDefault = True AndAlso itm.Key <> Key).ToList
          Else
            ' GetValueOrDefault turns a missing scope into 0, which is PriorityType.Both, so such
            ' rows are matched as Both.
            lst = Manager.NotePrios.Where(Function(note) note.IsDefault = True AndAlso note.Key <> Key AndAlso (note.NoteOrCrm.GetValueOrDefault() = NoteOrCrm.GetValueOrDefault() OrElse note.NoteOrCrm.GetValueOrDefault() = PriorityType.Both)).ToList
          End If

          ' The rows were gathered with ToList before this loop, so changing their IsDefault does
          ' not alter the sequence being enumerated.
          If lst.Count > 0 Then
            For Each itm In lst
              itm.IsDefault = False
            Next
          End If
        End If
      Case "NoteOrCrm"
        ' After a scope change, demotes this row if it is default and another default row has
        ' exactly the same scope. Both does not count as a match here: with A (Note, default),
        ' moving default D from Crm to Note clears D's flag, but moving D to Both keeps it
        ' default.
        If Manager.NotePrios.FirstOrDefault(Function(itm) itm.IsDefault = True AndAlso itm.NoteOrCrm.GetValueOrDefault() = NoteOrCrm.GetValueOrDefault() AndAlso itm.Key <> Key) IsNot Nothing AndAlso IsDefault = True Then
          IsDefault = False
        End If
    End Select

    MyBase.OnPropertyChanged(propertyName)

  End Sub
#End Region

#Region "Accessor Properties (nur gültig, wenn Schema geladen ist)"

  <Browsable(False)>
  <[ReadOnly](True)>
  <System.Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
        "Please use the ""Manager"" property from now on!")>
  Public ReadOnly Property CrmDmsManager() As CrmDmsManager
    Get
      Return Manager
    End Get
  End Property

#End Region

#Region "Übergabe self als Object für Xaml-Binding von Nav-Properties"
  <Browsable(True)>
  <[ReadOnly](True)>
  Public ReadOnly Property Myself() As NotePrio
    Get
      ' Returns the row itself so XAML can bind navigation properties to the whole object.
      Return Me
    End Get
  End Property
#End Region

End Class

''' <summary>
''' Base table for definition of priority of notes
''' </summary>
<EntityClassMetadata(TableName:="tblNotePrio", DataTableName:="NotePrio", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
<DisplayName("Prioritäten"), Description("Tabelle: tblNotePrio. ase table for definition of priority of notes")>
<GridEditable(True)>
Public Class NotePrios
  Inherits Table(Of NotePrio, CrmDmsManager)

  ''' <summary>
  ''' Every overload forwards to the Table base. The filter overloads pass Nothing in place of a
  ''' list function, and overloads lacking a sort pass an empty string.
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
  ''' Takes rows from a getList function plus a source NotePrios table instead of a filter; both go
  ''' to the base unchanged.
  ''' </summary>
  Friend Sub New(ByVal manager As CrmDmsManager, ByVal getList As Func(Of IEnumerable(Of NotePrio)),
                 ByVal sort As String, ByVal sourceList As NotePrios)
    MyBase.New(manager, getList, sort, sourceList)
  End Sub

  Friend Sub New(ByVal manager As CrmDmsManager, ByVal getList As Func(Of IEnumerable(Of NotePrio)),
                 ByVal sourceList As NotePrios)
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

  Public Overloads Function ItemByPk(ByVal key As Guid) As NotePrio
    ' An empty table returns Nothing at once; otherwise the rows are walked in order and the first
    ' whose Key matches is returned, or Nothing if none does.
    Return If(Count <= 0, Nothing, Me.Where(Function(itm) itm.Key = key).FirstOrDefault())
  End Function

End Class
