Imports Ixtelix.Data
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations

'''<summary>
'''Tabelle: tblBrowserdefinitions. Table for keeping the filds shown/hidden in the different browsers
'''</summary>
<DisplayName("Browserdefinitions"),
	Description("Tabelle: tblBrowserdefinitions. Table for keeping the filds shown/hidden in the different browsers"),
	Ixtelix.Data.GridEditable(True),
	EntityClassMetadata(TableName:="tblBrowserdefinitions", DataTableName:="Browserdefinitions", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class Browserdefinition
	Inherits DataRowObject(Of AppSettingsManager)

	''' <summary>
	''' Überschreibt ToString()
	''' </summary>
	Public Overrides Function ToString() As String
		' Shows the browser name, an empty string when the column is null.
		Return BrowserScrName
	End Function

	''' <summary>
	''' Wird vor dem Speichern aufgerufen. True ermoeglicht das Speichern.
	''' </summary>
	Protected Overrides Function Validating() As Boolean
		' Always True, so no validation ever blocks a save of this entity.
		Return True
	End Function

	''' <summary>
	''' Wird vor dem Löschen aufgerufen. True ermoeglicht das Loeschen.
	''' </summary>
	Protected Overrides Function DeleteReferenceData() As Boolean
		' Always True; deleting never touches or checks reference data here.
		Return True
	End Function

	''' <summary>
	''' Wird vor dem Speichern aufgerufen. True ermoeglicht das Speichern.
	''' </summary>
	Protected Overrides Function SaveReferenceData() As Boolean
		' Always True; saving writes no reference data.
		Return True
	End Function


	'''<summary>
	'''Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>
	'''</summary>
	<DisplayName("Key"), Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
	<Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
	<EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, IsPrimaryKey:=True, NoSearch:=True, NoFilter:=True)>
	<Editable(True), Browsable(False)>
	Public ReadOnly Property Key() As Guid
		Get
			' Primary key of tblBrowserdefinitions. It is read-only here, so it is set by the data
			' layer, not through this entity.
			Return GetRowValue(Of Guid)("Key")
		End Get
	End Property

	'''<summary>
	'''Feld: BrowserScrName. <caption=Name des Browsers & Tab> <fielduse=edit> <prompt=Welcher Browser e.g Tabelle> <sort=2>
	'''</summary>
	<DisplayName("Name des Browsers & Tab"), Description("Feld: BrowserScrName. <caption=Name des Browsers & Tab> <fielduse=edit> <prompt=Welcher Browser e.g Tabelle> <sort=2>")>
	<Display(Name:="Name des Browsers & Tab", ShortName:="Name des Browsers & Tab", Prompt:="Welcher Browser e.g Tabelle", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="BrowserScrName", Usage:=Usage.Edit, MaxLength:=25)>
	<Editable(True), Browsable(True)>
	Public Property BrowserScrName() As String
		Get
			' A null column reads as an empty string; writes are limited to 25 characters by the
			' metadata.
			Return GetRowValue(Of String)("BrowserScrName", "")
		End Get
		Set(ByVal Value As String)
			SetRowValue(Of String)("BrowserScrName", Value)
		End Set
	End Property

	'''<summary>
	'''Feld: FieldsShown. Fields to be shown <caption=Felder anzeigen ",getrennt"> <fielduse=edit> <prompt=Welche Felder angezeigt werden sollen> <sort=3>
	'''</summary>
	<DisplayName("Felder anzeigen "",getrennt"""), Description("Feld: FieldsShown. Fields to be shown <caption=Felder anzeigen "",getrennt""> <fielduse=edit> <prompt=Welche Felder angezeigt werden sollen> <sort=3>")>
	<Display(Name:="Felder anzeigen "",getrennt""", Description:="Fields to be shown", ShortName:="Felder anzeigen "",getrennt""", Prompt:="Welche Felder angezeigt werden sollen", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="FieldsShown", Usage:=Usage.Edit, MaxLength:=2000)>
	<Editable(True), Browsable(True)>
	Public Property FieldsShown() As String
		Get
			' A comma-separated field list of up to 2000 characters. Unlike BrowserScrName, no
			' fallback is given for a null column.
			Return GetRowValue(Of String)("FieldsShown")
		End Get
		Set(ByVal Value As String)
			SetRowValue(Of String)("FieldsShown", Value)
		End Set
	End Property

	'''<summary>
	'''Feld: FieldsHidden. Fields not to be shown <caption=Felder nicht anzeigen ",getrennt"> <fielduse=edit> <prompt=Welche Felder nicht angezeigt werden sollen> <sort=4>
	'''</summary>
	<DisplayName("Felder nicht anzeigen "",getrennt"""), Description("Feld: FieldsHidden. Fields not to be shown <caption=Felder nicht anzeigen "",getrennt""> <fielduse=edit> <prompt=Welche Felder nicht angezeigt werden sollen> <sort=4>")>
	<Display(Name:="Felder nicht anzeigen "",getrennt""", Description:="Fields not to be shown", ShortName:="Felder nicht anzeigen "",getrennt""", Prompt:="Welche Felder nicht angezeigt werden sollen", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="FieldsHidden", Usage:=Usage.Edit, MaxLength:=2000)>
	<Editable(True), Browsable(True)>
	Public Property FieldsHidden() As String
		Get
			' A comma-separated list of hidden fields of up to 2000 characters; no null fallback
			' is given.
			Return GetRowValue(Of String)("FieldsHidden")
		End Get
		Set(ByVal Value As String)
			SetRowValue(Of String)("FieldsHidden", Value)
		End Set
	End Property

	'''<summary>
	'''Feld: FieldTabbed. If field is in the tab order <caption=In TAB-Order ",getrennt"> <fielduse=edit> <prompt=Feld in TAB-Order berücksichtigt> <sort=5>
	'''</summary>
	<DisplayName("In TAB-Order "",getrennt"""), Description("Feld: FieldTabbed. If field is in the tab order <caption=In TAB-Order "",getrennt""> <fielduse=edit> <prompt=Feld in TAB-Order berücksichtigt> <sort=5>")>
	<Display(Name:="In TAB-Order "",getrennt""", Description:="If field is in the tab order", ShortName:="In TAB-Order "",getrennt""", Prompt:="Feld in TAB-Order berücksichtigt", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="FieldTabbed", Usage:=Usage.Edit, MaxLength:=2000)>
	<Editable(True), Browsable(True)>
	Public Property FieldTabbed() As String
		Get
			' A comma-separated list of fields in the tab order of up to 2000 characters; no null
			' fallback is given.
			Return GetRowValue(Of String)("FieldTabbed")
		End Get
		Set(ByVal Value As String)
			SetRowValue(Of String)("FieldTabbed", Value)
		End Set
	End Property

	'''<summary>
	'''Feld: Default. True if default definition <caption=Ja, wenn default Definition> <fielduse=edit> <prompt=Ob Datensatz für Defaultanzeige> <sort=6>
	'''</summary>
	<DisplayName("Ja, wenn default Definition"), Description("Feld: Default. True if default definition <caption=Ja, wenn default Definition> <fielduse=edit> <prompt=Ob Datensatz für Defaultanzeige> <sort=6>")>
	<Display(Name:="Ja, wenn default Definition", Description:="True if default definition", ShortName:="Ja, wenn default Definition", Prompt:="Ob Datensatz für Defaultanzeige", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="Default", Usage:=Usage.Edit)>
	<Editable(True), Browsable(True)>
	Public Property [Default]() As Boolean
		Get
			' A null column reads as False, so a row counts as the default definition only when
			' the column is explicitly true.
			Return GetRowValue(Of Boolean)("Default", False)
		End Get
		Set(ByVal Value As Boolean)
			SetRowValue(Of Boolean)("Default", Value)
		End Set
	End Property

	'''<summary>
	'''Feld: User. Name of user = if 0 then global <caption=Name of user definition> <fielduse=edit> <prompt=Definition für bestimmten Benutzer> <sort=7>
	'''</summary>
	<DisplayName("Name of user definition"), Description("Feld: User. Name of user = if 0 then global <caption=Name of user definition> <fielduse=edit> <prompt=Definition für bestimmten Benutzer> <sort=7>")>
	<Display(Name:="Name of user definition", Description:="Name of user = if 0 then global", ShortName:="Name of user definition", Prompt:="Definition für bestimmten Benutzer", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="User", Usage:=Usage.Edit, MaxLength:=25)>
	<Editable(True), Browsable(True)>
	Public Property [User]() As String
		Get
			' A null column reads as an empty string; at most 25 characters.
			Return GetRowValue(Of String)("User", "")
		End Get
		Set(ByVal Value As String)
			SetRowValue(Of String)("User", Value)
		End Set
	End Property

	'''<summary>
	'''Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=8>
	'''</summary>
	<DisplayName("Aenderungsdatum"), Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=8>")>
	<Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)>
	<Editable(False), Browsable(True)>
	Public ReadOnly Property DateEdited() As Date
		Get
			' A null column reads as 1900-01-01 00:00, so a row that was never edited shows that
			' date rather than failing.
			Return GetRowValue(Of Date)("DateEdited", New Date(1900, 1, 1, 0, 0, 0))
		End Get
	End Property

	'''<summary>
	'''Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=9>
	'''</summary>
	<DisplayName("Erfasser"), Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=9>")>
	<Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=9, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
	<Editable(False), Browsable(True)>
	Public ReadOnly Property UserEdited() As String
		Get
			' A null column reads as "sys". Not editable here, so it is maintained outside this
			' entity.
			Return GetRowValue(Of String)("UserEdited", "sys")
		End Get
	End Property

	''' <summary>
	''' Provides access to the <see cref="AppSettingsManager"/> that contains this instance.
	''' </summary>
	<Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False), Browsable(False), [ReadOnly](True)>
	Public Overloads ReadOnly Property AppSettingsManager() As AppSettingsManager
		Get
			' Kept only as an alias of Manager; the non-error Obsolete flag means existing callers
			' still compile.
			Return Manager
		End Get
	End Property

	''' <summary>
	''' Give access to the myself object as Api.AppSettings.Browserdefinition. 
	''' Enables you to use additional functions or methods from the entity class in the binding of the related bindingsource.
	''' </summary>
	<Browsable(True), [ReadOnly](True)>
	Public ReadOnly Property Myself As Browserdefinition
		Get
			' Returns this instance so a binding path can reach entity methods through the
			' BindingSource.
			Return Me
		End Get
	End Property

End Class
