Imports Gallanix.Dal
Imports Ixtelix.Data
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations

''' <summary>
''' Mögliche Status der Fahrzeuge
''' </summary>
<DisplayName("Fahrzeugstatus")>
<Description("Tabelle: tblCarStatus. Mögliche Status der Fahrzeuge")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblCarStatus", DataTableName:="CarStatus", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class CarStatus
  Inherits DataRowObject(Of CarsPoolManager)

  ''' <summary>
  ''' Shows the internal description, which falls back to "".
  ''' </summary>
  Public Overrides Function ToString() As String
    Return Me.DescInternal
  End Function

  ''' <summary>
  ''' Returns True without checking anything, so no field of the row blocks a save.
  ''' </summary>
  Protected Overrides Function Validating() As Boolean
    Return True
  End Function

  ''' <summary>
  ''' Returns True with no other action, so deleting a status removes no dependent data here.
  ''' </summary>
  Protected Overrides Function DeleteReferenceData() As Boolean
    Return True
  End Function

  ''' <summary>
  ''' Returns True with no other action, so no related data is saved together with the status.
  ''' </summary>
  Protected Overrides Function SaveReferenceData() As Boolean
    Return True
  End Function

  ''' <summary>
  ''' Primary key read from the row column "Key"; it is hidden and excluded from search and filter,
  ''' and this class offers no setter for it.
  ''' </summary>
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
  ''' Passes "" as the fallback, so ToString gets "" rather than an empty row value; the metadata
  ''' limits the field to 50 characters.
  ''' </summary>
  <DisplayName("Intern")>
  <Description("Feld: DescInternal. <caption=Intern> <fielduse=edit> <prompt=Interne Beschreibung> <sort=2>")>
  <Display(Prompt:="Interne Beschreibung", Name:="Intern", ShortName:="Intern", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="DescInternal", Usage:=Usage.Edit, MaxLength:=50)>
  <EditableAttribute(True)>
  <Browsable(True)>
  Public Property DescInternal As String
    Get
      Return GetRowValue(Of String)("DescInternal", "")
    End Get
    Set(ByVal Value As String)
      SetRowValue(Of String)("DescInternal", Value)
    End Set
  End Property

  ''' <summary>
  ''' Unlike DescInternal, no fallback value is passed to GetRowValue.
  ''' </summary>
  <DisplayName("Extern")>
  <Description("Feld: DescExternal. <caption=Extern> <fielduse=edit> <prompt=Extern Beschreibung> <sort=3>")>
  <Display(Prompt:="Extern Beschreibung", Name:="Extern", ShortName:="Extern", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="DescExternal", Usage:=Usage.Edit, MaxLength:=50)>
  <EditableAttribute(True)>
  <Browsable(True)>
  Public Property DescExternal As String
    Get
      Return GetRowValue(Of String)("DescExternal")
    End Get
    Set(ByVal Value As String)
      SetRowValue(Of String)("DescExternal", Value)
    End Set
  End Property

  ''' <summary>
  ''' The only free-text field here; the metadata allows up to 2000 characters.
  ''' </summary>
  <DisplayName("Bemerkungen")>
  <Description("Feld: Notes. <caption=Bemerkungen> <fielduse=edit> <prompt=Notizen> <sort=4>")>
  <Display(Prompt:="Notizen", Name:="Bemerkungen", ShortName:="Bemerkungen", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="Notes", Usage:=Usage.Edit, MaxLength:=2000)>
  <EditableAttribute(True)>
  <Browsable(True)>
  Public Property Notes As String
    Get
      Return GetRowValue(Of String)("Notes")
    End Get
    Set(ByVal Value As String)
      SetRowValue(Of String)("Notes", Value)
    End Set
  End Property

  ''' <summary>
  ''' View-only field with no setter; #1/1/1900# is passed as the fallback for a missing date.
  ''' </summary>
  <DisplayName("Aenderungsdatum")>
  <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=5>")>
  <Display(Prompt:="Aenderungsdatum", Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)>
  <EditableAttribute(False)>
  <Browsable(True)>
  Public ReadOnly Property DateEdited As Date
    Get
      Return GetRowValue(Of Date)("DateEdited", #1/1/1900#)
    End Get
  End Property

  ''' <summary>
  ''' View-only field; "sys" is the fallback user name, with a length limit of 25.
  ''' </summary>
  <DisplayName("Erfasser")>
  <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=6>")>
  <Display(Prompt:="Erfasser", Name:="Erfasser", ShortName:="Erfasser", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
  <EditableAttribute(False)>
  <Browsable(True)>
  Public ReadOnly Property UserEdited As String
    Get
      Return GetRowValue(Of String)("UserEdited", "sys")
    End Get
  End Property

End Class

''' <summary>
''' Mögliche Status der Fahrzeuge
''' </summary>
<DisplayName("Fahrzeugstatus")>
<Description("Tabelle: tblCarStatus. Mögliche Status der Fahrzeuge")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblCarStatus", DataTableName:="CarStatus", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class CarStatuses
  Inherits Table(Of CarStatus, CarsPoolManager)

  ''' <summary>
  ''' Friend constructor, so only code in this assembly such as CarsPoolManager creates the table.
  ''' </summary>
  Friend Sub New(ByVal manager As CarsPoolManager)
    MyBase.New(manager)
  End Sub

  ''' <summary>
  ''' noLoadData goes straight to the base table; CarsPoolManager uses it for the ...Nld variants.
  ''' </summary>
  Friend Sub New(ByVal manager As CarsPoolManager, ByVal noLoadData As Boolean)
    MyBase.New(manager, noLoadData)
  End Sub

End Class
