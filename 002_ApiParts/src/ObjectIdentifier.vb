Imports Gallanix.Dal
''' <summary>
''' Kind of identification of a container, such as RFID or barcode. ToString gives the
''' description.
''' </summary>
<ComponentModel.DisplayName("Identifikationstyp")>
<ComponentModel.Description("Tabelle: tblObjectIdentifiers. Basetable for the identification of objects like RFID, Barcode, etc.")>
<Ixtelix.Data.EntityClassMetadata(TableName:="tblObjectIdentifiers", DataTableName:="ObjectIdentifiers", ConflictOption:=Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
<Ixtelix.Data.GridEditable(True)>
Public Class ObjectIdentifier
	Inherits Ixtelix.Data.DataRowObject(Of PartsManager)

	''' <summary>
	''' ToString shows the description, so a list or combo box bound to these objects displays Desc.
	''' A row with no Desc shows "".
	''' </summary>
	Public Overrides Function ToString() As String
		Return Desc
	End Function

	''' <summary>
	''' Returning True accepts every row. Here, the Required attribute and MaxLength on Desc are
	''' only metadata for other code.
	''' </summary>
	Protected Overrides Function Validating() As Boolean
		Return True
	End Function

	''' <summary>
	''' There is nothing related to remove on delete, so this reports success right away. The same
	''' applies to SaveReferenceData.
	''' </summary>
	Protected Overrides Function DeleteReferenceData() As Boolean
		Return True
	End Function

	Protected Overrides Function SaveReferenceData() As Boolean
		Return True
	End Function

	<ComponentModel.DisplayName("Behälter")>
	<ComponentModel.Browsable(False)>
	Public ReadOnly Property ObjectItems As ObjectItems
		Get
			' The ObjectItems collection is created on first access and stored under the relation
			' name "ObjectItems". The second GetRelObject call therefore returns that same stored
			' instance, and later accesses reuse it.
			If GetRelObject(Of ObjectItems)("ObjectItems") Is Nothing Then SetRelObject("ObjectItems", New ObjectItems(Manager, Me))
			Return GetRelObject(Of ObjectItems)("ObjectItems")
		End Get
	End Property

	<ComponentModel.DisplayName("Key"), ComponentModel.Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=Key> <sort=1>")>
	<Ixtelix.Data.EntityMemberMetadata(FieldName:="Key", Usage:=Ixtelix.Data.Usage.Hidden, IsPrimaryKey:=True, NoSearch:=True, NoFilter:=True)>
	<ComponentModel.Browsable(False)>
	Public ReadOnly Property [Key] As Guid
		Get
			' Key is read-only; it comes from the row's "Key" field and is never set from this
			' class.
			Return GetRowValue(Of Guid)("Key")
		End Get
	End Property

	<ComponentModel.DisplayName("Identifikationstyp"), ComponentModel.Description("Feld: Desc. <caption=Identifikationstyp> <fielduse=mand> <prompt=Typ der Identifikation, z.B. RFID> <sort=2>")>
	<Ixtelix.Data.EntityMemberMetadata(FieldName:="Desc", Usage:=Ixtelix.Data.Usage.Mandatory, MaxLength:=50)>
	<ComponentModel.DataAnnotations.Required>
	<ComponentModel.Browsable(True)>
	Public Property Desc As String
		Get
			' When the row has no value for Desc, "" is returned rather than Nothing, so ToString
			' never yields Nothing.
			Return GetRowValue(Of String)("Desc", "")
		End Get
		Set(value As String)
			' No length check is done here; the 50-character limit appears only in the
			' EntityMemberMetadata.
			SetRowValue(Of String)("Desc", value)
		End Set
	End Property

	<ComponentModel.DisplayName("Mutationsdatum"), ComponentModel.Description("Feld: DateEdited. <caption=Mutationsdatum> <fielduse=view> <prompt=> <sort=3>")>
	<Ixtelix.Data.EntityMemberMetadata(FieldName:="DateEdited", Usage:=Ixtelix.Data.Usage.View, NoSearch:=True, NoFilter:=True)>
	<ComponentModel.Browsable(True)>
	Public ReadOnly Property DateEdited As DateTime
		Get
			' A row without DateEdited returns a fixed fallback date instead of failing.
			Return GetRowValue(Of DateTime)("DateEdited", New DateTime(1900, 1, 1))
		End Get
	End Property

	<ComponentModel.DisplayName("Erfasser"), ComponentModel.Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=> <sort=4>")>
	<Ixtelix.Data.EntityMemberMetadata(FieldName:="UserEdited", Usage:=Ixtelix.Data.Usage.View, MaxLength:=25, NoSearch:=True, NoFilter:=True)>
	<ComponentModel.Browsable(True)>
	Public ReadOnly Property UserEdited As String
		Get
			' A row without UserEdited reports "sys".
			Return GetRowValue(Of String)("UserEdited", "sys")
		End Get
	End Property

End Class

''' <summary>
''' Table of the identification types of containers.
''' </summary>
<ComponentModel.DisplayName("Identifikationstypen")>
<ComponentModel.Description("Tabelle: tblObjectIdentifiers. Basetable for the identification of objects like RFID, Barcode, etc.")>
<Ixtelix.Data.EntityClassMetadata(TableName:="tblObjectIdentifiers", DataTableName:="ObjectIdentifiers", ConflictOption:=Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
<Ixtelix.Data.GridEditable(True)>
Public Class ObjectIdentifiers
	Inherits Table(Of ObjectIdentifier, PartsManager)

	''' <summary>
	''' The constructors are Friend, so only this assembly, for example PartsManager, can create the
	''' table.
	''' </summary>
	Friend Sub New(manager As PartsManager)
		MyBase.New(manager)
	End Sub

	''' <summary>
	''' noLoadData is passed straight to Table's constructor, which decides whether rows are loaded
	''' on creation.
	''' </summary>
	Friend Sub New(manager As PartsManager, noLoadData As Boolean)
		MyBase.New(manager, noLoadData)
	End Sub

End Class
