Imports Ixtelix.Data
''' <summary>
''' Kind of container content, such as single container or bulk goods. ToString gives the
''' description. Validation and saving or deleting reference data always return True.
''' </summary>
<ComponentModel.DisplayName("Behälterinhalt")> _
<ComponentModel.Description("Tabelle: tblObjectItemTypes. Basetable for Object like Einzelbehäter, Umleerer, Lose Ware, Dienstleistung, etc.")> _
<Ixtelix.Data.EntityClassMetadata(TableName:="tblObjectItemTypes", DataTableName:="ObjectItemTypes", ConflictOption:=Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
<Ixtelix.Data.GridEditable(True)>
Public Class ObjectItemType
	Inherits Ixtelix.Data.DataRowObject(Of PartsManager)

    ''' <summary>
    ''' Returns "" when no description is set.
    ''' </summary>
    Public Overrides Function ToString() As String
        ' Delegates to ObItemDesc, so any code that shows this object as text displays the
        ' container kind's description, with that getter's fallback for an empty value.
        Return ObItemDesc
    End Function

    ''' <summary>
    ''' Accepts every row. The required flag and the 50-character limit on ObItemDesc appear only as
    ''' metadata in this class; this override adds no check of its own.
    ''' </summary>
    Protected Overrides Function Validating() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Deleting a type touches no related rows in this override. The cached ObjectItems collection
    ''' is neither emptied nor deleted here.
    ''' </summary>
    Protected Overrides Function DeleteReferenceData() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Edits made through the cached ObjectItems collection are not written by this override; only
    ''' the type's own row is involved.
    ''' </summary>
    Protected Overrides Function SaveReferenceData() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Only a getter exists, so callers work with the items through the returned collection rather
    ''' than replacing it. Browsable(False) keeps it out of property grids.
    ''' </summary>
    <ComponentModel.DisplayName("Behälter")>
    <ComponentModel.Browsable(False)>
    Public ReadOnly Property ObjectItems As ObjectItems
        Get
            ' The child table is built once, on first read, and cached under "ObjectItems". It is
            ' filtered by this type's key, and items inserted into it get this Key as
            ' ObjectItemTypeKey.
            If GetRelObject(Of ObjectItems)("ObjectItems") Is Nothing Then SetRelObject("ObjectItems", New ObjectItems(Manager, Me))
            ' Reading back from the relation store instead of returning the new instance means the
            ' first read and every later read return whatever is stored under "ObjectItems".
            Return GetRelObject(Of ObjectItems)("ObjectItems")
        End Get
    End Property

    ''' <summary>
    ''' Primary key, hidden and excluded from search and filter. The property has no setter, so code
    ''' cannot change the key through this class.
    ''' </summary>
    <ComponentModel.DisplayName("Key"),
    ComponentModel.Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=Key> <sort=1>")>
    <ComponentModel.DataAnnotations.Display(Name:="Key", ShortName:="Key", Prompt:="Key", Order:=1, AutoGenerateFilter:=False, AutoGenerateField:=False)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="Key", Usage:=Ixtelix.Data.Usage.Hidden, IsPrimaryKey:=True, NoSearch:=True, NoFilter:=True)>
    <ComponentModel.DataAnnotations.Editable(True)>
<ComponentModel.Browsable(False)>
    Public ReadOnly Property [Key] As Guid
        Get
            ' Unlike the other getters, no fallback value is passed, so a row without a key yields
            ' whatever GetRowValue gives for a missing Guid.
            Return GetRowValue(Of Guid)("Key")
        End Get
    End Property

    ''' <summary>
    ''' The only property here with a setter, and the text that ToString returns. Display order 2
    ''' places it right after the hidden key.
    ''' </summary>
    <ComponentModel.DisplayName("Behältertyp"),
    ComponentModel.Description("Feld: ObItemDesc. Description like Einzelbehälter; Kleiner Behälter, Umleerer, etc. <caption=Behältertyp> <fielduse=mand> <prompt=Typ des Behälters> <sort=2>")>
    <ComponentModel.DataAnnotations.Display(Name:="Behältertyp", ShortName:="Behältertyp", Description:="Description like Einzelbehälter; Kleiner Behälter, Umleerer, etc.", Prompt:="Typ des Behälters", Order:=2, AutoGenerateFilter:=True, AutoGenerateField:=True)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="ObItemDesc", Usage:=Ixtelix.Data.Usage.Mandatory, MaxLength:=50)>
    <ComponentModel.DataAnnotations.Editable(True)>
    <ComponentModel.DataAnnotations.Required>
    <ComponentModel.Browsable(True)>
    Public Property ObItemDesc As String
        Get
            ' The metadata marks this as required with MaxLength 50. The getter returns "" when
            ' the column has no value.
            Return GetRowValue(Of String)("ObItemDesc", "")
        End Get
        Set(value As String)
            ' The value is stored as given, with no trimming or length check here, so a value
            ' longer than 50 characters reaches the row unchanged.
            SetRowValue(Of String)("ObItemDesc", value)
        End Set
    End Property

    ''' <summary>
    ''' Read-only: the edit date comes only from the row, and this class never stamps it itself.
    ''' </summary>
    <ComponentModel.DisplayName("Mutationsdatum"),
    ComponentModel.Description("Feld: DateEdited. <caption=Mutationsdatum> <fielduse=hidden> <prompt=> <sort=4>")>
    <ComponentModel.DataAnnotations.Display(Name:="Mutationsdatum", ShortName:="Mutationsdatum", Order:=4, AutoGenerateFilter:=False, AutoGenerateField:=False)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="DateEdited", Usage:=Ixtelix.Data.Usage.Hidden, NoSearch:=True, NoFilter:=True)>
    <ComponentModel.DataAnnotations.Editable(True)>
<ComponentModel.Browsable(True)>
    Public ReadOnly Property DateEdited As DateTime
        Get
            ' A row without a value reads as 1900-01-01 00:00.
            Return GetRowValue(Of DateTime)("DateEdited", New DateTime(1900, 1, 1, 0, 0, 0))
        End Get
    End Property

    ''' <summary>
    ''' Read-only, with MaxLength 25 in the metadata. The user name is taken from the row as stored.
    ''' </summary>
    <ComponentModel.DisplayName("Erfasser"),
    ComponentModel.Description("Feld: UserEdited. <caption=Erfasser> <fielduse=hidden> <prompt=> <sort=5>")>
    <ComponentModel.DataAnnotations.Display(Name:="Erfasser", ShortName:="Erfasser", Order:=5, AutoGenerateFilter:=False, AutoGenerateField:=False)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="UserEdited", Usage:=Ixtelix.Data.Usage.Hidden, MaxLength:=25, NoSearch:=True, NoFilter:=True)>
 <ComponentModel.DataAnnotations.Editable(True)>
<ComponentModel.Browsable(True)>
    Public ReadOnly Property UserEdited As String
        Get
            ' A row without a value reads as "sys".
            Return GetRowValue(Of String)("UserEdited", "sys")
        End Get
    End Property

    ''' <summary>
    ''' Kept for older callers. The obsolete message is given in German and English.
    ''' </summary>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
              "Please use the ""Manager"" property from now on!")>
    <ComponentModel.Browsable(False)>
    <ComponentModel.[ReadOnly](True)>
    Public ReadOnly Property PartsManager As PartsManager
        Get
            ' Returns the same Manager object, so old and new call sites get identical results.
            Return Manager
        End Get
    End Property

    <ComponentModel.Browsable(True)>
    <ComponentModel.[ReadOnly](True)>
    Public ReadOnly Property Myself As ObjectItemType
        Get
            ' Lets data binding refer to the whole object through a property name, for example to
            ' bind a column to the row object itself.
            Return Me
        End Get
    End Property

End Class
