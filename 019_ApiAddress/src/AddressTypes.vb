' Models address type rows and the list that holds them on top of the shared row and table bases,
' with each row reading and writing its columns through GetRowValue and SetRowValue. A row checks
' itself in Validating, which asks its Manager's AddressTypes list whether another row already
' uses the same code, so duplicate detection only sees the rows loaded into that list. The
' Addresses property creates an Addresses list tied to this type on first use and keeps it in the
' relation cache. The list offers lookups by key and by code, and its constructors choose between
' full loading, deferred loading, a filter expression or a supplied item source.
Imports Ixtelix.Data
Imports Gallanix.Dal
Imports System.ComponentModel
Imports System.Text

<DisplayName("Adressentypen")>
<Description("Tabelle: tblAddressTypes. Type der Adresse (z.B. customer, supplier, Partner, debitor, creditor, etc.)")>
<GridEditable(True),
  EntityClassMetadata(TableName:="tblAddressTypes", DataTableName:="AddressTypes", ConflictOption:=Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class AddressType
  Inherits DataRowObject(Of AddressManager)

#Region "Overrides"

  ''' <summary>
  ''' The item display name.
  ''' </summary>
  ''' <returns>The name as string.</returns>
  Public Overrides Function ToString() As String

    ' Builds the display text as code, separator and description; Code "CUST" with Desc "Customer"
    ' gives "CUST - Customer", and a Nothing description gives just "CUST - " because appending a
    ' Nothing string adds nothing.
    Dim sb As New StringBuilder
    sb.Append(Code)
    sb.Append(" - ")
    sb.Append(Desc)
    Return sb.ToString()

  End Function

  Protected Overrides Function Validating() As Boolean

    ' Both checks run even when the first one fails, so the Code column can collect more than one
    ' error before False is returned.
    Dim returnValue As Boolean = True

    If String.IsNullOrWhiteSpace(Me.Code) Then
      SetColumnError(AddressStrings.ErrorCodeCanNotBeEmpty, "Code")
      returnValue = False
    End If

    ' Exists answers False for blank codes, so an empty code yields only the empty-code error; it
    ' also ignores case and skips this row's own Key, so re-saving an unchanged row passes while a
    ' new row coded "cust" next to an existing "CUST" fails.
    If Manager.AddressTypes.Exists(Me.Code, Me.Key) Then        'Code schon vorhanden ?
      SetColumnError(AddressStrings.ErrorTheCodeAlreadyExists, "Code")
      returnValue = False
    End If

    Return returnValue

  End Function

  ''' <summary>
  ''' An address type deletes no dependent rows, and returning True lets the delete continue.
  ''' </summary>
  Protected Overrides Function DeleteReferenceData() As Boolean
    Return True
  End Function

  ''' <summary>
  ''' Nothing related is saved with an address type, and returning True lets the save continue.
  ''' </summary>
  Protected Overrides Function SaveReferenceData() As Boolean
    Return True
  End Function

#End Region

#Region "References to other objects"

  ' Tabelle Addresses
  <DisplayName("Adressen")>
  <Browsable(False)>
  Public ReadOnly Property Addresses As Addresses
    Get
      ' The list is built only on first access and then served from the relation cache, so later
      ' reads return the same instance.
      If GetRelObject(Of Addresses)("Addresses") Is Nothing Then
        SetRelObject("Addresses", New Addresses(Manager, Me))
      End If
      Return GetRelObject(Of Addresses)("Addresses")
    End Get
  End Property

#End Region

#Region "Row Properties"

  <DisplayName("Key")>
  <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
  <DataAnnotations.Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
  <DataAnnotations.Editable(True)>
  <Browsable(False)>
  Public ReadOnly Property Key As Guid
    Get
      Return GetRowValue(Of Guid)("Key")
    End Get
  End Property

  <DisplayName("Typencode")>
  <Description("Feld: Code. Kuzrcode des Typs <caption=Typencode> <fielduse=mand> <prompt=Typ der Adresse> <sort=2>")>
  <DataAnnotations.Display(Name:="Typencode", Description:="Kuzrcode des Typs", ShortName:="Typencode", Prompt:="Typ der Adresse", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="Code", Usage:=Usage.Mandatory, MaxLength:=25, IsUnique:=True)>
  <DataAnnotations.Editable(True)>
  <DataAnnotations.Required()>
  <Browsable(True)>
  Public Property Code As String
    Get
      ' Code falls back to an empty string when the column has no value, which gives ToString and
      ' the whitespace check in Validating a string to work on.
      Return GetRowValue(Of String)("Code", String.Empty)
    End Get
    Set(value As String)
      SetRowValue(Of String)("Code", value)
    End Set
  End Property

  <DisplayName("Typenbezeichnung")>
  <Description("Feld: Desc. Description of type <caption=Typenbezeichnung> <fielduse=edit> <prompt=Beschreibung des Typs> <sort=3>")>
  <DataAnnotations.Display(Name:="Typenbezeichnung", Description:="Description of type", ShortName:="Typenbezeichnung", Prompt:="Beschreibung des Typs", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="Desc", Usage:=Usage.Edit, MaxLength:=35)>
  <DataAnnotations.Editable(True)>
  <Browsable(True)>
  Public Property Desc As String
    Get
      Return GetRowValue(Of String)("Desc")
    End Get
    Set(value As String)
      SetRowValue(Of String)("Desc", value)
    End Set
  End Property

  <DisplayName("Aenderungsdatum")>
  <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=5>")>
  <DataAnnotations.Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)>
  <DataAnnotations.Editable(False)>
  <Browsable(True)>
  Public ReadOnly Property DateEdited As DateTime
    Get
      ' The date passed here is the fallback used when no edit date has been stored for the row.
      Return GetRowValue(Of DateTime)("DateEdited", New DateTime(1900, 1, 1))
    End Get
  End Property

  <DisplayName("Erfasser")>
  <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=6>")>
  <DataAnnotations.Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
  <DataAnnotations.Editable(False)>
  <Browsable(True)>
  Public ReadOnly Property UserEdited As String
    Get
      ' "sys" is the fallback when the column has no value.
      Return GetRowValue(Of String)("UserEdited", "sys")
    End Get
  End Property

#End Region

#Region "Compatibility Properties"

  <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine &
            "Please use the ""Manager"" property from now on!", False)>
  <Browsable(False)>
  <[ReadOnly](True)>
  Public ReadOnly Property AddressManager As AddressManager
    Get
      Return Manager
    End Get
  End Property

#End Region

#Region "Common Properties"

  <Browsable(True)>
  <[ReadOnly](True)>
  Public ReadOnly Property Myself As AddressType
    Get
      ' Returns the row itself, so a binding can reach the whole object through a property path.
      Return Me
    End Get
  End Property

#End Region

End Class

''' <summary>
'''Tabelle: tblAddressTypes. Type der Adresse (z.B. customer, supplier, Partner, debitor, creditor, etc.)
''' </summary>
<DisplayName("Adressentypen")>
<Description("Tabelle: tblAddressTypes. Type der Adresse (z.B. customer, supplier, Partner, debitor, creditor, etc.)")>
<GridEditable(True),
  EntityClassMetadata(TableName:="tblAddressTypes", DataTableName:="AddressTypes", ConflictOption:=Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class AddressTypes
  Inherits Table(Of AddressType, AddressManager)

#Region "Standard Methodes"

  Public Overloads Function ItemByPk(key As Guid) As AddressType

    ' An empty list returns Nothing at once; otherwise a linear scan returns the first row whose
    ' Key matches, or Nothing.
    If Count <= 0 Then Return Nothing
    Dim resultLst = From itm As AddressType In Me Where Object.Equals(itm.Key, key)
    Return resultLst.FirstOrDefault

  End Function

  Public Overloads Function ItemByUk(code As String) As AddressType

    If Count <= 0 Then Return Nothing      ' Wenn es keine Items gibt !
    ' Object.Equals compares case-sensitively, unlike Exists, so ItemByUk("cust") does not find a
    ' row coded "CUST".
    Dim resultLst = From itm As AddressType In Me Where Object.Equals(itm.Code, code)
    Return resultLst.FirstOrDefault
  End Function

#End Region

#Region "Public Methodes"

  Friend Function Exists(code As String, key As Guid) As Boolean

    ' A blank code or an empty list means no conflict, and the scan is skipped.
    If String.IsNullOrWhiteSpace(code) Then Return False
    If Me.Count = 0 Then Return False
    Dim resultLst As IEnumerable(Of AddressType)

    ' A row counts as a duplicate when its code matches under current-culture, case-insensitive
    ' comparison and its Key differs, which keeps the row being validated from matching itself.
    resultLst = (From itm In Me Where
                       String.Equals(itm.Code, code, StringComparison.CurrentCultureIgnoreCase) AndAlso itm.Key <> key)

    If resultLst.FirstOrDefault Is Nothing Then
      Return False
    Else
      Return True
    End If

  End Function

#End Region

#Region "Constructors"

  Friend Sub New(manager As AddressManager)
    MyBase.New(manager)
  End Sub

  Friend Sub New(manager As AddressManager, noLoadData As Boolean)
    ' noLoadData is handed to the base unchanged and decides whether rows are loaded at
    ' construction.
    MyBase.New(manager, noLoadData)
  End Sub

  Friend Sub New(manager As AddressManager, filterExpression As String, sort As String)
    ' Nothing is passed as the item source, so the base builds the list from the filter expression
    ' and sort.
    MyBase.New(manager, Nothing, filterExpression, sort)
  End Sub

  Friend Sub New(manager As AddressManager, filterExpression As String)
    ' Same as the filtered constructor, but with an empty sort.
    MyBase.New(manager, Nothing, filterExpression, String.Empty)
  End Sub

  Friend Sub New(manager As AddressManager, getList As Func(Of IEnumerable(Of AddressType)), sort As String, sourceList As AddressTypes)
    ' The getList delegate supplies the items, and sourceList is passed with it to the base.
    MyBase.New(manager, getList, sort, sourceList)
  End Sub

  Friend Sub New(manager As AddressManager, getList As Func(Of IEnumerable(Of AddressType)), sourceList As AddressTypes)
    ' Same as the previous constructor, but with an empty sort.
    MyBase.New(manager, getList, String.Empty, sourceList)
  End Sub

#End Region

#Region "Common Properties"

  <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine &
            "Please use the ""Manager"" property from now on!", False)>
  <Browsable(False)>
  <[ReadOnly](True)>
  Public ReadOnly Property AddressManager As AddressManager
    Get
      ' Returns the same object as Manager.
      Return Me.Manager
    End Get
  End Property

#End Region

End Class
