' Defines the row object for a single price list, stored in tblPriceList and read and written
' column by column through GetRowValue and SetRowValue. It connects to three kinds of related
' data. The detail rows are created lazily and cached per instance. The price list type is looked
' up through the Manager and cached under "PListType". The address link is searched in the
' application's AddressManager on every access. OnPropertyChanged ties these together: a change of
' ValidFrom can fill ValidTo, and a change of PListTypeKey pushes "PLType" notifications to this
' row and its details. Deleting the row first removes and saves its detail rows.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix.Data
Imports Api.Address



''' <summary>
''' Tabelle: tblPriceList
''' table for pricelists of various pricelist types
''' some field will be only used by single pricelisttype.
''' other ones can be used by sevral types
''' </summary>
<DisplayName("Preislisten")>
<Description("Tabelle: tblPriceList. table for pricelists of various pricelist types some field will be only used by single pricelisttype. other ones can be used by sevral types")>
<EntityClassMetadataAttribute(TableName:="tblPriceList", DataTableName:="PriceList", ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True, DefaultSort:="PListName")>
<GridEditableAttribute(False)>
Public Class PriceList
  Inherits DataRowObject(Of PricingManager)

  ''' <summary>
  ''' Sentinel for an unset ValidTo, which OnPropertyChanged compares against. It is the same value
  ''' that DateEdited falls back to when the column is empty.
  ''' </summary>
  Public defaultDate As DateTime = New DateTime(1900, 1, 1)


  Public Sub New()
  End Sub

#Region "Klassenzugriff"
  ''' <summary>
  ''' Preislistendetails
  ''' </summary>
  <DisplayName("Preislistendetails")>
  <Browsable(False)>
  Public ReadOnly Property PriceListDets As PriceListDets
    Get
      ' Creates the detail collection on first access, bound to this Manager and this row, and
      ' caches it as a relation object. Later calls and HasPriceDetails reuse that cached instance
      ' instead of building a new one.
      If GetRelObject(Of PriceListDets)("PriceListDets") Is Nothing Then SetRelObject("PriceListDets", New PriceListDets(Manager, Me))
      ' Reads the collection back from the relation store, so the caller gets exactly the instance
      ' that was just cached.
      Return GetRelObject(Of PriceListDets)("PriceListDets")
    End Get
  End Property
#End Region 'Klassenzugriff

#Region "Field Properties"

  ''' <summary>
  ''' Feld: Key
  ''' <caption=Key>
  ''' <fielduse=hidden>
  ''' <prompt=>
  ''' <sort=1>
  ''' </summary>
  <DisplayName("Key")>
  <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
  <Display(Name:="Key",
            ShortName:="Key",
            Order:=1,
            AutoGenerateField:=False,
            AutoGenerateFilter:=False)>
  <EntityMemberMetadataAttribute(FieldName:="Key",
           Usage:=Usage.Hidden,
           NoSearch:=True,
           NoFilter:=True,
           IsPrimaryKey:=True)>
  <Editable(True)>
  <Browsable(False)>
  Public ReadOnly Property Key As System.Guid
    Get
      ' Primary key of the row; it is read only here, so code outside the data layer cannot
      ' reassign it.
      Return GetRowValue(Of System.Guid)("Key")
    End Get
  End Property

  ''' <summary>
  ''' Feld: PListName
  ''' <caption=Preislistenname>
  ''' <fielduse=edit>
  ''' <prompt=Name der Preisliste>
  ''' <sort=2>
  ''' </summary>
  <DisplayName("Preislistenname")>
  <Description("Feld: PListName. <caption=Preislistenname> <fielduse=edit> <prompt=Name der Preisliste> <sort=2>")>
  <Display(Name:="Preislistenname",
            ShortName:="Preislistenname",
            Prompt:="Name der Preisliste",
            Order:=2,
            AutoGenerateField:=True,
            AutoGenerateFilter:=True)>
  <EntityMemberMetadataAttribute(FieldName:="PListName",
           Usage:=Usage.Edit,
           MaxLength:=50)>
  <Editable(True)>
  <Browsable(True)>
  Public Property PListName As String
    Get
      Return GetRowValue(Of String)("PListName")
    End Get
    Set(ByVal value As String)
      SetRowValue(Of String)("PListName", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: PriceListDesc
  ''' <caption=Beschreibung>
  ''' <fielduse=edit>
  ''' <prompt=Beschreibung>
  ''' <sort=3>
  ''' </summary>
  <DisplayName("Beschreibung")>
  <Description("Feld: PriceListDesc. <caption=Beschreibung> <fielduse=edit> <prompt=Beschreibung> <sort=3>")>
  <Display(Name:="Beschreibung",
            ShortName:="Beschreibung",
            Prompt:="Beschreibung",
            Order:=3,
            AutoGenerateField:=True,
            AutoGenerateFilter:=True)>
  <EntityMemberMetadataAttribute(FieldName:="PriceListDesc",
           Usage:=Usage.Edit,
           MaxLength:=500)>
  <Editable(True)>
  <Browsable(True)>
  Public Property PriceListDesc As String
    Get
      Return GetRowValue(Of String)("PriceListDesc")
    End Get
    Set(ByVal value As String)
      SetRowValue(Of String)("PriceListDesc", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: PListTypeKey.
  ''' Key to tblpricelisttypes
  ''' <caption=Preislistentyp>
  ''' <fielduse=mand>
  ''' <prompt=Schlüssel zu Preislistentyp>
  ''' <sort=4>
  ''' </summary>
  <DisplayName("Preislistentyp")>
  <Description("Feld: PListTypeKey. Key to tblpricelisttypes <caption=Preislistentyp> <fielduse=mand> <prompt=Schlüssel zu Preislistentyp> <sort=4>")>
  <Display(Name:="Preislistentyp",
           Description:="Key to tblpricelisttypes",
           ShortName:="Preislistentyp",
           Prompt:="Schlüssel zu Preislistentyp",
           AutoGenerateField:=False,
           AutoGenerateFilter:=False)>
  <EntityMemberMetadataAttribute(FieldName:="PListTypeKey",
           Usage:=Usage.Mandatory,
           NoSearch:=True,
           NoFilter:=True,
           IsForeignKey:=True,
           PkTableName:="tblPriceListTypes",
           PkFieldName:="Key")>
  <Editable(False)>
  <Required>
  <Browsable(False)>
  Public Property PListTypeKey As System.Guid
    Get
      Return GetRowValue(Of System.Guid)("PListTypeKey")
    End Get
    Set(ByVal value As System.Guid)
      ' The third argument is the same relation name under which the PListType getter caches its
      ' looked-up type, linking the key column to that cached object.
      SetRowValue(Of System.Guid)("PListTypeKey", value, "PListType")
    End Set
  End Property

  ''' <summary>
  ''' Feld: PListTypeKey.
  ''' Key to tblpricelisttypes
  ''' <caption=Preislistentyp>
  ''' <fielduse=mand>
  ''' <prompt=Schlüssel zu Preislistentyp>
  ''' <sort=4>
  ''' </summary>
  <DisplayName("Preislistentyp")>
  <Description("Feld: PListTypeKey. Key to tblpricelisttypes <caption=Preislistentyp> <fielduse=mand> <prompt=Schlüssel zu Preislistentyp> <sort=4>")>
  <Display(Name:="Preislistentyp",
           Description:="Key to tblpricelisttypes",
           ShortName:="Preislistentyp",
           Prompt:="Schlüssel zu Preislistentyp",
           Order:=4,
           AutoGenerateField:=True,
           AutoGenerateFilter:=True)>
  <EntityMemberMetadataAttribute(FieldName:="PListTypeKey",
           Usage:=Usage.Mandatory,
           NoSearch:=True,
           IsForeignKey:=True,
           PkTableName:="tblPriceListTypes",
           PkFieldName:="Key")>
  <Editable(True)>
  <Required>
  <Browsable(True)>
  Public ReadOnly Property PListType As PriceListType
    Get
      ' The type is resolved only on a cache miss. If the lookup finds nothing, nothing usable is
      ' cached, so the next access searches again.
      If GetRelObject(Of PriceListType)("PListType") Is Nothing Then
        ' Without a Manager there is no PriceListTypes table to search, so the getter returns
        ' Nothing and caches nothing.
        If Manager Is Nothing Then Return Nothing
        ' Finds the type whose "Key" equals PListTypeKey and stores the result as the relation
        ' object.
        SetRelObject("PListType", Manager.PriceListTypes.FindItem("Key", PListTypeKey))
      End If
      Return GetRelObject(Of PriceListType)("PListType")
    End Get
  End Property

  ''' <summary>
  ''' Feld: IsActive
  ''' <caption=Aktiv>
  ''' <fielduse=edit>
  ''' <prompt=Ist Aktiv>
  ''' <sort=5>
  ''' </summary>
  <DisplayName("Aktiv")>
  <Description("Feld: IsActiv. <caption=Aktiv> <fielduse=edit> <prompt=Ist Aktiv> <sort=5>")>
  <Display(Name:="Aktiv",
            ShortName:="Aktiv",
            Prompt:="Ist Aktiv",
            Order:=5,
            AutoGenerateField:=True,
            AutoGenerateFilter:=True)>
  <EntityMemberMetadataAttribute(FieldName:="IsActiv", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property IsActiv As Boolean
    Get
      ' An empty column reads as True, so a price list counts as active unless it is explicitly
      ' switched off.
      Return GetRowValue(Of Boolean)("IsActiv", True)
    End Get
    Set(ByVal value As Boolean)
      SetRowValue(Of Boolean)("IsActiv", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: DatebyParts
  ''' <caption=Datum bei Detail>
  ''' <fielduse=edit>
  ''' <prompt=Datum pro Detailzeile>
  ''' <sort=6>
  ''' </summary>
  <DisplayName("Datum bei Detail")>
  <Description("Feld: DatebyParts. <caption=Datum bei Detail> <fielduse=edit> <prompt=Datum pro Detailzeile> <sort=6>")>
  <Display(Name:="Datum bei Detail",
            ShortName:="Datum bei Detail",
            Prompt:="Datum pro Detailzeile",
            Order:=6,
            AutoGenerateField:=True,
            AutoGenerateFilter:=True)>
  <EntityMemberMetadataAttribute(FieldName:="DatebyParts", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property DatebyParts As Boolean
    Get
      ' An empty column reads as False.
      Return GetRowValue(Of Boolean)("DatebyParts", False)
    End Get
    Set(ByVal value As Boolean)
      SetRowValue(Of Boolean)("DatebyParts", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: ValidFrom
  ''' <caption=Gültig von>
  ''' <fielduse=mand>
  ''' <prompt=Gültig von>
  ''' <sort=7>
  ''' </summary>
  <DisplayName("Gültig von")>
  <Description("Feld: ValidFrom. <caption=Gültig von> <fielduse=mand> <prompt=Gültig von> <sort=7>")>
  <Display(Name:="Gültig von",
            ShortName:="Gültig von",
            Prompt:="Gültig von",
            Order:=7,
            AutoGenerateField:=True,
            AutoGenerateFilter:=True)>
  <EntityMemberMetadataAttribute(FieldName:="ValidFrom",
           Usage:=Usage.Mandatory)>
  <Editable(True)>
  <Required>
  <Browsable(True)>
  Public Property ValidFrom As Date?
    Get
      Return GetRowValue(Of Date?)("ValidFrom")
    End Get
    Set(ByVal value As Date?)
      SetRowValue(Of Date?)("ValidFrom", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: ValidTo
  ''' <caption=Gültig bis>
  ''' <fielduse=edit>
  ''' <prompt=Gültig bis>
  ''' <sort=8>
  ''' </summary>
  <DisplayName("Gültig bis")>
  <Description("Feld: ValidTo. <caption=Gültig bis> <fielduse=edit> <prompt=Gültig bis> <sort=8>")>
  <Display(Name:="Gültig bis",
            ShortName:="Gültig bis",
            Prompt:="Gültig bis",
            Order:=8,
            AutoGenerateField:=True,
            AutoGenerateFilter:=True)>
  <EntityMemberMetadataAttribute(FieldName:="ValidTo", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property ValidTo As Date?
    Get
      Return GetRowValue(Of Date?)("ValidTo")
    End Get
    Set(ByVal value As Date?)
      SetRowValue(Of Date?)("ValidTo", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: Notes
  ''' <caption=Notitzen>
  ''' <fielduse=hidden>
  ''' <prompt=Notitzen>
  ''' <sort=9>
  ''' </summary>
  <DisplayName("Notitzen")>
  <Description("Feld: Notes. <caption=Notitzen> <fielduse=hidden> <prompt=Notitzen> <sort=9>")>
  <Display(Name:="Notitzen",
           ShortName:="Notitzen",
           Prompt:="Notitzen",
           Order:=9,
           AutoGenerateField:=False,
           AutoGenerateFilter:=False)>
  <EntityMemberMetadataAttribute(FieldName:="Notes",
           Usage:=Usage.Hidden,
           MaxLength:=500,
           NoSearch:=True,
           NoFilter:=True)>
  <Editable(True)>
  <Browsable(True)>
  Public Property Notes As String
    Get
      Return GetRowValue(Of String)("Notes")
    End Get
    Set(ByVal value As String)
      SetRowValue(Of String)("Notes", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: DateEdited
  ''' <caption=Aenderungsdatum>
  ''' <fielduse=view>
  ''' <prompt=Aenderungsdatum>
  ''' <sort=11>
  ''' </summary>
  <DisplayName("Aenderungsdatum")>
  <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=11>")>
  <Display(Name:="Aenderungsdatum",
            ShortName:="Aenderungsdatum",
            Prompt:="Aenderungsdatum",
            Order:=11,
            AutoGenerateField:=True,
            AutoGenerateFilter:=True)>
  <EntityMemberMetadataAttribute(FieldName:="DateEdited", Usage:=Usage.View)>
  <Editable(False)>
  <Browsable(True)>
  Public ReadOnly Property DateEdited As DateTime
    Get
      ' An empty column reads as 1900-01-01 midnight, which is the same value as defaultDate.
      Return GetRowValue(Of DateTime)("DateEdited", New DateTime(1900, 1, 1, 0, 0, 0))
    End Get
  End Property

  ''' <summary>
  ''' Feld: UserEdited
  ''' <caption=Erfasser>
  ''' <fielduse=view>
  ''' <prompt=Erfasser>
  ''' <sort=12>
  ''' </summary>
  <DisplayName("Erfasser")>
  <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=12>")>
  <Display(Name:="Erfasser",
            ShortName:="Erfasser",
            Prompt:="Erfasser",
            Order:=12,
            AutoGenerateField:=True,
            AutoGenerateFilter:=True)>
  <EntityMemberMetadataAttribute(FieldName:="UserEdited",
           Usage:=Usage.View,
           MaxLength:=25)>
  <Editable(False)>
  <Browsable(True)>
  Public ReadOnly Property UserEdited As String
    Get
      ' An empty column reads as "sys".
      Return GetRowValue(Of String)("UserEdited", "sys")
    End Get
  End Property

#End Region 'Field Properties

#Region "View Properties"

  ''' <summary>
  ''' Bitte verwenden Sie ab sofort das Property "Manager"!
  ''' Please use the "Manager" property from now on!
  ''' </summary>
  <Browsable(False)>
  <[ReadOnly](True)>
  <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!")>
  Public ReadOnly Property PricingManager As PricingManager
    Get
      Return Manager
    End Get
  End Property

  ''' <summary>
  ''' Returns the row object itself, exposed as a browsable, read-only property.
  ''' </summary>
  <Browsable(True)>
  <[ReadOnly](True)>
  Public ReadOnly Property Myself As PriceList
    Get
      Return Me
    End Get
  End Property

  ''' <summary>
  ''' True only when at least one detail row exists. Reading it creates the detail collection if
  ''' that has not happened yet.
  ''' </summary>
  Public ReadOnly Property HasPriceDetails As Boolean
    Get
      ' The change notification for this value is raised by the RelCollectionChanged handler
      ' whenever details are added, removed or reset.
      Return PriceListDets.Count > 0
    End Get
  End Property

  ''' <summary>
  ''' Gets the Pricelisttype related to this pricelist
  ''' </summary>
  ''' <remarks>
  ''' Made in Extension
  ''' </remarks>
  Public ReadOnly Property PLType As PLType
    Get
      ' The result comes entirely from PriceListExtensions.GetPLType for this row.
      Return PriceListExtensions.GetPLType(Me)
    End Get
  End Property

  Friend ReadOnly Property PLTypeCode As String
    Get
      ' The null-conditional operator returns Nothing when the type cannot be resolved, instead of
      ' throwing.
      Return PListType?.TypeCode
    End Get
  End Property


  Public ReadOnly Property AdrToPriceList As AdrToPriceList
    Get
      ' Both the Manager and its Application are needed to reach the AddressManager; if either is
      ' missing, there is no link.
      If Manager Is Nothing OrElse Manager.Application Is Nothing Then Return Nothing
      ' Returns the first link whose PriceListKey equals this row's Key, or Nothing if there is no
      ' such link or the found item is not an AdrToPriceList. Nothing is cached, so every call
      ' searches again.
      Return TryCast(Manager.Application.AddressManager.AdrToPriceLists.FindItem("PriceListKey", Key), AdrToPriceList)
    End Get
  End Property

  ''' <summary>
  ''' Retrieve CompanyName
  ''' </summary>
  <Display(Name:="Firmenname",
            Description:="Company name",
            ShortName:="Firmenname",
            Prompt:="Firmenname",
            AutoGenerateField:=True,
            AutoGenerateFilter:=True)>
  Public ReadOnly Property FullName As String
    Get
      ' The AdrToPriceList getter runs once for this check and again on the next line, so the
      ' search happens twice per read.
      If AdrToPriceList IsNot Nothing Then
        Return AdrToPriceList.Adr.GetFullName(False)
      Else
        ' Price lists without an address link show an empty company name rather than Nothing.
        Return ""
      End If
    End Get

  End Property

  ''' <summary>
  ''' Shows only the price list name, without the type suffix.
  ''' </summary>
  Public Overrides Function ToString() As String
    Return GetInfoText(False)
  End Function

  ''' <summary>
  ''' Builds the display text. For example, a list named "Standard" gives "Standard" when withPLType
  ''' is False. When it is True, the type name from GetPLTypeName is appended in parentheses:
  ''' "Standard (" + name + ")".
  ''' </summary>
  Public Function GetInfoText(withPLType As Boolean) As String
    Dim ret As New System.Text.StringBuilder
    ret.Append(PListName)
    If withPLType Then
      ret.Append(" (")
      ret.Append(GetPLTypeName(Me.GetPLType))
      ret.Append(")")
    End If

    Return ret.ToString
  End Function


#End Region 'View Properties

#Region "DataRowObjectOverrides"

  ''' <summary>
  ''' Accepts every state; no field-level check runs here.
  ''' </summary>
  Protected Overrides Function Validating() As Boolean
    Return True
  End Function

  ''' <summary>
  ''' Runs before the row itself is deleted. It removes this price list's details and saves the
  ''' collection, then reports success whatever the outcome.
  ''' </summary>
  Protected Overrides Function DeleteReferenceData() As Boolean
    ' Iterating over a ToArray snapshot lets items be removed from the live collection without
    ' breaking the loop.
    For Each itm In PriceListDets.ToArray
      ' Only details whose PriceListKey matches this row are removed; any others in the collection
      ' are kept.
      If itm.PriceListKey = Key Then
        PriceListDets.Remove(itm)
      End If
    Next
    ' Persists the removals right away, so the detail rows are gone before the parent row is
    ' deleted.
    PriceListDets.Save(False)
    Return True
  End Function

  ''' <summary>
  ''' No related data is written when the row is saved, and success is always reported.
  ''' </summary>
  Protected Overrides Function SaveReferenceData() As Boolean
    Return True
  End Function

  ''' <summary>
  ''' Raises follow-up notifications for values that depend on the changed property, then lets the
  ''' base class raise the original notification last.
  ''' </summary>
  Protected Overrides Sub OnPropertyChanged(ByVal propertyName As String)
    ' The lifted comparison on Date? is Nothing when ValidTo is empty, which counts as False here.
    ' So ValidTo is filled only when it holds exactly the 1900-01-01 sentinel.
    If propertyName = "ValidFrom" AndAlso Me.ValidTo = defaultDate Then
      ' Sets ValidTo to 31 December of ValidFrom's year, so a ValidFrom anywhere in a year runs
      ' the list until that year's end. If ValidFrom is empty, GetValueOrDefault yields year 1,
      ' and ValidTo becomes 31 December of year 1.
      ValidTo = New Date(ValidFrom.GetValueOrDefault.Year, 12, 31)
    End If

    ' A new type key changes PLType for this row and for every detail that depends on it, so both
    ' levels are notified.
    If propertyName = "PListTypeKey" Then
      'call onpropertychange for properties relaying on it
      OnPropertyChanged("PLType")
      ' and their callsback to related properties in details
      PriceListDets.CallOnPropertyChanged("PLType")
    End If

    ' Called after the dependent notifications, so listeners see PLType updated before the
    ' PListTypeKey change itself is announced.
    MyBase.OnPropertyChanged(propertyName)

  End Sub
#End Region

#Region "Address to pricelist"

#End Region

#Region "Eventhandling"

  ''' <summary>
  ''' Forwards the Collectionchanged events form details
  ''' </summary>
  Private Sub PriceList_RelCollectionChanged(sender As Object, e As RelCollectionChangedEventArgs) Handles Me.RelCollectionChanged
    ' Only changes in the detail collection affect HasPriceDetails, so other relation collections
    ' are ignored.
    Select Case e.PropertyName
      Case "PriceListDets"
        ' Add, Remove and Reset can change the item count; Replace and Move cannot, so they raise
        ' nothing.
        Select Case e.NotifyCollectionChangedEventArgs.Action
          Case Specialized.NotifyCollectionChangedAction.Add,
            Specialized.NotifyCollectionChangedAction.Remove,
            Specialized.NotifyCollectionChangedAction.Reset
            OnPropertyChanged("HasPriceDetails")

        End Select
    End Select
  End Sub

#End Region
End Class
