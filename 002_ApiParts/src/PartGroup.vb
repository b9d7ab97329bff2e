Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.Data
Imports Ixtelix.Data
Imports Gallanix.Dal

''' <summary>
''' <para>Parts groups can be in max three levels structured</para>
''' </summary>
<System.ComponentModel.DisplayName("Artikelgruppen")>
<Description("Tabelle: tblPartGroups. Parts groups can be in max three levels structured")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblPartGroups", DataTableName:="PartGroups", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class PartGroup
	Inherits DataRowObject(Of PartsManager)

	''' <inheritdoc/>
	Public Overrides Function ToString() As String
		' PartGrp falls back to an empty string when the column is null, so ToString never returns
		' Nothing and a group without a name shows as blank.
		Return Me.PartGrp
	End Function

	''' <inheritdoc/>
	Protected Overrides Function Validating() As Boolean
		' Every row passes here; the Required and MaxLength attributes on PartGrp are not checked
		' by this method.
		Return True
	End Function

	''' <inheritdoc/>
	Protected Overrides Function DeleteReferenceData() As Boolean
		' Nothing dependent is removed before a group is deleted; the Parts relation of this group
		' is not touched from here.
		Return True
	End Function

	''' <inheritdoc/>
	Protected Overrides Function SaveReferenceData() As Boolean
		' Saving a group writes no related rows; the articles in the Parts relation are not saved
		' from here.
		Return True
	End Function
#Region "References"
	''' <summary>
	''' Relation: Parts to PartGroup
	''' </summary>
	<System.ComponentModel.DisplayName("Artikelstamm")>
	<System.ComponentModel.Browsable(False)>
	Public ReadOnly Property Parts() As Parts
		Get
			' The relation object is built once per group on first access and kept under the name
			' "Parts". Later calls return that same instance and do not build a new one.
			If Me.GetRelObject(Of Parts)("Parts") Is Nothing Then
				Me.SetRelObject("Parts", New Parts(Manager, Me))
			End If
			' The result is read back from the relation store instead of from a local variable, so
			' the caller always gets the instance that is cached.
			Return Me.GetRelObject(Of Parts)("Parts")
		End Get
	End Property

#End Region

#Region "Fields"
	''' <summary>
	''' Key / Schlüssel / clé
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	<System.ComponentModel.DisplayName("Key")>
	<Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=Key> <sort=1>")>
	<Display(Name:="Key", ShortName:="Key", Prompt:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
	<EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
	<Editable(True)>
	<System.ComponentModel.Browsable(False)>
	Public ReadOnly Property Key() As System.Guid
		Get
			' No fallback value is given, so the key comes straight from the row;
			' PartGroups.ItemByPk matches on this value.
			Return Me.GetRowValue(Of System.Guid)("Key")
		End Get

	End Property

	''' <summary>
	''' Name der Artikelgruppe / Nom du group d'articles / Nome del gruppo di articoli
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	<System.ComponentModel.DisplayName("Artikelgruppe")>
	<Description("Feld: PartGrp. Partsgroup <caption=Artikelgruppe> <fielduse=mand> <prompt=Gruppenname> <sort=2>")>
	<Display(Name:="Artikelgruppe", Description:="Partsgroup", ShortName:="Artikelgruppe", Prompt:="Gruppenname", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="PartGrp", Usage:=Usage.Mandatory, MaxLength:=15)>
	<Editable(True)>
	<Required>
	<System.ComponentModel.Browsable(True)>
	Public Property PartGrp() As String
		Get
			' The empty-string default spares callers a test for Nothing, but a null column and an
			' empty name can no longer be told apart.
			Return Me.GetRowValue(Of String)("PartGrp", "")
		End Get
		Set(value As String)
			SetRowValue(Of String)("PartGrp", value)
		End Set
	End Property

	''' <summary>
	''' Description of the group / Decription du group / Descrizione del gruppo
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	<System.ComponentModel.DisplayName("Beschreibung")>
	<Description("Feld: PartGrpDesc. Group description <caption=Beschreibung> <fielduse=edit> <prompt=Gruppenbeschreibung> <sort=3>")>
	<Display(Name:="Beschreibung", Description:="Group description", ShortName:="Beschreibung", Prompt:="Gruppenbeschreibung", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="PartGrpDesc", Usage:=Usage.Edit, MaxLength:=50)>
	<Editable(True)>
	<System.ComponentModel.Browsable(True)>
	Public Property PartGrpDesc() As String
		Get
			' Unlike PartGrp there is no default here, yet this also returns "" when the
			' description column is null.
			Return Me.GetRowValue(Of String)("PartGrpDesc")
		End Get
		Set(value As String)
			SetRowValue(Of String)("PartGrpDesc", value)
		End Set
	End Property

	''' <summary>
	''' Level the actual group / Level d´entrée actuel / Livello della voce nuova
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	<System.ComponentModel.DisplayName("Gruppenlevel")>
	<Description("Feld: Level. Level des eingenen Eintrages <caption=Gruppenlevel> <fielduse=hidden> <prompt=...g> <sort=4>")>
	<Display(Name:="Gruppenlevel", Description:="Level des eingenen Eintrages", ShortName:="Gruppenlevel", Prompt:="...g", Order:=4, AutoGenerateField:=False, AutoGenerateFilter:=False)>
	<EntityMemberMetadata(FieldName:="Level", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)>
	<Editable(True)>
	<System.ComponentModel.Browsable(True)>
	Public Property Level() As Integer?
		Get
			' Nullable, like ParentNode and TopNode: Nothing means the column is unset, which is
			' not the same as 0.
			Return Me.GetRowValue(Of Integer?)("Level")
		End Get
		Set(value As Integer?)
			SetRowValue(Of Integer?)("Level", value)
		End Set
	End Property

	''' <summary>
	''' Parent-Group / Groupe-Parent / Gruppo parente
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	<System.ComponentModel.DisplayName("Vaternode")>
	<Description("Feld: ParentNode. Uebergeordneter Knoten <caption=Vaternode> <fielduse=hidden> <prompt=Vaternode> <sort=5>")>
	<Display(Name:="Vaternode", Description:="Uebergeordneter Knoten", ShortName:="Vaternode", Prompt:="Vaternode", Order:=5, AutoGenerateField:=False, AutoGenerateFilter:=False)>
	<EntityMemberMetadata(FieldName:="ParentNode", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)>
	<Editable(True)>
	<System.ComponentModel.Browsable(True)>
	Public Property ParentNode() As Integer?
		Get
			Return Me.GetRowValue(Of Integer?)("ParentNode")
		End Get
		Set(value As Integer?)
			SetRowValue(Of Integer?)("ParentNode", value)
		End Set
	End Property

	''' <summary>
	''' Top-group / Groupe alpha / Gruppo in cima alla gerarchia
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	<System.ComponentModel.DisplayName("Topnode")>
	<Description("Feld: TopNode. <caption=Topnode> <fielduse=hidden> <prompt=Topnode> <sort=6>")>
	<Display(Name:="Topnode", ShortName:="Topnode", Prompt:="Topnode", Order:=6, AutoGenerateField:=False, AutoGenerateFilter:=False)>
	<EntityMemberMetadata(FieldName:="TopNode", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)>
	<Editable(True)>
	<System.ComponentModel.Browsable(True)>
	Public Property TopNode() As Integer?
		Get
			Return Me.GetRowValue(Of Integer?)("TopNode")
		End Get
		Set(value As Integer?)
			SetRowValue(Of Integer?)("TopNode", value)
		End Set
	End Property

	''' <summary>
	''' Last edited time stamp
	''' </summary>
	''' <value></value>
	''' <returns>The date sime the current entry was edited lastly</returns>
	<System.ComponentModel.DisplayName("Erfassungsdatumn")>
	<Description("Feld: DateEdited. <caption=Erfassungsdatumn> <fielduse=view> <prompt=> <sort=8>")>
	<Display(Name:="Erfassungsdatumn", ShortName:="Erfassungsdatumn", Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)>
	<Editable(False)>
	<System.ComponentModel.Browsable(True)>
	Public ReadOnly Property DateEdited() As System.DateTime
		Get
			' A null column reads as 1 January 1900, not as Nothing; compare against that date to
			' tell an unset timestamp from a real one.
			Return GetRowValue(Of System.DateTime)("DateEdited", New System.DateTime(1900, 1, 1))
		End Get

	End Property

	''' <summary>
	''' Last edited user
	''' </summary>
	''' <value></value>
	''' <returns>Benuitzername des letzten Bearbeiters</returns>
	<System.ComponentModel.DisplayName("Erfasser")>
	<Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=> <sort=9>")>
	<Display(Name:="Erfasser", ShortName:="Erfasser", Order:=9, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
	<Editable(False)>
	<System.ComponentModel.Browsable(True)>
	Public ReadOnly Property UserEdited() As String
		Get
			' A null column reads as "sys", so a row with no recorded editor looks the same as one
			' edited under that name.
			Return GetRowValue(Of String)("UserEdited", "sys")
		End Get

	End Property
#End Region

#Region "Virtual Properties"
	<Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
	"Please use the ""Manager"" property from now on!")>
	<System.ComponentModel.ReadOnly(True)>
	<Browsable(False)>
	Public ReadOnly Property PartsManager As PartsManager
		Get
			' Returns the same object as Manager.
			Return MyBase.Manager
		End Get
	End Property

	<System.ComponentModel.ReadOnly(True)>
	<Browsable(True)>
	Public ReadOnly Property Myself As PartGroup
		Get
			' Returns the row itself, so a grid column or binding path can reach the whole
			' PartGroup and not just one field.
			Return Me
		End Get
	End Property

#End Region

End Class


#Region "Code Behind"
''' <summary>
''' <inheritdoc cref="PartGroup"/>
''' </summary>
<System.ComponentModel.DisplayName("Artikelgruppen")>
<Description("Tabelle: tblPartGroups. Parts groups can be in max three levels structured")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblPartGroups", DataTableName:="PartGroups", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class PartGroups
	Inherits Table(Of PartGroup, PartsManager)

	''' <summary>
	''' Konstruktor der abgeleiteten Klasse
	''' </summary>
	''' <param name="manager">Parent container zu welchem die Collection als kindobjekt gehört.</param>
	Friend Sub New(manager As PartsManager)
		MyBase.New(manager)
	End Sub

	''' <summary>
	''' Konstruktor der abgeleiteten Klasse
	''' </summary>
	''' <param name="manager"></param>
	''' <param name="noLoadData"></param>
	Friend Sub New(manager As PartsManager, noLoadData As Boolean)
		MyBase.New(manager, noLoadData)
	End Sub

	''' <summary>
	''' Raw Constructor / Konstruktor des abgeleiteten Objektes
	''' </summary>
	''' <param name="manager">Data manager that contains the concrete collection / Datenverwaltung, welche die konkrete Liste beinhaltet</param>
	''' <param name="filterExpression">Filter als parameterisierte SQL-Where oder LINQ-Lambda Anweisung</param>
	''' <param name="sort"></param>
	Friend Sub New(manager As PartsManager, filterExpression As String, sort As String)
		' No list function is passed, so only filterExpression and sort describe what this
		' collection holds.
		MyBase.New(manager, Nothing, filterExpression, sort)
	End Sub

	''' <summary>
	''' Raw Constructor / Konstruktor des abgeleiteten Objektes
	''' </summary>
	''' <param name="manager">Data manager that contains the concrete collection / Datenverwaltung, welche die konkrete Liste beinhaltet</param>
	''' <param name="filterExpression">Filter als parameterisierte SQL-Where oder LINQ-Lambda Anweisung</param>
	Friend Sub New(manager As PartsManager, filterExpression As String)
		' An empty sort string is passed on. The class metadata sets no DefaultSort here, unlike
		' VeVaCodes, which falls back to Code.
		MyBase.New(manager, Nothing, filterExpression, "")
	End Sub

	''' <summary>
	''' Konstruktor/Constructor der abgeleiteten Klasse
	''' </summary>
	''' <param name="manager">Parent container zu welchem die Collection als kindobjekt gehört.</param>
	''' <param name="getList">Function which returns a IEnumerable(Of Item)</param>
	''' <param name="sort">Sortfield name optional followed by <c>{ ASC | DESC }</c></param>
	''' <param name="sourceList">The source list. From this list the load was derived</param>
	Friend Sub New(manager As PartsManager, getList As Func(Of IEnumerable(Of PartGroup)), sort As String, sourceList As PartGroups)
		MyBase.New(manager, getList, sort, sourceList)
	End Sub

	''' <summary>
	''' Konstruktor/Constructor der abgeleiteten Klasse
	''' </summary>
	''' <param name="manager">Parent container zu welchem die Collection als kindobjekt gehört.</param>
	''' <param name="getList">Function which returns a enumerable list of items</param>
	''' <param name="sourceList">The source list. From this list the load was derived</param>
	Friend Sub New(manager As PartsManager, getList As Func(Of IEnumerable(Of PartGroup)), sourceList As PartGroups)
		' Same as the constructor above, but with an empty sort string.
		MyBase.New(manager, getList, "", sourceList)
	End Sub

	''' <summary>
	'''   Property returns parent datamanager object
	''' </summary>
	''' <returns>Instance of datamanager object; Type: <see cref="PartsManager" /></returns>
	<Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
		"Please use the ""Manager"" property from now on!")>
	<System.ComponentModel.ReadOnly(True)>
	<Browsable(False)>
	Public ReadOnly Property PartsManager As PartsManager
		Get
			Return MyBase.Manager
		End Get
	End Property

	''' <summary>
	''' Item By Primary Key
	''' </summary>
	''' <param name="key">Primary Key - Type: Guid </param>
	''' <returns>If the requisted item was found, then returns the instance. 
	''' Otherwise a NULL will be returned</returns> 
	Public Shadows Function ItemByPk(key As Guid) As PartGroup
		' An empty collection returns Nothing without building the query. The result is the same
		' one the scan below would give.
		If Me.Count <= 0 Then Return Nothing
		' This is a linear scan over the items already held, so a group that is not loaded is not
		' found. Object.Equals compares the two Guid values. With duplicate keys, the first item
		' in the current order wins. Shadows hides the base ItemByPk only when the call goes
		' through a PartGroups reference.
		Return (From itm As PartGroup In Me Where Object.Equals(itm.Key, key)).FirstOrDefault()
	End Function

End Class


#End Region
