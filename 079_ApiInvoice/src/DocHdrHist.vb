Imports System.ComponentModel.DataAnnotations

Imports Api.Pricing
Imports Api.Financial
Imports Api.Parts
Imports Api.Address
Imports Ixtelix.Data
Imports Api.Common
Imports System.ComponentModel
Imports System.Text

''' <summary>
''' Table storing the header of an invoice, qoutes, delivery papers, e.g.
''' </summary>
<DisplayName("Dokumentenhistorie")>
<Description("Tabelle: tblDocHdrHist. Table of Historic documents which means by every change of the type of document a copy will be preserved in this table including a history index and the date/time the history is created Table storing the header of an invoice, qoutes, delivery papers, e.g.")>
<GridEditableAttribute(False)>
<EntityClassMetadata(TableName:="tblDocHdrHist", DataTableName:="DocHdrHist", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Partial Public Class DocHdrHist
	Inherits DataRowObject(Of InvoiceManager)
	Implements IDocHdr

#Region "Methods"
	''' <summary>
	''' Constructor of DocHdrHist
	''' </summary>
	Public Sub New()
		MyBase.New()
	End Sub

	Public ReadOnly Property PaymentTermObj As PaymentTerm
		Get
			' Returns Nothing when PaymentTerm is not a PaymentTerm instance.
			Return TryCast(PaymentTerm, PaymentTerm)
		End Get
	End Property

#Region "New Properties"
	Public ReadOnly Property VatTotal As Decimal
		Get
			' This is the sum of the three VAT slots. Example: VAT amounts 7.70, 2.50 and 0 give
			' 10.20.
			Return VatAmount1 + VatAmount2 + VatAmount3
		End Get
	End Property
	Public ReadOnly Property AmountExclTot As Decimal
		Get
			' This is the net amount after document-level additions and deductions. Example: 100 +
			' 5 - 10 = 95.
			Return AmountExcl + InvAddAmt - InvDeductionAmt
		End Get
	End Property

	''' <summary>
	''' The explicit private implementation exposes DocType through IDocHdr without adding a second
	''' public member.
	''' </summary>
	Private ReadOnly Property IDocHdr_DocType As DocType Implements IDocHdr.DocType
		Get
			Return DocType
		End Get
	End Property
	Private ReadOnly Property IDocHdr_Key As Guid Implements IDocHdr.Key
		Get
			Return Me.Key
		End Get
	End Property
#End Region

#Region "FullAdresses"
	''' <summary>
	''' Returns the Full Address of the Invoice Receipient
	''' </summary>
	''' <value>Remark: 1. If ThisDoc.InvAdrInDoc is True the properties are taken from DocHdr 
	''' 2. If DocHdr.InvAdrInDoc is not True the properties of DocHdr.InvAddress are taken </value>
	''' <returns></returns>
	Public ReadOnly Property DocFullInvoiceAddress As String
		Get
			Return GetFullInvoiceAddress(False)
		End Get
	End Property
	<Display(Name:="Rechnungsadresse", ShortName:="Rechnungsadresse", Prompt:="Rechnungsadresse", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	Public ReadOnly Property DocFullInvoiceAddressOneLine As String
		Get
			Return GetFullInvoiceAddress(True)
		End Get
	End Property
	''' <summary>
	''' Returns the Full Address of the Invoice Receipient
	''' </summary>
	''' <value>Remark: 1. If ThisDoc.InvAdrInDoc is True the properties are taken from DocHdr 
	''' 2. If DocHdr.InvAdrInDoc is not True the properties of DocHdr.InvAddress are taken </value>
	''' <returns></returns>
	Public ReadOnly Property DocFullInvoiceDeliveryAddress As String
		Get
			Return GetFullInvoiceDeliveryAddress(False)
		End Get
	End Property
	<Display(Name:="Rechnungslieferungsadresse", ShortName:="Rechnungslieferungsadresse", Prompt:="Rechnungslieferungsadresse", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	Public ReadOnly Property DocFullInvoiceDeliveryAddressOneLine As String
		Get
			Return GetFullInvoiceDeliveryAddress(True)
		End Get
	End Property
	''' <summary>
	''' Returns the Full Address of the Shipping address
	''' </summary>
	''' <value>
	''' Remark: 1. If ThisDoc.DeliverAdrInDoc is True the properties are taken from DocHdr
	''' 2. If DocHdr.DeliverAdrInDoc is not True the properties of DocHdr.DeliveryAddress are taken </value>
	''' <returns></returns>
	Public ReadOnly Property DocFullShippingAddress As String
		Get
			Return GetFullShippingAddress(False)
		End Get
	End Property
	<Display(Name:="Lieferadresse", ShortName:="Lieferadresse", Prompt:="Lieferadresse", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	Public ReadOnly Property DocFullShippingAddressOneLine As String
		Get
			Return GetFullShippingAddress(True)
		End Get
	End Property
	''' <summary>
	''' Returns the Full Adderess of the Ownder
	''' </summary>
	''' <value>Remark 1.: If ThisDoc.OwnerAdrInDoc is True the properties are taken from DocHdr
	''' Remark 2.: If DocHdr.OwnerAddress <> True the properties of DocHdr.OwnerAddressare taken</value>
	''' <returns></returns>
	Public ReadOnly Property DocFullOwnerAddress As String
		Get
			Return GetFullOwnerAddress(False)
		End Get
	End Property
	<Display(Name:="Eigentümeradresse", ShortName:="Eigentümeradresse", Prompt:="Eigentümeradresse", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	Public ReadOnly Property DocFullOwnerAddressOneLine As String
		Get
			Return GetFullOwnerAddress(True)
		End Get
	End Property

#End Region
	''' <summary>
	''' Splits InvoiceMailAdress into a String Array and returns array
	''' </summary>
	Public ReadOnly Property InvoiceMailAdresses As String()
		Get
			' Nothing, "" or whitespace yields an empty array, never Nothing, so callers can loop
			' over the result without a check.
			If String.IsNullOrWhiteSpace(InvoiceMailAdress) Then
				Return New String() {}
			Else
				' Entries are neither trimmed nor filtered. "a@x;b@y" gives two entries, and
				' "a@x;" gives "a@x" plus an empty string.
				Return InvoiceMailAdress.Split(";"c)
			End If
		End Get
	End Property
	Private _IsEmailSendSelected As Boolean
	Public Property IsEmailSendSelected As Boolean
		Get
			Return _IsEmailSendSelected
		End Get
		Set(value As Boolean)
			' The change event is raised only when the value really changes. The flag is held in
			' memory only and is not part of the row.
			If _IsEmailSendSelected = value Then Return
			_IsEmailSendSelected = value
			OnPropertyChanged(NameOf(IsEmailSendSelected))
		End Set
	End Property
	Private _IsCancelling As Boolean
	''' <summary>
	''' True after cancelling of this object
	''' </summary>
	Public ReadOnly Property IsCancelling As Boolean
		Get
			Return _IsCancelling
		End Get
	End Property
	''' <summary>
	''' True if this DocHdr is a history record <see cref="DocHdrHist"/>
	''' </summary>
	Public ReadOnly Property IsHistory As Boolean
		Get
			' Always True here, because every instance of this class is an archived copy.
			Return True
		End Get
	End Property
	''' <summary>
	''' Text of the Object
	''' </summary>
	''' <returns></returns>
	Public Overrides Function ToString() As String
		Dim result As New StringBuilder
		' Each part is prefixed with ": " only when something was written before it, so missing
		' parts leave no leading separator.
		If DocType IsNot Nothing Then
			result.Append(DocType.GetTextByLanguage(LanguageCode))
		End If
		If Not String.IsNullOrWhiteSpace(DocNr) Then
			If result.Length > 0 Then
				result.Append(": ")
			End If
			result.Append("D-Nr: ")
			result.Append(DocNr)
		End If
		If Not String.IsNullOrWhiteSpace(InvNbr) Then
			If result.Length > 0 Then
				result.Append(": ")
			End If
			result.Append("R-Nr: ")
			result.Append(InvNbr)
		End If
		' A missing HistDate prints as DateTime.MinValue. "g" formats with the current culture,
		' giving output like "Invoice: D-Nr: 123: R-Nr: 456. Created: <date time>".
		result.Append(". Created: " & HistDate.GetValueOrDefault.ToString("g"))
		Return result.ToString
	End Function

	''' <summary>
	''' Occurs before cancelling this object
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	Private Sub DocHdrHist_BeforeCancelling(sender As Object, e As SavingCancelEventArgs) Handles MyBase.BeforeCancelling
		' IsCancelling stays True from BeforeCancelling until AfterCancelling runs.
		_IsCancelling = True
	End Sub
	''' <summary>
	''' Occurs after cancelling this object
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	Private Sub DocHdrHist_AfterCancelling(sender As Object, e As SavingEventArgs) Handles MyBase.AfterCancelling
		_IsCancelling = False
	End Sub

	''' <summary>
	''' Occurs after a property is changed
	''' </summary>
	''' <param name="propertyName"></param>
	Protected Overrides Sub OnPropertyChanged(propertyName As String)
		Select Case propertyName
			Case NameOf(InvoiceMailAdress)
				' A change of the raw address string also raises a change for the derived array,
				' so bindings to InvoiceMailAdresses refresh. The derived notification goes out
				' before the base call for the original name.
				OnPropertyChanged(NameOf(InvoiceMailAdresses))
		End Select
		MyBase.OnPropertyChanged(propertyName)
	End Sub

	''' <summary>
	''' Validating of object values. If False, saving is prevented
	''' </summary>
	Protected Overrides Function Validating() As Boolean
		' This class never blocks a save through its own validation.
		Return True
	End Function
	''' <summary>
	''' Delete references when object is deleted
	''' </summary>
	Protected Overrides Function DeleteReferenceData() As Boolean
		' No related data is removed here when the record is deleted, and the deletion goes on.
		Return True
	End Function
	''' <summary>
	''' Save Reference Data <see cref="DataRowObject.SaveReferenceData"/>
	''' </summary>
	''' <returns></returns>
	Protected Overrides Function SaveReferenceData() As Boolean

		' No related data is saved with this record.
		Return True
	End Function

#Region "Get Full Invoice Delivery Address "
	Private Function GetFullInvoiceAddress(oneLine As Boolean) As String

		' oneLine joins the parts with ", ". Otherwise each part goes on its own line, separated
		' by vbCrLf.
		Dim sep = ", "
		If Not oneLine Then
			sep = vbCrLf
		End If

		' When the address is not stored in the document, the linked Address record formats
		' itself. If no record is linked, the result is "" rather than Nothing.
		If Not InvAdrInDoc Then
			' CType throws if InvAddress holds another type, while the other three builders use
			' TryCast and return "" instead. A Nothing value passes the cast and reaches the check
			' below.
			Dim adr = CType(Me.InvAddress, Api.Address.Address)
			If adr Is Nothing Then
				Return ""
			End If
			Return adr.GetFullInvoiceAddress(oneLine)
		End If

		Dim result As New StringBuilder
		Dim addedPart As Boolean = False
		'First Name
		If Not String.IsNullOrWhiteSpace(InvAdrName1) Then
			result.Append(InvAdrName1)
		End If
		If Not String.IsNullOrWhiteSpace(InvAdrName2) Then
			If result.Length > 0 Then
				result.Append(" ")
			End If
			result.Append(InvAdrName2)
		End If
		If Not String.IsNullOrWhiteSpace(InvAdrName3) Then
			If result.Length > 0 Then
				result.Append(" ")
			End If
			result.Append(InvAdrName3)
		End If
		'Street
		addedPart = False
		If Not String.IsNullOrWhiteSpace(InvAdrStreet) Then
			If Not addedPart AndAlso result.Length > 0 Then
				addedPart = True
				result.Append(sep)
			End If
			result.Append(InvAdrStreet)
		End If
		'PO Box
		addedPart = False
		If Not String.IsNullOrWhiteSpace(InvAdrPObox) Then
			If Not addedPart AndAlso result.Length > 0 Then
				addedPart = True
				result.Append(sep)
			End If
			result.Append(InvAdrPObox)
		End If
		'ZipCode
		addedPart = False
		If Not String.IsNullOrWhiteSpace(InvAdrZip) Then
			If Not addedPart AndAlso result.Length > 0 Then
				addedPart = True
				result.Append(sep)
			End If
			result.Append(InvAdrZip)
		End If
		'Place
		If Not String.IsNullOrWhiteSpace(InvAdrPlace) Then
			' If the zip was written, the place follows it after one space on the same line.
			' Example with oneLine: names "N1 N2", street "Street 1", zip "1234", place "Town"
			' give "N1 N2, Street 1, 1234 Town".
			If Not addedPart AndAlso result.Length > 0 Then
				addedPart = True
				result.Append(sep)
			End If
			If Not String.IsNullOrWhiteSpace(InvAdrZip) Then
				result.Append(" ")
			End If
			result.Append(InvAdrPlace)
		End If
		Return result.ToString
	End Function
	Private Function GetFullInvoiceDeliveryAddress(oneLine As Boolean) As String
		Dim sep = ", "
		If Not oneLine Then
			sep = vbCrLf
		End If

		' The linked InvDeliveryAddress is formatted like the invoice address. If it is missing or
		' is not an Address, the result is "".
		If Not InvDeliveryAdrInDoc Then
			Dim adr = TryCast(Me.InvDeliveryAddress, Api.Address.Address)
			If adr Is Nothing Then
				Return ""
			End If
			Return adr.GetFullInvoiceAddress(oneLine)
		End If

		Dim result As New StringBuilder
		'FirstName
		If Not String.IsNullOrWhiteSpace(InvDelAdrName1) Then
			result.Append(InvDelAdrName1)
		End If
		If Not String.IsNullOrWhiteSpace(InvDelAdrName2) Then
			If result.Length > 0 Then
				result.Append(" ")
			End If
			result.Append(InvDelAdrName2)
		End If
		If Not String.IsNullOrWhiteSpace(InvDelAdrName3) Then
			If result.Length > 0 Then
				result.Append(" ")
			End If
			result.Append(InvDelAdrName3)
		End If
		'Street
		Dim addedPart = False
		If Not String.IsNullOrWhiteSpace(InvDelAdrStreet) Then
			If Not addedPart AndAlso result.Length > 0 Then
				addedPart = True
				result.Append(sep)
			End If
			result.Append(InvDelAdrStreet)
		End If
		'PO Box
		addedPart = False
		If Not String.IsNullOrWhiteSpace(InvDelAdrPOBox) Then
			If Not addedPart AndAlso result.Length > 0 Then
				addedPart = True
				result.Append(sep)
			End If
			result.Append(InvDelAdrPOBox)
		End If
		'ZipCode
		addedPart = False
		If Not String.IsNullOrWhiteSpace(InvDelAdrZip) Then
			If Not addedPart AndAlso result.Length > 0 Then
				addedPart = True
				result.Append(sep)
			End If
			result.Append(InvDelAdrZip)
		End If
		'Place
		If Not String.IsNullOrWhiteSpace(InvDelAdrPlace) Then
			If Not addedPart AndAlso result.Length > 0 Then
				addedPart = True
				result.Append(sep)
			End If
			If Not String.IsNullOrWhiteSpace(InvDelAdrZip) Then
				result.Append(" ")
			End If
			result.Append(InvDelAdrPlace)
		End If
		Return result.ToString
	End Function
	Private Function GetFullShippingAddress(oneLine As Boolean) As String
		Dim sep = ", "
		If Not oneLine Then
			sep = vbCrLf
		End If

		' The linked DeliveryAddress is formatted through Address.GetFullInvoiceAddress, the same
		' method the invoice address uses. If it is missing or is not an Address, the result is
		' "".
		If Not DeliverAdrInDoc Then
			Dim adr = TryCast(Me.DeliveryAddress, Api.Address.Address)
			If adr Is Nothing Then
				Return ""
			End If
			Return adr.GetFullInvoiceAddress(oneLine)
		End If

		Dim result As New StringBuilder
		Dim addedPart As Boolean = False
		''First Name
		If Not String.IsNullOrWhiteSpace(DeliveryAdrName1) Then
			result.Append(DeliveryAdrName1)
		End If
		If Not String.IsNullOrWhiteSpace(DeliveryAdrName2) Then
			If result.Length > 0 Then
				result.Append(" ")
			End If
			result.Append(DeliveryAdrName2)
		End If
		If Not String.IsNullOrWhiteSpace(DeliveryAdrName3) Then
			If result.Length > 0 Then
				result.Append(" ")
			End If
			result.Append(DeliveryAdrName3)
		End If
		'Street
		addedPart = False
		If Not String.IsNullOrWhiteSpace(DeliveryAdrStreet) Then
			If Not addedPart AndAlso result.Length > 0 Then
				addedPart = True
				result.Append(sep)
			End If
			result.Append(DeliveryAdrStreet)
		End If
		'PO Box
		addedPart = False
		If Not String.IsNullOrWhiteSpace(DeliveryAdrPObox) Then
			If Not addedPart AndAlso result.Length > 0 Then
				addedPart = True
				result.Append(sep)
			End If
			result.Append(DeliveryAdrPObox)
		End If
		'ZipCode
		addedPart = False
		If Not String.IsNullOrWhiteSpace(DeliveryAdrZip) Then
			If Not addedPart AndAlso result.Length > 0 Then
				addedPart = True
				result.Append(sep)
			End If
			result.Append(DeliveryAdrZip)
		End If
		'Place
		If Not String.IsNullOrWhiteSpace(DeliveryAdrPlace) Then
			If Not addedPart AndAlso result.Length > 0 Then
				addedPart = True
				result.Append(sep)
			End If
			If Not String.IsNullOrWhiteSpace(DeliveryAdrZip) Then
				result.Append(" ")
			End If
			result.Append(DeliveryAdrPlace)
		End If
		Return result.ToString
	End Function
	Private Function GetFullOwnerAddress(oneLine As Boolean) As String
		Dim sep = ", "
		If Not oneLine Then
			sep = vbCrLf
		End If

		' The linked OwnerAddress is formatted through Address.GetFullInvoiceAddress as well. If
		' it is missing or is not an Address, the result is "".
		If Not OwnerAdrInDoc Then
			Dim adr = TryCast(Me.OwnerAddress, Api.Address.Address)
			If adr Is Nothing Then
				Return ""
			End If
			Return adr.GetFullInvoiceAddress(oneLine)
		End If

		Dim result As New StringBuilder
		Dim addedPart As Boolean = False

		'First Name
		If Not String.IsNullOrWhiteSpace(OwnerAdrName1) Then
			result.Append(OwnerAdrName1)
		End If
		If Not String.IsNullOrWhiteSpace(OwnerAdrName2) Then
			If result.Length > 0 Then
				result.Append(" ")
			End If
			result.Append(OwnerAdrName2)
		End If
		If Not String.IsNullOrWhiteSpace(OwnerAdrName3) Then
			If result.Length > 0 Then
				result.Append(" ")
			End If
			result.Append(OwnerAdrName3)
		End If
		'Street
		addedPart = False
		If Not String.IsNullOrWhiteSpace(OwnerAdrStreet) Then
			If Not addedPart AndAlso result.Length > 0 Then
				addedPart = True
				result.Append(sep)
			End If
			result.Append(OwnerAdrStreet)
		End If
		'PO Box
		addedPart = False
		If Not String.IsNullOrWhiteSpace(OwnerAdrPObox) Then
			If Not addedPart AndAlso result.Length > 0 Then
				addedPart = True
				result.Append(sep)
			End If
			result.Append(OwnerAdrPObox)
		End If
		'ZipCode
		addedPart = False
		If Not String.IsNullOrWhiteSpace(OwnerAdrZIP) Then
			If Not addedPart AndAlso result.Length > 0 Then
				addedPart = True
				result.Append(sep)
			End If
			result.Append(OwnerAdrZIP)
		End If
		'Place
		If Not String.IsNullOrWhiteSpace(OwnerAdrPlace) Then
			If Not addedPart AndAlso result.Length > 0 Then
				addedPart = True
				result.Append(sep)
			End If
			If Not String.IsNullOrWhiteSpace(OwnerAdrZIP) Then
				result.Append(" ")
			End If
			result.Append(OwnerAdrPlace)
		End If
		Return result.ToString
	End Function

#End Region

#Region "Related Records"

	''' <summary>
	''' Related Records of DocHdr table Through Key
	''' </summary>
	<DisplayName("History-Fakturadetails"), Browsable(False)>
	Public ReadOnly Property DocDetailHists As DocDetailHists
		Get
			' The detail collection is created on first access and cached under "DocDetailHists",
			' so later reads return the same instance.
			If GetRelObject(Of DocDetailHists)("DocDetailHists") Is Nothing Then
				SetRelObject("DocDetailHists", New DocDetailHists(Manager, Me))
			End If
			Return GetRelObject(Of DocDetailHists)("DocDetailHists")
		End Get
	End Property
#End Region

#End Region

#Region "Fields"

#Region "Primary Keys"
	''' <summary>
	''' Gets the primary key value of the table DocHdrHist
	''' <para>Caption: Key. Prompt: .
	''' This field is hidden for the user</para>
	''' </summary>
	<DisplayName("Key"), Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
	<Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
	<EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
	<Editable(True), Browsable(False)>
	Public ReadOnly Property Key As Guid
		Get
			Return GetRowValue(Of Guid)("Key")
		End Get
	End Property
#End Region

#Region "Properties"
	''' <summary>
	''' Gets or sets the value of the field HistKeyFrom in the table DocHdrHist
	''' <para>Caption: HistKey. Prompt: Key of record from where created. This field is hidden for the user</para>
	''' </summary>
	<DisplayName("HistKey"), Description("Feld: HistKeyFrom. <caption=HistKey> <fielduse=hidden> <prompt=Key of record from where created> <sort=2>")>
	<Display(Name:="HistKey", ShortName:="HistKey", Prompt:="Key of record from where created", AutoGenerateField:=False, AutoGenerateFilter:=False)>
	<EntityMemberMetadata(FieldName:="HistKeyFrom", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True,
		IsForeignKey:=True, PkTableName:="tblDocHdr", PkFieldName:="Key")>
	<Editable(False), Browsable(False)>
	Public Property HistKeyFrom As Guid?
		Get
			Return GetRowValue(Of Guid?)("HistKeyFrom")
		End Get
		Set(value As Guid?)
			' The third argument matches the relation name used by HistKeyFromObj. Keep both
			' strings identical when renaming.
			SetRowValue(Of Guid?)("HistKeyFrom", value, "HistKeyFromObj")
		End Set
	End Property
	''' <summary>
	''' Gets the related record of the table DocHdr
	''' <para>This field is visible for the user</para>
	''' </summary>
	<DisplayName("HistKey"), Description("Feld: HistKeyFrom. <caption=HistKey> <fielduse=hidden> <prompt=Key of record from where created> <sort=2>")>
	<Display(Name:="HistKey", ShortName:="HistKey", Prompt:="Key of record from where created", Order:=2, AutoGenerateField:=False, AutoGenerateFilter:=False)>
	<EntityMemberMetadata(FieldName:="HistKeyFrom", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True,
		IsForeignKey:=True, PkTableName:="tblDocHdr", PkFieldName:="Key")>
	<Editable(True), Browsable(True)>
	Public ReadOnly Property HistKeyFromObj As DocHdr
		Get
			' Without a Manager, nothing is looked up and nothing is cached. If FindItem finds no
			' DocHdr, the cache stays empty and the lookup runs again on every access.
			If GetRelObject(Of DocHdr)("HistKeyFromObj") Is Nothing AndAlso Manager Is Nothing Then
				Return Nothing
			ElseIf GetRelObject(Of DocHdr)("HistKeyFromObj") Is Nothing Then
				SetRelObject("HistKeyFromObj", Manager.DocHdrs.FindItem("Key", HistKeyFrom))
			End If
			Return GetRelObject(Of DocHdr)("HistKeyFromObj")
		End Get
	End Property
	''' <summary>
	''' Gets or sets the value of the member HistDate of the object
	''' <para>Caption: Histime. Prompt: Date time whenc created. This member is hidden for the user</para>
	''' </summary>
	<DisplayName("Histime"), Description("Feld: HistDate. <caption=Histime> <fielduse=hidden> <prompt=Date time whenc created> <sort=3>")>
	<Display(Name:="Histime", ShortName:="Histime", Prompt:="Date time whenc created", Order:=3, AutoGenerateField:=False, AutoGenerateFilter:=False)>
	<EntityMemberMetadata(FieldName:="HistDate", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)>
	<Editable(True), Browsable(True)>
	Public Property HistDate As Date?
		Get
			Return GetRowValue(Of Date?)("HistDate")
		End Get
		Set(value As Date?)
			SetRowValue(Of Date?)("HistDate", value)
		End Set
	End Property
	''' <summary>
	''' Gets or sets the value of the field DocTypeKey in the table DocHdrHist
	''' <para>Caption: Dokumententypschlüssel. Prompt: Schlüssel zu Dokumententyp. This field is hidden for the user</para>
	''' </summary>
	<DisplayName("Dokumententypschlüssel"), Description("Feld: DocTypeKey. Doctype like Invoice, Order, deliverypaper <caption=Dokumententypschlüssel> <fielduse=hidden> <prompt=Schlüssel zu Dokumententyp> <sort=4>")>
	<Display(Name:="Dokumententypschlüssel", Description:="Doctype like Invoice, Order, deliverypaper", ShortName:="Dokumententypschlüssel", Prompt:="Schlüssel zu Dokumententyp", AutoGenerateField:=False, AutoGenerateFilter:=False)>
	<EntityMemberMetadata(FieldName:="DocTypeKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True,
		IsForeignKey:=True, PkTableName:="tblDocType", PkFieldName:="Key")>
	<Editable(False), Browsable(False)>
	Public Property DocTypeKey As Guid?
		Get
			Return GetRowValue(Of Guid?)("DocTypeKey")
		End Get
		Set(value As Guid?)
			' "DocType" must stay equal to the relation name read in the DocType property.
			SetRowValue(Of Guid?)("DocTypeKey", value, "DocType")
		End Set
	End Property
	''' <summary>
	''' Gets the related record of the table DocType
	''' <para>This field is visible for the user</para>
	''' </summary>
	<DisplayName("Dokumententypschlüssel"), Description("Feld: DocTypeKey. Doctype like Invoice, Order, deliverypaper <caption=Dokumententypschlüssel> <fielduse=hidden> <prompt=Schlüssel zu Dokumententyp> <sort=4>")>
	<Display(Name:="Dokumententypschlüssel", Description:="Doctype like Invoice, Order, deliverypaper", ShortName:="Dokumententypschlüssel", Prompt:="Schlüssel zu Dokumententyp", Order:=4, AutoGenerateField:=False, AutoGenerateFilter:=False)>
	<EntityMemberMetadata(FieldName:="DocTypeKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True,
		IsForeignKey:=True, PkTableName:="tblDocType", PkFieldName:="Key")>
	<Editable(True), Browsable(True)>
	Public ReadOnly Property DocType As DocType
		Get
			' The DocType is resolved lazily from DocTypeKey through the Manager. Without a
			' Manager the result is Nothing.
			If GetRelObject(Of DocType)("DocType") Is Nothing AndAlso Manager Is Nothing Then
				Return Nothing
			ElseIf GetRelObject(Of DocType)("DocType") Is Nothing Then
				SetRelObject("DocType", Manager.DocTypes.FindItem("Key", DocTypeKey))
			End If
			Return GetRelObject(Of DocType)("DocType")
		End Get
	End Property
	''' <summary>
	''' Gets or sets the value of the field DocParamKey in the table DocHdrHist
	''' <para>Caption: Fakturaparameter. Prompt: Verwendete Fakturaparamter. This field is hidden for the user</para>
	''' </summary>
	<DisplayName("Fakturaparameter"), Description("Feld: DocParamKey. Doc parameters <caption=Fakturaparameter> <fielduse=hidden> <prompt=Verwendete Fakturaparamter> <sort=5>")>
	<Display(Name:="Fakturaparameter", Description:="Doc parameters", ShortName:="Fakturaparameter", Prompt:="Verwendete Fakturaparamter", AutoGenerateField:=False, AutoGenerateFilter:=False)>
	<EntityMemberMetadata(FieldName:="DocParamKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True,
		IsForeignKey:=True, PkTableName:="tblDocParams", PkFieldName:="Key")>
	<Editable(False), Browsable(False)>
	Public Property DocParamKey As Guid?
		Get
			Return GetRowValue(Of Guid?)("DocParamKey")
		End Get
		Set(value As Guid?)
			' "DocParam" must stay equal to the relation name read in the DocParam property.
			SetRowValue(Of Guid?)("DocParamKey", value, "DocParam")
		End Set
	End Property
	''' <summary>
	''' Gets the related record of the table DocParam
	''' <para>This field is visible for the user</para>
	''' </summary>
	<DisplayName("Fakturaparameter"), Description("Feld: DocParamKey. Doc parameters <caption=Fakturaparameter> <fielduse=hidden> <prompt=Verwendete Fakturaparamter> <sort=5>")>
	<Display(Name:="Fakturaparameter", Description:="Doc parameters", ShortName:="Fakturaparameter", Prompt:="Verwendete Fakturaparamter", Order:=5, AutoGenerateField:=False, AutoGenerateFilter:=False)>
	<EntityMemberMetadata(FieldName:="DocParamKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True,
		IsForeignKey:=True, PkTableName:="tblDocParams", PkFieldName:="Key")>
	<Editable(True), Browsable(True)>
	Public ReadOnly Property DocParam As DocParam
		Get
			' The DocParam is resolved lazily from DocParamKey through the Manager. Without a
			' Manager the result is Nothing.
			If GetRelObject(Of DocParam)("DocParam") Is Nothing AndAlso Manager Is Nothing Then
				Return Nothing
			ElseIf GetRelObject(Of DocParam)("DocParam") Is Nothing Then
				SetRelObject("DocParam", Manager.DocParams.FindItem("Key", DocParamKey))
			End If
			Return GetRelObject(Of DocParam)("DocParam")
		End Get
	End Property
	''' <summary>
	''' Gets or sets the value of the field DocNr in the table DocHdrHist
	''' <para>Caption: Dokument-Nr.. Prompt: Nummer des Dokuemntes (Eindeutig). This field is visible for the user</para>
	''' </summary>
	<DisplayName("Dokument-Nr."), Description("Feld: DocNr. Number of the Doc (can be alpha & numeric) with optional generation based on parameter <caption=Dokument-Nr.> <fielduse=edit> <prompt=Nummer des Dokuemntes (Eindeutig)> <sort=6>")>
	<Display(Name:="Dokument-Nr.", Description:="Number of the Doc (can be alpha & numeric) with optional generation based on parameter", ShortName:="Dokument-Nr.", Prompt:="Nummer des Dokuemntes (Eindeutig)", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="DocNr", Usage:=Usage.Edit, MaxLength:=25)>
	<Editable(True), Browsable(True)>
	Public Property DocNr As String
		Get
			' DocNr reads as "" when null.
			Return GetRowValue(Of String)("DocNr", "")
		End Get
		Set(value As String)
			SetRowValue(Of String)("DocNr", value)
		End Set
	End Property
	''' <summary>
	''' Gets or sets the value of the member InvNbr of the object
	''' <para>Caption: Fakturanummer. Prompt: Fakturanummer. This member is visible for the user</para>
	''' </summary>
	<DisplayName("Fakturanummer"), Description("Feld: InvNbr. Invoicenumber <caption=Fakturanummer> <fielduse=edit> <prompt=Fakturanummer> <sort=7>")>
	<Display(Name:="Fakturanummer", Description:="Invoicenumber", ShortName:="Fakturanummer", Prompt:="Fakturanummer", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="InvNbr", Usage:=Usage.Edit, MaxLength:=25)>
	<Editable(True), Browsable(True)>
	Public Property InvNbr As String
		Get
			Return GetRowValue(Of String)("InvNbr")
		End Get
		Set(value As String)
			SetRowValue(Of String)("InvNbr", value)
		End Set
	End Property
	''' <summary>
	''' Gets or sets the value of the member DeliveryDate of the object
	''' <para>Caption: Lieferdatum. Prompt: Datum derLieferung. This member is visible for the user</para>
	''' </summary>
	<DisplayName("Lieferdatum"), Description("Feld: DeliveryDate. Deliverydate <caption=Lieferdatum> <fielduse=edit> <prompt=Datum derLieferung> <sort=8>")>
	<Display(Name:="Lieferdatum", Description:="Deliverydate", ShortName:="Lieferdatum", Prompt:="Datum derLieferung", Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="DeliveryDate", Usage:=Usage.Edit)>
	<Editable(True), Browsable(True)>
	Public Property DeliveryDate As Date?
		Get
			Return GetRowValue(Of Date?)("DeliveryDate")
		End Get
		Set(value As Date?)
			SetRowValue(Of Date?)("DeliveryDate", value)
		End Set
	End Property
	''' <summary>
	''' Gets or sets the value of the member InvDate of the object
	''' <para>Caption: Fakturadatum. Prompt: Datum der Faktura. This member is visible for the user</para>
	''' </summary>
	<DisplayName("Fakturadatum"), Description("Feld: InvDate. Invoicedate <caption=Fakturadatum> <fielduse=edit> <prompt=Datum der Faktura> <sort=9>")>
	<Display(Name:="Fakturadatum", Description:="Invoicedate", ShortName:="Fakturadatum", Prompt:="Datum der Faktura", Order:=9, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="InvDate", Usage:=Usage.Edit)>
	<Editable(True), Browsable(True)>
	Public Property InvDate As Date?
		Get
			Return GetRowValue(Of Date?)("InvDate")
		End Get
		Set(value As Date?)
			SetRowValue(Of Date?)("InvDate", value)
		End Set
	End Property
	''' <summary>
	''' Gets or sets the value of the member CreationDate of the object
	''' <para>Caption: Erstellungsdatum. Prompt: Datum der Erstellung. This member is visible for the user</para>
	''' </summary>
	<DisplayName("Erstellungsdatum"), Description("Feld: CreationDate. Date of creation of doc <caption=Erstellungsdatum> <fielduse=edit> <prompt=Datum der Erstellung> <sort=10>")>
	<Display(Name:="Erstellungsdatum", Description:="Date of creation of doc", ShortName:="Erstellungsdatum", Prompt:="Datum der Erstellung", Order:=10, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="CreationDate", Usage:=Usage.Edit)>
	<Editable(True), Browsable(True)>
	Public ReadOnly Property CreationDate As DateTime
		Get
			' A null CreationDate is reported as 1900-01-01 00:00 instead of Nothing.
			Return GetRowValue(Of DateTime)("CreationDate", New Date(1900, 1, 1, 0, 0, 0))
		End Get
	End Property
	''' <summary>
	''' Gets or sets the value of the member PrintingDate of the object
	''' <para>Caption: Druckdatum. Prompt: Dateum des Druckens. This member is visible for the user</para>
	''' </summary>
	<DisplayName("Druckdatum"), Description("Feld: PrintingDate. Last Printingdate <caption=Druckdatum> <fielduse=edit> <prompt=Dateum des Druckens> <sort=11>")>
	<Display(Name:="Druckdatum", Description:="Last Printingdate", ShortName:="Druckdatum", Prompt:="Dateum des Druckens", Order:=11, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="PrintingDate", Usage:=Usage.Edit)>
	<Editable(True), Browsable(True)>
	Public Property PrintingDate As Date?
		Get
			Return GetRowValue(Of Date?)("PrintingDate")
		End Get
		Set(value As Date?)
			SetRowValue(Of Date?)("PrintingDate", value)
		End Set
	End Property
	''' <summary>
	''' Gets or sets the value of the member InvoiceRunNbr of the object
	''' <para>Caption: Fakturalaufnummer. Prompt: Nummer des Fakturalaufs <sort=19. This member is visible for the user</para>
	''' </summary>
	<DisplayName("Fakturalaufnummer"), Description("Feld: InvoiceRunNbr. Possible invoice run number if generated <caption=Fakturalaufnummer> <fielduse=edit> <prompt=Nummer des Fakturalaufs <sort=19> <sort=12>")>
	<Display(Name:="Fakturalaufnummer", Description:="Possible invoice run number if generated", ShortName:="Fakturalaufnummer", Prompt:="Nummer des Fakturalaufs <sort=19", Order:=12, AutoGenerateField:=True, AutoGenerateFilter:=True)>
	<EntityMemberMetadata(FieldName:="InvoiceRunNbr", Usage:=Usage.Edit)>
	<Editable(True), Browsable(True)>
	Public Property InvoiceRunNbr As Integer?
		Get
			Return GetRowValue(Of Integer?)("InvoiceRunNbr")
		End Get
		Set(value As Integer?)
			SetRowValue(Of Integer?)("InvoiceRunNbr", value)
		End Set
	End Property
#End Region

#End Region


End Class
