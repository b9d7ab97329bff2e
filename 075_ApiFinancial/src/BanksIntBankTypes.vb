' Maps the tblIntBankTypes table to an entity class, IntBankType, and a collection class,
' IntBankTypes, that holds those rows for a FinancialManager. IntBankType reads and writes named
' columns through GetRowValue and SetRowValue. Each IntBankType also builds an IntBanks collection
' bound to itself and its manager on first use, then caches it. The collection's constructors only
' forward the filter, sort, list-producing delegate or source list to the Table base. ItemByPk
' searches the rows the collection already enumerates.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations

Imports Ixtelix.Data
Imports Gallanix.Dal

''' <summary>
''' Tabelle: tblIntBankTypes. Internal types of Banks like Bank, Post and other ones
''' </summary>
<DisplayName("Banktypen")>
<Description("Tabelle: tblIntBankTypes. Internal types of Banks like Bank, Post and other ones")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblIntBankTypes", DataTableName:="IntBankTypes", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class IntBankType
	Inherits DataRowObject(Of FinancialManager)

#Region "Constructor"

#End Region

#Region "Custom Code (it will not be changed by SmartCodeGenerator)"

  ''' <summary>
  ''' The text of a bank type is its Name column value, read through the Name property below, so it
  ''' follows any change made through that property's setter.
  ''' </summary>
  Public Overrides Function ToString() As String
		Return Me.Name
	End Function

	''' <summary>
		''' Diese Funktion sollte die Plausibilitäts-Prüfungen der Properties enthalten
		''' und die Funktion hier sollte nur dann einen Wert <b>True</b> liefern, wenn alles in Ordnung ist
		''' und die Validierung damit erfolgreich war.
	''' </summary>
	Protected Overrides Function Validating() As Boolean
    		' Accepts every row without any check, so limits declared in the metadata, such as the
    		' MaxLength of 25 on Name, are not tested in this override.
    		Return True
    	End Function
  
  ''' <summary>
  ''' Returns True without doing any work, so no dependent rows, such as the related IntBanks, are
  ''' removed from this override.
  ''' </summary>
  Protected Overrides Function DeleteReferenceData() As Boolean
    Return True
  End Function
  
  ''' <summary>
  ''' Returns True without doing any work, so the related IntBanks collection is not saved from this
  ''' override.
  ''' </summary>
  Protected Overrides Function SaveReferenceData() As Boolean
    Return True
  End Function
	
#End Region

#Region "Relations(Of ...)"
	<Browsable(False)>
	<DisplayName("Interne Banken")>
	Public ReadOnly Property IntBanks As IntBanks
		Get
			' On the first read, this builds an IntBanks collection for this manager and this row
			' and stores it under the key "IntBanks". Later reads find the stored object and skip
			' construction, so callers share one instance per row unless the stored object is
			' replaced.
			If GetRelObject(Of IntBanks)("IntBanks") Is Nothing Then
				SetRelObject("IntBanks", New IntBanks(Manager, Me))
			End If
			' Reads back from the store instead of a local variable. The key string must match the
			' one passed to SetRelObject, or the getter returns Nothing after creating the
			' collection.
			Return GetRelObject(Of IntBanks)("IntBanks")
		End Get
	End Property

#End Region

#Region "Properties(Of ...)"

#Region "Primary Key"
	''' <summary>
	''' Feld: Key. <caption=Key> <fielduse=hidden> <prompt=Key> <sort=1>
	''' </summary>
	<EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, IsPrimaryKey:=True, NoSearch:=True, NoFilter:=True)>
	<DisplayName("Key")>
	<Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=Key> <sort=1>")>
	<Display(Name:="Key", ShortName:="Key", Prompt:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
	<Editable(True)>
	<Browsable(False)>
	Public ReadOnly Property Key() As Guid
		Get
			' Key has no setter, so this class only reads the primary key from the row and never
			' assigns it.
			Return GetRowValue(Of Guid)("Key")
		End Get
	End Property

#End Region

#Region "Unique-Key(s)"
 #End Region  

 #Region "Normal Fields"

   #Region "Field: Name"
	''' <summary>
	''' Feld: Name. <caption=Banktyp> <fielduse=edit> <prompt=Typ (bank, Post, etc.)> <sort=2>
	''' </summary>
 	<EntityMemberMetadata(FieldName:="Name", Usage:=Usage.Edit, MaxLength:=25)>
  <DisplayName("Banktyp")>
	<Description("Feld: Name. <caption=Banktyp> <fielduse=edit> <prompt=Typ (bank, Post, etc.)> <sort=2>")>
	<Display(Name:="Banktyp", ShortName:="Banktyp", Prompt:="Typ (bank, Post, etc.)", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<Editable(True)>
	<Browsable(True)>
	Public Property Name() As String
		Get
			' Passes a second argument to GetRowValue, as DateEdited and UserEdited do, while Desc
			' and Comment pass none.
			Return Me.GetRowValue(Of String)("Name", "")
		End Get
		Set(Value As String)
			Me.SetRowValue(Of String)("Name", Value)
    	End Set
	End Property 
   #End Region  

   #Region "Field: Desc"
	''' <summary>
	''' Feld: Desc. <caption=Beschreibung> <fielduse=edit> <prompt=Beschreibung> <sort=3>
	''' </summary>
 	<EntityMemberMetadata(FieldName:="Desc", Usage:=Usage.Edit, MaxLength:=2000)>
  <DisplayName("Beschreibung")>
	<Description("Feld: Desc. <caption=Beschreibung> <fielduse=edit> <prompt=Beschreibung> <sort=3>")>
	<Display(Name:="Beschreibung", ShortName:="Beschreibung", Prompt:="Beschreibung", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<Editable(True)>
	<Browsable(True)>
	Public Property Desc() As String
		Get
			Return Me.GetRowValue(Of String)("Desc")
		End Get
		Set(Value As String)
			Me.SetRowValue(Of String)("Desc", Value)
    	End Set
	End Property 
   #End Region  

   #Region "Field: Comment"
	''' <summary>
	''' Feld: Comment. <caption=Kommentar> <fielduse=edit> <prompt=Kommentar> <sort=4>
	''' </summary>
 	<EntityMemberMetadata(FieldName:="Comment", Usage:=Usage.Edit, MaxLength:=100)>
  <DisplayName("Kommentar")>
	<Description("Feld: Comment. <caption=Kommentar> <fielduse=edit> <prompt=Kommentar> <sort=4>")>
	<Display(Name:="Kommentar", ShortName:="Kommentar", Prompt:="Kommentar", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<Editable(True)>
	<Browsable(True)>
	Public Property Comment() As String
		Get
			Return Me.GetRowValue(Of String)("Comment")
		End Get
		Set(Value As String)
			Me.SetRowValue(Of String)("Comment", Value)
    	End Set
	End Property 
   #End Region  

 #End Region

 #Region "References"

 #End Region

 #Region "Optional Fields"

   #Region "Field: DateEdited"
	''' <summary>
	''' Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=6>
	''' </summary>
 	<EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)>
  <DisplayName("Aenderungsdatum")>
	<Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=6>")>
	<Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<Editable(False)>
	<Browsable(True)>
	Public ReadOnly Property DateEdited() As DateTime
		Get
			' DateEdited and UserEdited have no setter and carry Editable(False), so this class
			' offers no way to write them. The DateTime built here is passed as the second
			' GetRowValue argument.
			Return Me.GetRowValue(Of DateTime)("DateEdited", New DateTime(1900, 1, 1))
		End Get
	End Property 
   #End Region  

   #Region "Field: UserEdited"
	''' <summary>
	''' Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=7>
	''' </summary>
 	<EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
  <DisplayName("Erfasser")>
	<Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=7>")>
	<Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<Editable(False)>
	<Browsable(True)>
	Public ReadOnly Property UserEdited() As String
		Get
			' The "sys" string is passed to GetRowValue as the second argument, in the same way
			' Name and DateEdited pass theirs.
			Return Me.GetRowValue(Of String)("UserEdited", "sys")
		End Get
	End Property 
   #End Region  

 #End Region

 #Region "Other Fields"

 #End Region

#End Region

#Region "Helper-Properties (they will not be changed by SmartCodeGenerator)"
	''' <summary>
	''' Obsolete with its error flag set to False, so callers still compile, with a warning. The
	''' property returns the same object as the base Manager property.
	''' </summary>
	<Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" + vbNewLine +
					"Please use the ""Manager"" property from now on!", False)>
	<Browsable(False), [ReadOnly](True)>
	Public ReadOnly Property FinancialManager() As FinancialManager
		Get
			Return Manager
		End Get
	End Property

	''' <summary>
	''' Exposes the row object itself as a read-only property.
	''' </summary>
	<Browsable(True), [ReadOnly](True)>
	Public ReadOnly Property Myself As IntBankType
		Get
			Return Me
		End Get
	End Property

#End Region

End Class
''' <summary>
''' Tabelle: tblIntBankTypes. Internal types of Banks like Bank, Post and other ones
''' </summary>
<DisplayName("Banktypen")>
<Description("Tabelle: tblIntBankTypes. Internal types of Banks like Bank, Post and other ones")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblIntBankTypes", DataTableName:="IntBankTypes", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class IntBankTypes
	Inherits Table(Of IntBankType, FinancialManager)

#Region "Constructor"
	''' <summary>
	''' The constructors are Friend, so only code in this assembly can create the collection.
	''' </summary>
	Friend Sub New(manager As FinancialManager)
		MyBase.New(manager)
  End Sub	
  
  Friend Sub New(manager As FinancialManager, noLoadData As Boolean)
    MyBase.New(manager, noLoadData)
	End Sub	
	
  Friend Sub New(manager As FinancialManager, filterExpression As String, sort As String)
    ' Passes Nothing as the list-producing delegate, so the base works from the filter expression.
    ' The overload below sends an empty sort.
    MyBase.New(manager, Nothing, filterExpression, sort)
	End Sub	
  
  Friend Sub New(manager As FinancialManager, filterExpression As String)
    MyBase.New(manager, Nothing, filterExpression, "")
	End Sub	
    
  ''' <summary>
  ''' Takes a delegate that yields the rows, plus a source collection, instead of a filter
  ''' expression. The next overload sends an empty sort.
  ''' </summary>
  Friend Sub New(manager As FinancialManager, getList As System.Func(Of System.Collections.Generic.IEnumerable(Of IntBankType)), sort As String, sourceList As IntBankTypes)
    MyBase.New(manager, getList, sort, sourceList)
	End Sub	
  
  Friend Sub New(manager As FinancialManager, getList As System.Func(Of System.Collections.Generic.IEnumerable(Of IntBankType)), sourceList As IntBankTypes)
    MyBase.New(manager, getList, "", sourceList)
	End Sub
  
#End Region

#Region "Custom Code (it will not be changed by SmartCodeGenerator)"

#End Region

#Region "Helper-Properties (they will not be changed by SmartCodeGenerator)"
	<Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" + vbNewLine +
					"Please use the ""Manager"" property from now on!", False)>
	<Browsable(False), [ReadOnly](True)>
	Public ReadOnly Property FinancialManager() As FinancialManager
		Get
			Return Manager
		End Get
	End Property

#End Region

#Region "New(Of ...)"

#End Region

#Region "ItemByPk (primary key)"
	''' <summary>
	''' Scans the rows in order. Object.Equals boxes both Guids and compares their values, so the
	''' first row whose Key matches is returned, or Nothing when none matches.
	''' </summary>
	Public Function ItemByPk(key As Guid) As IntBankType
		Return Me.FirstOrDefault(Function(itm) Object.Equals(itm.Key, key))
	End Function

#End Region

#Region "ItemBy ... (unique keys)"

#End Region

End Class
