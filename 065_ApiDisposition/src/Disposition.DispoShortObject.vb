' Maps rows of tblDispoShortObjects, a master table of short container descriptions, to
' DispoShortObject objects on the Gallanix.Dal row base class. Besides the stored columns, each
' object holds two in-memory values, a selection flag and an amount starting at 1, that raise
' PropertyChanged when they change. Child DispoShortDetail rows are reached through a collection
' created with this object as parent, so it filters on this key and stamps it on new children. The
' optional ObjectKey resolves to a row in the application's PartsManager.ObjectItems, which is
' cached after the first successful lookup.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Gallanix.Dal
Imports Ixtelix.Data

''' <summary>
''' GridEditable(False) marks the table as not editable in a grid, unlike DispoShortDetail.
''' </summary>
<DisplayName("Kurzbezeichnung Objekte"), Description("Tabelle: tblDispoShortObjects. Stammdatentabelle für Erfassung von Kurzbezeichnungen von Behältern mit Relation zu effektiven Behältern"), GridEditable(False), EntityClassMetadata(TableName:="tblDispoShortObjects", DataTableName:="DispoShortObjects", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class DispoShortObject
	Inherits DataRowObject(Of DispositionManager)

#Region "Additional Properties"

	''' <summary>
	''' Held only in these fields, not in the row, so neither value goes through GetRowValue or
	''' SetRowValue; ItemAmount starts at 1 for each new instance.
	''' </summary>
	Private _IsItemSelected As Boolean
	Private _ItemAmount As Integer = 1

	Public Property IsItemSelected As Boolean
		Get
			Return Me._IsItemSelected
		End Get
		Set(value As Boolean)
			' Raises PropertyChanged only on a real change, so setting the same value again sends
			' no notification to bindings.
			If Not Object.Equals(value, Me._IsItemSelected) Then
				Me._IsItemSelected = value
				Me.OnPropertyChanged("IsItemSelected")
			End If
		End Set
	End Property

	Public Property ItemAmount As Integer
		Get
			Return Me._ItemAmount
		End Get
		Set(value As Integer)
			' Same change check as IsItemSelected; any Integer is accepted, including zero and
			' negatives.
			If Not Object.Equals(value, Me._ItemAmount) Then
				Me._ItemAmount = value
				Me.OnPropertyChanged("ItemAmount")
			End If
		End Set
	End Property

#End Region

	Public Overrides Function ToString() As String
		' Returns Text, which reads as "" for a null column, so this never yields Nothing from a
		' null text.
		Return Me.Text
	End Function

	Protected Overrides Function Validating() As Boolean
		Return True
	End Function

	Protected Overrides Function DeleteReferenceData() As Boolean
		Return True
	End Function

	Protected Overrides Function SaveReferenceData() As Boolean
		Return True
	End Function

#Region "Relations"


	<DisplayName("Behälter und/oder Artikel"), Browsable(False)> _
	Public ReadOnly Property DispoShortDetails As DispoShortDetails
		Get
			' Creates the detail collection once with Me as parent: it loads rows whose
			' DispoShortObjectKey equals this Key, and items added to it get this Key written in
			' by InsertItemCore.
			If GetRelObject(Of DispoShortDetails)("DispoShortDetails") Is Nothing Then SetRelObject("DispoShortDetails", New DispoShortDetails(Manager, Me))
			Return GetRelObject(Of DispoShortDetails)("DispoShortDetails")
		End Get
	End Property

#End Region

#Region "Fields"


	<DisplayName("Key"), Display(Name:="Key", ShortName:="Key", Prompt:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False), EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True), Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=Key> <nosearch> <nofilter> <sort=1>"), Editable(True), Browsable(False)>
	Public ReadOnly Property Key As Guid
		Get
			Return GetRowValue(Of Guid)("Key")
		End Get
	End Property

	<DisplayName("Kurztext"), Display(Name:="Kurztext", ShortName:="Kurztext", Prompt:="Beschreibung des Behälters", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True), EntityMemberMetadata(FieldName:="Text", Usage:=Usage.Mandatory, MaxLength:=50), Description("Feld: Text. <caption=Kurztext> <fielduse=editmand> <prompt=Beschreibung des Behälters> <sort=2>"), Editable(True), Browsable(True)>
	Public Property Text As String
		Get
			' Returns "" for a null column.
			Return GetRowValue(Of String)("Text", "")
		End Get
		Set(value As String)
			SetRowValue(Of String)("Text", value)
		End Set
	End Property

	<DisplayName("Einzelobjekt"), Display(Name:="Einzelobjekt", ShortName:="Einzelobjekt", Prompt:="Einzelobjekt versus mehreren Objekten", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True), Description("Feld: IsSingle. <caption=Einzelobjekt> <fielduse=mand> <prompt=Einzelobjekt versus mehreren Objekten> <sort=3>"), Editable(True), [Required], Browsable(True), EntityMemberMetadata(FieldName:="IsSingle", Usage:=Usage.Mandatory)>
	Public Property IsSingle As Boolean
		Get
			' Returns False for a null column.
			Return GetRowValue(Of Boolean)("IsSingle", False)
		End Get
		Set(value As Boolean)
			SetRowValue(Of Boolean)("IsSingle", value)
		End Set
	End Property

	<DisplayName("Objektkey"), Display(Name:="Objektkey", Description:="optinal key to related object", ShortName:="Objektkey", Prompt:="entsprechneds Objekt dazu (optional)", AutoGenerateField:=False, AutoGenerateFilter:=False), EntityMemberMetadata(FieldName:="ObjectKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblObjectItems", PkFieldName:="Key"), Description("Feld: ObjectKey. optinal key to related object <caption=Objektkey> <fielduse=edit> <prompt=entsprechneds Objekt dazu (optional)> <sort=4>"), Editable(False), Browsable(False)>
	Public Property ObjectKey As Guid?
		Get
			Return GetRowValue(Of Guid?)("ObjectKey")
		End Get
		Set(value As Guid?)
			' The name "Object" ties the key to the cached object of the [Object] property.
			SetRowValue(Of Guid?)("ObjectKey", value, "Object")
		End Set
	End Property


	<DisplayName("Objektkey"), Display(Name:="Objektkey", Description:="optinal key to related object", ShortName:="Objektkey", Prompt:="entsprechneds Objekt dazu (optional)", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True), EntityMemberMetadata(FieldName:="ObjectKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblObjectItems", PkFieldName:="Key"), Description("Feld: ObjectKey. optinal key to related object <caption=Objektkey> <fielduse=edit> <prompt=entsprechneds Objekt dazu (optional)> <sort=4>"), Editable(True), Browsable(True)>
	Public ReadOnly Property [Object] As DataRowObject
		Get
			' Returns Nothing without caching if Manager, its Application or the PartsManager is
			' missing; otherwise searches ObjectItems by Key. A failed search leaves the cache
			' empty and is repeated on the next read. The result is typed only as DataRowObject.
			If GetRelObject(Of DataRowObject)("Object") Is Nothing Then If Manager Is Nothing OrElse Manager.Application Is Nothing OrElse Manager.Application.PartsManager Is Nothing Then Return Nothing Else SetRelObject("Object", Manager.Application.PartsManager.ObjectItems.FindItem("Key", Me.ObjectKey))
			Return GetRelObject(Of DataRowObject)("Object")
		End Get
	End Property

	''' <summary>
	''' Stored as text of at most 25 characters, unlike the Integer ItemAmount above and the
	''' Integer? Amount of DispoShortDetail, so copying between them needs a conversion; null reads
	''' as "".
	''' </summary>
	<DisplayName("Anzahl"), Display(Name:="Anzahl", Description:="Nbr Amount min. 1", ShortName:="Anzahl", Prompt:="Anzahl (mind. 1)", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True), Description("Feld: Amount. Nbr Amount min. 1 <caption=Anzahl> <fielduse=mand> <prompt=Anzahl (mind. 1)> <sort=5>"), Editable(True), [Required], Browsable(True), EntityMemberMetadata(FieldName:="Amount", Usage:=Usage.Mandatory, MaxLength:=25)>
	Public Property [Amount] As String
		Get
			Return GetRowValue(Of String)("Amount", "")
		End Get
		Set(value As String)
			SetRowValue(Of String)("Amount", value)
		End Set
	End Property

	<DisplayName("Aenderungsdatum"), Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=False), EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View, Format:="g", NoSearch:=True, NoFilter:=True), Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <nosearch> <nofilter> <format=g> <sort=7>"), Editable(False), Browsable(True)>
	Public ReadOnly Property DateEdited As Date
		Get
			' Not nullable: a null column returns the fixed date built here, unlike
			' DispoShortDetail.DateEdited, which returns Nothing.
			Return GetRowValue(Of Date)("DateEdited", New Date(1900, 1, 1, 0, 0, 0))
		End Get
	End Property

	<DisplayName("Erfasser"), Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=False), EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25, NoSearch:=True, NoFilter:=True), Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <nosearch> <nofilter> <sort=8>"), Editable(False), Browsable(True)>
	Public ReadOnly Property UserEdited As String
		Get
			' A null column reads as "sys".
			Return GetRowValue(Of String)("UserEdited", "sys")
		End Get
	End Property

#End Region

#Region "Obsolete - for VBScript compatibility"

	<Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!"), Browsable(False), [ReadOnly](True)>
	Public Overloads ReadOnly Property DispositionManager As DispositionManager
		Get
			' Returns the same object as Manager.
			Return Manager
		End Get
	End Property
#End Region

#Region "Custom code goes here..."

	<Browsable(True), [ReadOnly](True)>
	Public ReadOnly Property Myself() As DispoShortObject
		Get
			' Returns the row itself so a binding can use the whole object as a property value.
			Return Me
		End Get
	End Property

#End Region

End Class
