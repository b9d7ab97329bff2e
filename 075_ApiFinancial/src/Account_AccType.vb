' Maps rows of the tblAccType table to AccType objects and gathers them in the AccTypes
' collection, built on the DataRowObject and Table base classes with a FinancialManager as their
' manager. Each field property reads and writes its column by name through GetRowValue and
' SetRowValue. Attributes on each property supply captions, order, lengths and the primary-key
' flag for grids and filters. An AccType hands out its accounts as a lazily created Accounts
' collection filtered on its own Key. AccTypes finds a row by primary key among the items it
' holds.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations

Imports Ixtelix.Data
Imports Gallanix.Dal


''' <summary>
''' Tabelle: tblAccType. Table for definition of the different types off accounts
'''</summary>
<DisplayName("Kontentypen")>
<Description("Tabelle: tblAccType. Table for definition of the different types off accounts")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblAccType", DataTableName:="AccType", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class AccType
  Inherits DataRowObject(Of FinancialManager)

#Region " Read only Properties "
  ''' <summary>
  ''' Shows the long type name, so a row displayed as text reads as its AccType column, or as the ""
  ''' default that the getter passes.
  ''' </summary>
  Public Overrides Function ToString() As String
    Return Me.[AccountType]
  End Function

  ''' <summary>
  ''' Kept only as an alias of Manager; the Obsolete attribute makes any caller get a build warning
  ''' that points to Manager.
  ''' </summary>
  <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & ControlChars.CrLf & "Please use the ""Manager"" property from now on!")>
  <Browsable(False)>
  <[ReadOnly](True)>
  Public ReadOnly Property FinancialManager() As FinancialManager
    Get
      Return Me.Manager
    End Get
  End Property

  ''' <summary>
  ''' Returns the row object itself; because it is Browsable, a binding or grid column can refer to
  ''' the whole AccType rather than one field.
  ''' </summary>
  <Browsable(True)>
  <[ReadOnly](True)>
  Public ReadOnly Property Myself() As AccType
    Get
      Return Me
    End Get
  End Property
#End Region

#Region "   Overrides "
  ''' <summary>
  ''' Validierung des Datensatze. Abgeleitete Klassen können diese Funktion überschreiben.
  ''' </summary>
  ''' <returns> True, wenn der Datensatz (Felder alle in Ordnung, ...) gespeichert werden kann. </returns>
  Protected Overrides Function Validating() As Boolean
    ' Returns True without looking at any field, so every AccType passes validation; the MaxLength
    ' values in the metadata are not checked here.
    Return True
  End Function

  ''' <summary>
  ''' Funktion zum löschen von referenziellen Daten
  ''' </summary>
  ''' <returns>True, wenn der Löschvorgang erfolgreich war</returns>
  Protected Overrides Function DeleteReferenceData() As Boolean
    ' Removes nothing, including the rows reachable through the Accounts property, and always
    ' reports success.
    Return True
  End Function

  ''' <summary>
  ''' Speichert alle Beziehungen zu anderen Tabellen
  ''' </summary>
  ''' <returns>True, wenn das Speichern erfolgreich war.</returns>
  Protected Overrides Function SaveReferenceData() As Boolean
    ' Reports success without saving anything, so changes made through the Accounts collection are
    ' not written by this method.
    Return True
  End Function

#End Region

#Region " Relations "
  <DisplayName("Konten")>
  <Browsable(False)>
  Public ReadOnly Property Accounts() As Accounts
    Get
      ' The collection is created only on first access and cached under the relation name
      ' "Accounts"; later reads find it there and reuse it.
      If Me.GetRelObject(Of Accounts)("Accounts") Is Nothing Then
        ' The Accounts constructor that takes an AccType filters on [AccTypeKey] equal to this Key
        ' and stores this row as parent, so accounts inserted into it get this type's key.
        Me.SetRelObject("Accounts", New Accounts(Me.Manager, Me))
      End If
      ' Read back from the relation store rather than from a local, so callers always receive the
      ' cached instance.
      Return Me.GetRelObject(Of Accounts)("Accounts")
    End Get
  End Property

#End Region

#Region " Fields "
  <DisplayName("Key")>
  <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
  <Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
  <Editable(True)>
  <Browsable(False)>
  Public ReadOnly Property Key() As Guid
    Get
      ' Primary key used by ItemByPk and by the Accounts filter; there is no setter, so it cannot
      ' be changed through this property.
      Return Me.GetRowValue(Of Guid)("Key")
    End Get
  End Property

  <DisplayName("Kontotyp")>
  <Description("Feld: AccType. <caption=Kontotyp> <fielduse=edit> <prompt=Type des Kontos (Aktiv, Ertrag, Kst)> <sort=2>")>
  <Display(Name:="Kontotyp", ShortName:="Kontotyp", Prompt:="Type des Kontos (Aktiv, Ertrag, Kst)", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="AccType", Usage:=Usage.Edit, MaxLength:=50)>
  <Editable(True)>
  <Browsable(True)>
  Public Property AccountType() As String
    Get
      ' Passes "" as the default value for an empty column, which is also what ToString returns in
      ' that case.
      Return Me.GetRowValue(Of String)("AccType", "")
    End Get
    Set(value As String)
      ' No length check here; the MaxLength of 50 in the metadata is not enforced by this setter.
      Me.SetRowValue(Of String)("AccType", value)
    End Set
  End Property

  <DisplayName("Kontotyp kurz")>
  <Description("Feld: AccTypeShort. <caption=Kontotyp kurz> <fielduse=edit> <prompt=Kurzbezeichnung des Kontos (Aktiv, Ertrag, Kst)> <sort=3>")>
  <Display(Name:="Kontotyp kurz", ShortName:="Kontotyp kurz", Prompt:="Kurzbezeichnung des Kontos (Aktiv, Ertrag, Kst)", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="AccTypeShort", Usage:=Usage.Edit, MaxLength:=25)>
  <Editable(True)>
  <Browsable(True)>
  Public Property AccTypeShort() As String
    Get
      ' No default is given here, unlike AccountType, yet an empty field comes back as "" too.
      Return Me.GetRowValue(Of String)("AccTypeShort")
    End Get
    Set(value As String)
      Me.SetRowValue(Of String)("AccTypeShort", value)
    End Set
  End Property

  <DisplayName("Kategorie/Art")>
  <Description("Feld: AccCategory. Kategorie oder Art des Kontotyps: 0=Bilanz/Erfolg, 1=Kst/Ktr/Projekt <caption=Kategorie/Art> <fielduse=edit> <prompt=Art des Typs Bilanz/Erfolg oder Kst/Ktr/Projekt> <sort=4>")>
  <Display(Name:="Kategorie/Art", Description:="Kategorie oder Art des Kontotyps: 0=Bilanz/Erfolg, 1=Kst/Ktr/Projekt", ShortName:="Kategorie/Art", Prompt:="Art des Typs Bilanz/Erfolg oder Kst/Ktr/Projekt", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="AccCategory", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property AccCategory() As Integer
    Get
      ' Per the field description 0 stands for balance/income and 1 for cost center/cost
      ' unit/project; 0 is the default, and the setter accepts any Integer with no range check.
      Return Me.GetRowValue(Of Integer)("AccCategory", 0)
    End Get
    Set(value As Integer)
      Me.SetRowValue(Of Integer)("AccCategory", value)
    End Set
  End Property

  <DisplayName("Aenderungsdatum")>
  <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=6>")>
  <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)>
  <Editable(False)>
  <Browsable(True)>
  Public ReadOnly Property DateEdited() As DateTime
    Get
      ' Passes midnight of 1900-01-01 as the default value; with no setter here, the edit date is
      ' written elsewhere, and a shown 1900-01-01 comes from this default.
      Return Me.GetRowValue(Of DateTime)("DateEdited", New DateTime(1900, 1, 1, 0, 0, 0))
    End Get
  End Property

  <DisplayName("Erfasser")>
  <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=7>")>
  <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
  <Editable(False)>
  <Browsable(True)>
  Public ReadOnly Property UserEdited() As String
    Get
      ' "sys" is passed as the default editing user; like DateEdited this field has no setter
      ' here.
      Return Me.GetRowValue(Of String)("UserEdited", "sys")
    End Get
  End Property
#End Region
End Class

''' <summary>
''' Tabelle: tblAccType. Table for definition of the different types off accounts
'''</summary>
<DisplayName("Kontentypen")>
<Description("Tabelle: tblAccType. Table for definition of the different types off accounts")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblAccType", DataTableName:="AccType", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class AccTypes
	Inherits Table(of AccType, FinancialManager)

#Region " Constructors "
	''' <summary>
	''' The constructors only forward to Table; the filter overloads pass Nothing for getList, and
	''' those without a sort pass "" as the sort.
	''' </summary>
	Friend Sub New(ByVal manager As FinancialManager)
		MyBase.New(manager)
	End Sub
	Friend Sub New(ByVal manager As FinancialManager, ByVal noLoadData As Boolean)
		MyBase.New(manager, noLoadData)
	End Sub
		Friend Sub New(manager As FinancialManager, filterExpression As String, sort As String)
		MyBase.New(manager, Nothing, filterExpression, sort)
	End Sub
	Friend Sub New(manager As FinancialManager, filterExpression As String)
		MyBase.New(manager, Nothing, filterExpression, "")
	End Sub
	''' <summary>
	''' The list-based overloads take a delegate that produces the items, plus the AccTypes they
	''' come from, which is passed on as sourceList.
	''' </summary>
	Friend Sub New(manager As FinancialManager, getList As Func(Of IEnumerable(Of AccType)), sort As String, ByVal sourceList As AccTypes)
		MyBase.New(manager, getList, sort, sourceList)
	End Sub
	Friend Sub New(manager As FinancialManager, getList As Func(Of IEnumerable(Of AccType)), ByVal sourceList As AccTypes)
		MyBase.New(manager, getList, "", sourceList)
	End Sub

#End Region

#Region " Read only Properties "
	<Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & ControlChars.CrLf & "Please use the ""Manager"" property from now on!")>
	<Browsable(False)>
	<[ReadOnly](True)>
	Public ReadOnly Property FinancialManager() As FinancialManager
		Get
			' Same deprecated alias of Manager as the one on AccType.
			Return Me.Manager
		End Get
	End Property
#End Region

#Region " Suchfunktionen "
	Public Function ItemByPk(ByVal key As Guid) As AccType
		' Returns Nothing at once for an empty collection; otherwise it scans the items in order,
		' compares the Guids by value through Equals, and returns the first match or Nothing, so
		' with a duplicate key the earlier row wins.
		Return (If(Me.Count <= 0, Nothing, (From itm As AccType In Me Where Equals(itm.Key, key)).FirstOrDefault()))
	End Function
#End Region

End Class
