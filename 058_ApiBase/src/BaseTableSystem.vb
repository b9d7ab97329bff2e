' Defines the row classes for the units table and the text-variable table, plus a typed collection
' for the text variables. Each property reads or writes one column by field name through the
' inherited GetRowValue and SetRowValue. The attributes carry captions, sort order, length limits
' and key flags for the data layer and the UI. VarTexts is a Table of VarText rows tied to a
' BaseDataManager, and it can only be built through its Friend constructors. Both row classes
' return True from every validation and reference-data hook.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix.Data
Imports Gallanix.Dal

''' <summary>
''' Table for units & measurements
''' </summary>
<DisplayName("Masseinheiten")>
<Description("Tabelle: tblUnits. Table for units & measurements")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblUnits", DataTableName:="Units", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class Unit
	Inherits DataRowObject(Of BaseDataManager)

	''' <summary>
	''' Read-only primary key with no setter in this class. Its attributes hide it from grids,
	''' search and filtering, even though Editable is True.
	''' </summary>
	<DisplayName("Key")>
	<Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
	<Display(Order:=1, Name:="Key", ShortName:="Key", AutoGenerateField:=False, AutoGenerateFilter:=False)>
	<EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
	<Editable(True), Browsable(False)>
	Public ReadOnly Property Key As Guid
		Get
			Return GetRowValue(Of Guid)("Key")
		End Get
	End Property

	''' <summary>
	''' UCode is the only mandatory and unique field of a unit, limited to 8 characters, and
	''' ToString starts with it.
	''' </summary>
	<DisplayName("Einheit")>
	<Description("Feld: UCode. Kürzel der Mengeneinheit <caption=Einheit> <fielduse=mand> <prompt=Code für die Einheit> <sort=2>")>
	<Display(Order:=2, Name:="Einheit", ShortName:="Einheit", Description:="Kürzel der Mengeneinheit", Prompt:="Code für die Einheit", AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="UCode", Usage:=Usage.Mandatory, MaxLength:=8, IsUnique:=True)>
	<Editable(True), Required, Browsable(True)>
	Public Property UCode As String
		Get
			' Passes an empty string as the second argument to GetRowValue, while the NameD to
			' NameE getters pass none.
			Return GetRowValue(Of String)("UCode", "")
		End Get
		Set(value As String)
			SetRowValue(Of String)("UCode", value)
		End Set
	End Property

	''' <summary>
	''' NameD, NameF, NameI and NameE follow one pattern: an optional 25-character column per
	''' language, in sort order 3 to 6, each read without a second argument.
	''' </summary>
	<DisplayName("Name D")>
	<Description("Feld: NameD. Name Mengeneinheit <caption=Name D> <fielduse=edit> <prompt=Name Deutsch> <sort=3>")>
	<Display(Order:=3, Name:="Name D", ShortName:="Name D", Description:="Name Mengeneinheit", Prompt:="Name Deutsch", AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="NameD", Usage:=Usage.Edit, MaxLength:=25)>
	<Editable(True), Browsable(True)>
	Public Property NameD As String
		Get
			Return GetRowValue(Of String)("NameD")
		End Get
		Set(value As String)
			SetRowValue(Of String)("NameD", value)
		End Set
	End Property

	<DisplayName("Name F")>
	<Description("Feld: NameF. Name Mengeneinheit <caption=Name F> <fielduse=edit> <prompt=Name Französisch> <sort=4>")>
	<Display(Order:=4, Name:="Name F", ShortName:="Name F", Description:="Name Mengeneinheit", Prompt:="Name Französisch", AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="NameF", Usage:=Usage.Edit, MaxLength:=25)>
	<Editable(True), Browsable(True)>
	Public Property NameF As String
		Get
			Return GetRowValue(Of String)("NameF")
		End Get
		Set(value As String)
			SetRowValue(Of String)("NameF", value)
		End Set
	End Property

	<DisplayName("Name I")>
	<Description("Feld: NameI. Name Mengeneinheit <caption=Name I> <fielduse=edit> <prompt=Name Italienisch> <sort=5>")>
	<Display(Order:=5, Name:="Name I", ShortName:="Name I", Description:="Name Mengeneinheit", Prompt:="Name Italienisch", AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="NameI", Usage:=Usage.Edit, MaxLength:=25)>
	<Editable(True), Browsable(True)>
	Public Property NameI As String
		Get
			Return GetRowValue(Of String)("NameI")
		End Get
		Set(value As String)
			SetRowValue(Of String)("NameI", value)
		End Set
	End Property

	<DisplayName("Name E")>
	<Description("Feld: NameE. Name Mengeneinheit <caption=Name E> <fielduse=edit> <prompt=Name Englisch> <sort=6>")>
	<Display(Order:=6, Name:="Name E", ShortName:="Name E", Description:="Name Mengeneinheit", Prompt:="Name Englisch", AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="NameE", Usage:=Usage.Edit, MaxLength:=25)>
	<Editable(True), Browsable(True)>
	Public Property NameE As String
		Get
			Return GetRowValue(Of String)("NameE")
		End Get
		Set(value As String)
			SetRowValue(Of String)("NameE", value)
		End Set
	End Property

	''' <summary>
	''' DateEdited and UserEdited are view-only audit columns with no setter, so this class never
	''' writes them.
	''' </summary>
	<DisplayName("Aenderungsdatum")>
	<Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=8>")>
	<Display(Order:=8, Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)>
	<Editable(False), Browsable(True)>
	Public ReadOnly Property DateEdited As Date
		Get
			' Passes 1 January 1900 as the second argument to GetRowValue, in the same way UCode
			' passes an empty string.
			Return GetRowValue(Of Date)("DateEdited", New DateTime(1900, 1, 1))
		End Get
	End Property

	<DisplayName("Erfasser")>
	<Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=9>")>
	<Display(Order:=9, Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
	<Editable(False), Browsable(True)>
	Public ReadOnly Property UserEdited As String
		Get
			' Passes "sys" as the second argument to GetRowValue.
			Return GetRowValue(Of String)("UserEdited", "sys")
		End Get
	End Property

	''' <summary>
	''' Shadows the inherited member of the same name and only forwards to Manager. Because Obsolete
	''' is given False, callers get a compiler warning rather than an error.
	''' </summary>
	<Browsable(False), [ReadOnly](True)>
	<Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
			  "Please use the ""Manager"" property from now on!", False)>
	Public Shadows ReadOnly Property BaseDataManager() As BaseDataManager
		Get
			Return Me.Manager
		End Get
	End Property

	''' <summary>
	''' Returns the row object itself; since it is Browsable, binding and property-grid code can
	''' reach the whole row through a property.
	''' </summary>
	<Browsable(True), [ReadOnly](True)>
	Public ReadOnly Property Myself() As Unit
		Get
			Return Me
		End Get
	End Property

	''' <summary>
	''' Builds "code - German name". For UCode "kg" and NameD "Kilogramm" the result is "kg -
	''' Kilogramm". StringBuilder.Append adds nothing for Nothing, so a row without NameD gives "kg
	''' - ".
	''' </summary>
	Public Overrides Function ToString() As String
		With New Text.StringBuilder
			.Append(UCode)
			.Append(" - ")
			.Append(NameD)

			Return .ToString
		End With
	End Function

	''' <summary>
	''' Validating, DeleteReferenceData and SaveReferenceData all return True without inspecting any
	''' field. The Required and MaxLength attributes are the only constraints this class declares.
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
End Class


''' <summary>
''' Table for textual var used in the code
''' </summary>
<DisplayName("Codevariabeln")>
<Description("Tabelle: tblVarText. Textual var used on several places in the code")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblVarText", DataTableName:="VarText", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class VarTexts
	Inherits Table(Of VarText, BaseDataManager)

	''' <summary>
	''' All constructors are Friend and forward to the Table base constructor; this overload passes
	''' only the manager.
	''' </summary>
	Friend Sub New(ByVal manager As BaseDataManager)
		MyBase.New(manager)
	End Sub

	''' <summary>
	''' noLoadData is passed straight through to the base constructor.
	''' </summary>
	Friend Sub New(ByVal manager As BaseDataManager, ByVal noLoadData As Boolean)
		MyBase.New(manager, noLoadData)
	End Sub

	''' <summary>
	''' Passes Nothing as the second base argument and forwards the filter expression and the sort
	''' string unchanged.
	''' </summary>
	Friend Sub New(ByVal manager As BaseDataManager, ByVal filterExpression As String, ByVal sort As String)
		MyBase.New(manager, Nothing, filterExpression, sort)
	End Sub

	''' <summary>
	''' Same as the overload above, with an empty string as the sort.
	''' </summary>
	Friend Sub New(ByVal manager As BaseDataManager, ByVal filterExpression As String)
		MyBase.New(manager, Nothing, filterExpression, "")
	End Sub

	''' <summary>
	''' Builds the table from a delegate that yields VarText items, passing the sort string and
	''' sourceList on to the base.
	''' </summary>
	Friend Sub New(ByVal manager As BaseDataManager, ByVal getList As Func(Of IEnumerable(Of VarText)), ByVal sort As String, ByVal sourceList As VarTexts)
		MyBase.New(manager, getList, sort, sourceList)
	End Sub

	''' <summary>
	''' Same as the previous overload, with an empty string as the sort.
	''' </summary>
	Friend Sub New(ByVal manager As BaseDataManager, ByVal getList As Func(Of IEnumerable(Of VarText)), ByVal sourceList As VarTexts)
		MyBase.New(manager, getList, "", sourceList)
	End Sub

	<Browsable(False), [ReadOnly](True)>
	<Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
			  "Please use the ""Manager"" property from now on!", False)>
	Public Shadows ReadOnly Property BaseDataManager() As BaseDataManager
		Get
			Return Me.Manager
		End Get
	End Property

	''' <summary>
	''' Linear search over the items in the table. An empty table returns Nothing at once; otherwise
	''' the first row whose Key equals the given Guid is returned, or Nothing when none matches.
	''' Overloads adds this signature next to any inherited ItemByPk.
	''' </summary>
	Public Overloads Function ItemByPk(key As Guid) As VarText
		If Count <= 0 Then Return Nothing

		' Object.Equals compares the boxed Guids by value, so two separately created Guid
		' instances with the same bits match.
		Return Me.Where(Function(itm) Object.Equals(itm.Key, key)).FirstOrDefault
	End Function
End Class

''' <summary>
''' Table for textual var used in the code
''' </summary>
<DisplayName("Codevariabeln")>
<Description("Tabelle: tblVarText. Textual var used on several places in the code")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblVarText", DataTableName:="VarText", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class VarText
	Inherits DataRowObject(Of BaseDataManager)

	<DisplayName("Key")>
	<Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
	<Display(Order:=1, Name:="Key", ShortName:="Key", AutoGenerateField:=False, AutoGenerateFilter:=False)>
	<EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
	<Editable(True), Browsable(False)>
	Public ReadOnly Property Key As Guid
		Get
			Return GetRowValue(Of Guid)("Key")
		End Get
	End Property

	''' <summary>
	''' VarName is mandatory and limited to 15 characters, and ToString returns it. Unlike UCode, it
	''' is not flagged as unique.
	''' </summary>
	<DisplayName("Variabelname")>
	<Description("Feld: VarName. Varname used in code to keep it <caption=Variabelname> <fielduse=mand> <prompt=Name der Variabeln> <sort=2>")>
	<Display(Order:=2, Name:="Variabelname", ShortName:="Variabelname", Description:="Varname used in code to keep it", Prompt:="Name der Variabeln", AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="VarName", Usage:=Usage.Mandatory, MaxLength:=15)>
	<Editable(True), Required, Browsable(True)>
	Public Property VarName As String
		Get
			Return GetRowValue(Of String)("VarName", "")
		End Get
		Set(value As String)
			SetRowValue(Of String)("VarName", value)
		End Set
	End Property

	''' <summary>
	''' The Display attribute gives no Name here, so the DisplayName above is the only caption
	''' declared. The description asks for a leading $, and the setter stores the value exactly as
	''' given.
	''' </summary>
	<DisplayName("VarAbrev")>
	<Description("Feld: VarAbrev. Abrev always with $ in front <captionkurzname=> <fielduse=mand> <prompt=Abkürzung des Variabelnamens> <sort=3>")>
	<Display(Order:=3, Description:="Abrev always with $ in front", Prompt:="Abkürzung des Variabelnamens", AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="VarAbrev", MaxLength:=15, Usage:=Usage.Mandatory)>
	<Editable(True), Browsable(True), Required>
	Public Property VarAbrev As String
		Get
			' No second argument is passed, unlike in the VarName getter.
			Return GetRowValue(Of String)("VarAbrev")
		End Get
		Set(value As String)
			SetRowValue(Of String)("VarAbrev", value)
		End Set
	End Property

	''' <summary>
	''' Desc holds the free text of the variable, up to 2000 characters.
	''' </summary>
	<DisplayName("Inhalt")>
	<Description("Feld: Desc. Description of the var used <caption=Inhalt> <fielduse=edit> <prompt=Unhalt der Variabeln> <sort=4>")>
	<Display(Order:=4, Name:="Inhalt", ShortName:="Inhalt", Description:="Description of the var used", Prompt:="Unhalt der Variabeln", AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="Desc", Usage:=Usage.Edit, MaxLength:=2000)>
	<Editable(True), Browsable(True)>
	Public Property Desc As String
		Get
			Return GetRowValue(Of String)("Desc")
		End Get
		Set(value As String)
			SetRowValue(Of String)("Desc", value)
		End Set
	End Property

	''' <summary>
	''' Audit columns as in Unit: read-only here, in sort order 6 and 7, with the same 1900-01-01
	''' and "sys" second arguments.
	''' </summary>
	<DisplayName("Aenderungsdatum")>
	<Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=6>")>
	<Display(Order:=6, Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)>
	<Editable(False), Browsable(True)>
	Public ReadOnly Property DateEdited As Date
		Get
			Return GetRowValue(Of Date)("DateEdited", New DateTime(1900, 1, 1))
		End Get
	End Property

	<DisplayName("Erfasser")>
	<Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=7>")>
	<Display(Order:=7, Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
	<Editable(False), Browsable(True)>
	Public ReadOnly Property UserEdited As String
		Get
			Return GetRowValue(Of String)("UserEdited", "sys")
		End Get
	End Property

	<Browsable(False), [ReadOnly](True)>
	<Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
			  "Please use the ""Manager"" property from now on!", False)>
	Public Shadows ReadOnly Property BaseDataManager() As BaseDataManager
		Get
			Return Me.Manager
		End Get
	End Property

	<Browsable(True), [ReadOnly](True)>
	Public ReadOnly Property Myself() As VarText
		Get
			Return Me
		End Get
	End Property

	''' <summary>
	''' Returns the variable name alone, as read by the VarName getter with its empty-string second
	''' argument.
	''' </summary>
	Public Overrides Function ToString() As String
		Return VarName
	End Function

	''' <summary>
	''' As in Unit, the three hooks return True unconditionally, so none of them stops a save or
	''' delete from inside this class.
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
End Class
