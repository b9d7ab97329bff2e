' Represents one row of tblObjectItemsToParts, linking an object item to a part by their two Guid
' keys. Each key has a read-write property that writes the row. It also has a related-object
' property that lazily looks up the ObjectItem or Part in the manager's tables and caches it under
' the same name the key setter passes along. Audit fields are read-only with fallback values, and
' the save, delete and validation hooks accept every row without further work.
Imports Gallanix.Dal
<ComponentModel.DisplayName("Table for n parts to 1 object")>
<ComponentModel.Description("Tabelle: tblObjectItemsToParts. Tabel for 1 to part by objext as a default proposal used at places where objcts are used")>
<Ixtelix.Data.EntityClassMetadata(TableName:="tblObjectItemsToParts", DataTableName:="ObjectItemsToParts", ConflictOption:=Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
<Ixtelix.Data.GridEditable(True)>
Public Class ObjectItemsToPart
	Inherits Ixtelix.Data.DataRowObject(Of PartsManager)

    Public Overrides Function ToString() As String
        ' Shows the editing user, which falls back to "sys" when the row holds no value.
        Return UserEdited
    End Function

    Protected Overrides Function Validating() As Boolean
        ' Always True: no field of the row is checked before saving.
        Return True
    End Function

    Protected Overrides Function DeleteReferenceData() As Boolean
        ' Both this hook and SaveReferenceData report success without touching any other table.
        Return True
    End Function

    Protected Overrides Function SaveReferenceData() As Boolean
        Return True
    End Function

    <ComponentModel.DisplayName("Key"),
    ComponentModel.Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
    <ComponentModel.DataAnnotations.Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateFilter:=False, AutoGenerateField:=False)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="Key", Usage:=Ixtelix.Data.Usage.Hidden, IsPrimaryKey:=True, NoSearch:=True, NoFilter:=True)>
 <ComponentModel.DataAnnotations.Editable(True)>
<ComponentModel.Browsable(False)>
    Public ReadOnly Property [Key] As Guid
        Get
            ' Primary key, read-only here; the attributes hide it from grids, search and filter.
            Return GetRowValue(Of Guid)("Key")
        End Get
    End Property
    <ComponentModel.DisplayName("key to object"),
    ComponentModel.Description("Feld: ObjectItemKey. <caption=key to object> <fielduse=hidden> <prompt=> <sort=2>")>
    <ComponentModel.DataAnnotations.Display(Name:="key to object", ShortName:="key to object", AutoGenerateFilter:=False, AutoGenerateField:=False)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="ObjectItemKey", Usage:=Ixtelix.Data.Usage.Hidden, IsForeignKey:=True, PkTableName:="tblObjectItems", PkFieldName:="Key", NoSearch:=True, NoFilter:=True)>
 <ComponentModel.DataAnnotations.Editable(False)>
<ComponentModel.Browsable(False)>
    Public Property ObjectItemKey As Guid
        Get
            Return GetRowValue(Of Guid)("ObjectItemKey")
        End Get
        Set(value As Guid)
            ' The third argument names the related object "ObjectItem", the same name under which
            ' the ObjectItem property caches its lookup.
            SetRowValue(Of Guid)("ObjectItemKey", value, "ObjectItem")
        End Set
    End Property

    ''' <summary>
    ''' Carries the same field metadata as ObjectItemKey, but with Order 2 and browsable, so grids
    ''' show the linked object in place of the hidden key.
    ''' </summary>
    <ComponentModel.DisplayName("key to object"),
    ComponentModel.Description("Feld: ObjectItemKey. <caption=key to object> <fielduse=hidden> <prompt=> <sort=2>")>
    <ComponentModel.DataAnnotations.Display(Name:="key to object", ShortName:="key to object", Order:=2, AutoGenerateFilter:=False, AutoGenerateField:=False)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="ObjectItemKey", Usage:=Ixtelix.Data.Usage.Hidden, IsForeignKey:=True, PkTableName:="tblObjectItems", PkFieldName:="Key", NoSearch:=True, NoFilter:=True)>
    <ComponentModel.DataAnnotations.Editable(True)>
<ComponentModel.Browsable(True)>
    Public ReadOnly Property ObjectItem As ObjectItem
        Get
            ' The lookup runs only when nothing is cached, and without a manager there is no table
            ' to search, so Nothing is returned. If FindItem finds no row for the current key,
            ' nothing usable is cached and the next read searches again.
            If GetRelObject(Of ObjectItem)("ObjectItem") Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                SetRelObject("ObjectItem", Manager.ObjectItems.FindItem("Key", ObjectItemKey))
            End If
            Return GetRelObject(Of ObjectItem)("ObjectItem")
        End Get
    End Property


    <ComponentModel.DisplayName("key to parts"),
    ComponentModel.Description("Feld: PartKey. <caption=key to parts> <fielduse=hidden> <prompt=> <sort=3>")>
    <ComponentModel.DataAnnotations.Display(Name:="key to parts", ShortName:="key to parts", AutoGenerateFilter:=False, AutoGenerateField:=False)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="PartKey", Usage:=Ixtelix.Data.Usage.Hidden, IsForeignKey:=True, PkTableName:="tblParts", PkFieldName:="Key", NoSearch:=True, NoFilter:=True)>
 <ComponentModel.DataAnnotations.Editable(False)>
<ComponentModel.Browsable(False)>
    Public Property PartKey As Guid
        Get
            Return GetRowValue(Of Guid)("PartKey")
        End Get
        Set(value As Guid)
            ' Passes "Part", the name under which the Part property caches its lookup.
            SetRowValue(Of Guid)("PartKey", value, "Part")
        End Set
    End Property

    <ComponentModel.DisplayName("key to parts"),
    ComponentModel.Description("Feld: PartKey. <caption=key to parts> <fielduse=hidden> <prompt=> <sort=3>")>
    <ComponentModel.DataAnnotations.Display(Name:="key to parts", ShortName:="key to parts", Order:=3, AutoGenerateFilter:=False, AutoGenerateField:=False)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="PartKey", Usage:=Ixtelix.Data.Usage.Hidden, IsForeignKey:=True, PkTableName:="tblParts", PkFieldName:="Key", NoSearch:=True, NoFilter:=True)>
 <ComponentModel.DataAnnotations.Editable(True)>
<ComponentModel.Browsable(True)>
    Public ReadOnly Property Part As Part
        Get
            ' Same lazy pattern as ObjectItem, searching the manager's Parts table by Key with the
            ' current PartKey.
            If GetRelObject(Of Part)("Part") Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                SetRelObject("Part", Manager.Parts.FindItem("Key", PartKey))
            End If
            Return GetRelObject(Of Part)("Part")
        End Get
    End Property


    <ComponentModel.DisplayName("Aenderungsdatum"),
    ComponentModel.Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=5>")>
    <ComponentModel.DataAnnotations.Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=5, AutoGenerateFilter:=True, AutoGenerateField:=True)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="DateEdited", Usage:=Ixtelix.Data.Usage.View)>
    <ComponentModel.DataAnnotations.Editable(False)>
<ComponentModel.Browsable(True)>
    Public ReadOnly Property DateEdited As DateTime
        Get
            ' A row with no edit date reads as 1 January 1900 instead of failing, so callers can
            ' compare dates without a null check.
            Return GetRowValue(Of DateTime)("DateEdited", New DateTime(1900, 1, 1, 0, 0, 0))
        End Get
    End Property

    <ComponentModel.DisplayName("Erfasser"),
    ComponentModel.Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=6>")>
    <ComponentModel.DataAnnotations.Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=6, AutoGenerateFilter:=True, AutoGenerateField:=True)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="UserEdited", Usage:=Ixtelix.Data.Usage.View, MaxLength:=25)>
    <ComponentModel.DataAnnotations.Editable(False)>
<ComponentModel.Browsable(True)>
    Public ReadOnly Property UserEdited As String
        Get
            ' Falls back to "sys" when the row holds no user; MaxLength 25 in the metadata bounds
            ' the stored name.
            Return GetRowValue(Of String)("UserEdited", "sys")
        End Get
    End Property

    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
              "Please use the ""Manager"" property from now on!")>
    <ComponentModel.Browsable(False)>
    <ComponentModel.[ReadOnly](True)>
    Public ReadOnly Property PartsManager As PartsManager
        Get
            Return Manager
        End Get
    End Property

    <ComponentModel.Browsable(True)>
    <ComponentModel.[ReadOnly](True)>
    Public ReadOnly Property Myself As ObjectItemsToPart
        Get
            ' Exposes the row object itself as a browsable property, so a binding path can reach
            ' the whole row.
            Return Me
        End Get
    End Property

End Class
