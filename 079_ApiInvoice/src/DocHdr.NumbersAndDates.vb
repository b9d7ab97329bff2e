' Partial definition of the document header row, exposing its persisted columns as typed
' properties and its related records as lazily loaded objects. Each column property reads and
' writes through GetRowValue and SetRowValue using the column name as key. Each related object is
' looked up once through the manager and cached with SetRelObject, then returned from GetRelObject
' on later reads. Foreign-key setters pass the name of their matching relation property as a third
' argument to SetRowValue. After the header is saved, pending changes on its parameter record are
' saved too. A private helper formats the invoice delivery address either from a linked address
' record or from address fields stored on the document itself.
Imports System.ComponentModel
Imports Ixtelix.Data
Imports Api.Address
Imports System.ComponentModel.DataAnnotations
Imports Api.Parts


Partial Public Class DocHdr
    Inherits Ixtelix.Data.DataRowObject(Of InvoiceManager)
    Implements IDocHdr


#Region " Private functions "
    ''' <summary>
    ''' Returns the invoice delivery address as text, either on one line or on several. When
    ''' InvDeliveryAdrInDoc is False, it formats the linked InvDeliveryAddress record. Otherwise it
    ''' builds the text from the InvDelAdr* fields on this header. Blank or whitespace-only fields
    ''' are skipped. For example, with name "A", street "Main 1", zip "8000" and place "Town", a
    ''' one-line call gives "A, Main 1, 8000 Town". A multi-line call gives the same parts with
    ''' CR/LF in place of ", ".
    ''' </summary>
    Private Function GetFullInvoiceDeliveryAddress(ByVal oneLine As Boolean) As String
        Dim result As String
        ' The separator goes between address blocks (names, street, PO box, zip/place). It is ", "
        ' for a single line and vbCrLf for multi-line output.
        Dim separator As String = ", "
        If Not oneLine Then
            separator = vbCrLf
        End If
        If Not InvDeliveryAdrInDoc Then
            ' The linked record is typed only as a generic data row. If it is not an
            ' Api.Address.Address, or nothing is linked, the result is an empty string rather than
            ' an error.
            Dim adr As Api.Address.Address = TryCast(InvDeliveryAddress, Api.Address.Address)
            If adr Is Nothing Then
                result = ""
            Else
                result = adr.GetFullInvoiceAddress(oneLine)
            End If
        Else
            ' Name parts are joined with a single space. A space is added only when something
            ' precedes the part, so a missing Name1 does not leave a leading space.
            Dim sb As New System.Text.StringBuilder()
            If Not String.IsNullOrWhiteSpace(InvDelAdrName1) Then
                sb.Append(InvDelAdrName1)
            End If
            If Not String.IsNullOrWhiteSpace(InvDelAdrName2) Then
                If sb.Length > 0 Then
                    sb.Append(" ")
                End If
                sb.Append(InvDelAdrName2)
            End If
            If Not String.IsNullOrWhiteSpace(InvDelAdrName3) Then
                If sb.Length > 0 Then
                    sb.Append(" ")
                End If
                sb.Append(InvDelAdrName3)
            End If
            ' The street starts a new block, so it gets the separator when names were written
            ' before it.
            If Not String.IsNullOrWhiteSpace(InvDelAdrStreet) Then
                If sb.Length > 0 Then
                    sb.Append(separator)
                End If
                sb.Append(InvDelAdrStreet)
            End If
            Dim separated As Boolean = False
            ' The PO box is its own block and gets the separator when anything precedes it.
            If Not String.IsNullOrWhiteSpace(InvDelAdrPOBox) Then
                If Not separated AndAlso sb.Length > 0 Then
                    separated = True
                    sb.Append(separator)
                End If
                sb.Append(InvDelAdrPOBox)
            End If
            ' The flag is reset here so the zip/place pair can track whether a separator was
            ' written in front of it. This is what keeps zip and place on the same line.
            separated = False
            ' If text precedes the zip, a separator is written and the flag is set, so the place
            ' that follows is joined with a space instead.
            If Not String.IsNullOrWhiteSpace(InvDelAdrZip) Then
                If Not separated AndAlso sb.Length > 0 Then
                    separated = True
                    sb.Append(separator)
                End If
                sb.Append(InvDelAdrZip)
            End If
            ' The place gets a separator when the zip was blank or no separator was written before
            ' the zip. It gets a space when the zip already started a new block. Edge case: if
            ' only zip "8000" and place "Town" are filled, the zip starts the text without setting
            ' the flag, so the result is "8000, Town" on one line.
            If Not String.IsNullOrWhiteSpace(InvDelAdrPlace) Then
                If Not separated AndAlso sb.Length > 0 Then
                    separated = True
                    sb.Append(separator)
                ElseIf separated AndAlso sb.Length > 0 Then
                    sb.Append(" ")
                End If
                sb.Append(InvDelAdrPlace)
            End If
            result = sb.ToString()
        End If
        Return result
    End Function
#End Region


#Region " Constructors "
    ''' <summary>
    ''' After the header is saved, its parameter record is saved as well, but only when it holds
    ''' unsaved changes. Reading DocParam here can itself trigger the lookup through
    ''' Manager.DocParams if the record was not cached yet.
    ''' </summary>
    Private Sub DocHdr_AfterSaving(ByVal sender As Object, ByVal e As Ixtelix.Data.SavingEventArgs) Handles Me.AfterSaving
        If Not DocParam Is Nothing AndAlso DocParam.HasChanges Then DocParam.Save(False)
    End Sub
#End Region


#Region " Relationobjects "
    ''' <summary>
    ''' Child detail collection of this header. It is created on first access with this header's
    ''' manager and the header itself, then cached, so every later read returns the same instance.
    ''' </summary>
    <DisplayName("Fakturadetails"), Browsable(False)>
    Public ReadOnly Property DocDetails As DocDetails
        Get
            ' The instance is created only when nothing is cached under "DocDetails". It is then
            ' read back from the cache, so callers never get a second, separate collection.
            If GetRelObject(Of DocDetails)("DocDetails") Is Nothing Then SetRelObject("DocDetails", New DocDetails(Manager, Me))
            Return GetRelObject(Of DocDetails)("DocDetails")
        End Get
    End Property

    ''' <summary>
    ''' History collection of this header, created lazily and cached under "DocHdrHists" in the same
    ''' way as DocDetails.
    ''' </summary>
    <DisplayName("Dokumentenhistorie"), Browsable(False)>
    Public ReadOnly Property DocHdrHists As DocHdrHists
        Get
            If GetRelObject(Of DocHdrHists)("DocHdrHists") Is Nothing Then SetRelObject("DocHdrHists", New DocHdrHists(Manager, Me))
            Return GetRelObject(Of DocHdrHists)("DocHdrHists")
        End Get
    End Property

#End Region

#Region " Persistent properties "

    ''' <summary>
    ''' Primary key of the header row. It is hidden from display, search and filter, and cannot be
    ''' set through this property.
    ''' </summary>
    <DisplayName("Key")> <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
    <DataAnnotations.Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
    <DataAnnotations.Editable(True)> <Browsable(False)>
    Public ReadOnly Property Key As Guid
        Get
            Return GetRowValue(Of Guid)("Key")
        End Get
    End Property
    ''' <summary>
    ''' Raw foreign key into tblDocType. It is hidden and marked not editable; editing is meant to
    ''' go through the DocType property, which carries the same field metadata.
    ''' </summary>
    <DisplayName("Dokumententypschlüssel")> <Description("Feld: DocTypeKey. Doctype like Invoice, Order, deliverypaper <caption=Dokumententypschlüssel> <fielduse=hidden> <prompt=Schlüssel zu Dokumententyp> <sort=2>")>
    <DataAnnotations.Display(Name:="Dokumententypschlüssel", Description:="Doctype like Invoice, Order, deliverypaper", ShortName:="Dokumententypschlüssel", Prompt:="Schlüssel zu Dokumententyp", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="DocTypeKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblDocType", PkFieldName:="Key")>
    <DataAnnotations.Editable(False)> <Browsable(False)>
    Public Property DocTypeKey As Guid?
        Get
            Return GetRowValue(Of Guid?)("DocTypeKey")
        End Get
        Set(ByVal Value As Guid?)
            ' The relation name "DocType" is passed along with the new key so the setter is tied
            ' to the cached DocType object of the same name.
            SetRowValue(Of Guid?)("DocTypeKey", Value, "DocType")
        End Set
    End Property
    ''' <summary>
    ''' Resolved document type for DocTypeKey. It shares the key's field metadata but is browsable
    ''' and editable, with display order 2.
    ''' </summary>
    <DisplayName("Dokumententypschlüssel")> <Description("Feld: DocTypeKey. Doctype like Invoice, Order, deliverypaper <caption=Dokumententypschlüssel> <fielduse=hidden> <prompt=Schlüssel zu Dokumententyp> <sort=2>")>
    <DataAnnotations.Display(Name:="Dokumententypschlüssel", Description:="Doctype like Invoice, Order, deliverypaper", ShortName:="Dokumententypschlüssel", Prompt:="Schlüssel zu Dokumententyp", AutoGenerateField:=False, AutoGenerateFilter:=False, Order:=2)>
    <EntityMemberMetadata(FieldName:="DocTypeKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblDocType", PkFieldName:="Key")>
    <DataAnnotations.Editable(True)> <Browsable(True)>
    Public ReadOnly Property [DocType] As DocType
        Get
            ' Lookup happens only while nothing is cached. Because a failed FindItem stores
            ' Nothing, a header whose key matches no type repeats the lookup on every read.
            If GetRelObject(Of DocType)("DocType") Is Nothing Then
                ' Without a manager there is no collection to search, so Nothing is returned and
                ' nothing is cached.
                If Manager Is Nothing Then Return Nothing
                SetRelObject("DocType", Manager.DocTypes.FindItem("Key", DocTypeKey))
            End If
            Return GetRelObject(Of DocType)("DocType")
        End Get
    End Property
    ''' <summary>
    ''' Raw foreign key into tblDocParams. It is hidden and not editable here; DocParam is the
    ''' browsable counterpart.
    ''' </summary>
    <DisplayName("Fakturaparameter")> <Description("Feld: DocParamKey. Doc parameters <caption=Fakturaparameter> <fielduse=hidden> <prompt=Verwendete Fakturaparamter> <sort=3>")>
    <DataAnnotations.Display(Name:="Fakturaparameter", Description:="Doc parameters", ShortName:="Fakturaparameter", Prompt:="Verwendete Fakturaparamter", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="DocParamKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblDocParams", PkFieldName:="Key")>
    <DataAnnotations.Editable(False)> <Browsable(False)>
    Public Property DocParamKey As Guid?
        Get
            Return GetRowValue(Of Guid?)("DocParamKey")
        End Get
        Set(ByVal Value As Guid?)
            SetRowValue(Of Guid?)("DocParamKey", Value, "DocParam")
        End Set
    End Property
    ''' <summary>
    ''' Parameter record for this header, resolved from DocParamKey through Manager.DocParams and
    ''' cached under "DocParam". The after-save handler above saves this record when it has changes.
    ''' </summary>
    <DisplayName("Fakturaparameter")> <Description("Feld: DocParamKey. Doc parameters <caption=Fakturaparameter> <fielduse=hidden> <prompt=Verwendete Fakturaparamter> <sort=3>")>
    <DataAnnotations.Display(Name:="Fakturaparameter", Description:="Doc parameters", ShortName:="Fakturaparameter", Prompt:="Verwendete Fakturaparamter", AutoGenerateField:=False, AutoGenerateFilter:=False, Order:=3)>
    <EntityMemberMetadata(FieldName:="DocParamKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblDocParams", PkFieldName:="Key")>
    <DataAnnotations.Editable(True)> <Browsable(True)>
    Public ReadOnly Property [DocParam] As DocParam
        Get
            ' Same lazy pattern as DocType: a missing manager returns Nothing uncached, and an
            ' unmatched key leaves the cache empty for the next read.
            If GetRelObject(Of DocParam)("DocParam") Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                SetRelObject("DocParam", Manager.DocParams.FindItem("Key", DocParamKey))
            End If
            Return GetRelObject(Of DocParam)("DocParam")
        End Get
    End Property
    ''' <summary>
    ''' Document number of up to 25 characters, editable, searchable and filterable.
    ''' </summary>
    <DisplayName("Dokument-Nr.")> <Description("Feld: DocNr. Number of the Doc (can be alpha & numeric) with optional generation based on parameter <caption=Dokument-Nr.> <fielduse=edit> <prompt=Nummer des Dokuemntes (Eindeutig)> <sort=4>")>
    <DataAnnotations.Display(Name:="Dokument-Nr.", Description:="Number of the Doc (can be alpha & numeric) with optional generation based on parameter", ShortName:="Dokument-Nr.", Prompt:="Nummer des Dokuemntes (Eindeutig)", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=4)>
    <EntityMemberMetadata(FieldName:="DocNr", Usage:=Usage.Edit, MaxLength:=25)>
    <DataAnnotations.Editable(True)> <Browsable(True)>
    Public Property [DocNr] As String
        Get
            ' A missing number reads as an empty string.
            Return GetRowValue(Of String)("DocNr", "")
        End Get
        Set(ByVal Value As String)
            SetRowValue(Of String)("DocNr", Value)
        End Set
    End Property
    ''' <summary>
    ''' Invoice number of up to 25 characters. Unlike DocNr, no default is passed to GetRowValue for
    ''' a missing value.
    ''' </summary>
    <DisplayName("Fakturanummer")> <Description("Feld: InvNbr. Invoicenumber <caption=Fakturanummer> <fielduse=edit> <prompt=Fakturanummer> <sort=5>")>
    <DataAnnotations.Display(Name:="Fakturanummer", Description:="Invoicenumber", ShortName:="Fakturanummer", Prompt:="Fakturanummer", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=5)>
    <EntityMemberMetadata(FieldName:="InvNbr", Usage:=Usage.Edit, MaxLength:=25)>
    <DataAnnotations.Editable(True)> <Browsable(True)>
    Public Property [InvNbr] As String
        Get
            Return GetRowValue(Of String)("InvNbr")
        End Get
        Set(ByVal Value As String)
            SetRowValue(Of String)("InvNbr", Value)
        End Set
    End Property
    ''' <summary>
    ''' Accounting number of up to 25 characters, read and written directly as the AccNbr column.
    ''' </summary>
    <DisplayName("Belegnummer")> <Description("Feld: AccNbr. Accounting number <caption=Belegnummer> <fielduse=edit> <prompt=Belegnummer für Finanzbuchhaltung> <sort=6>")>
    <DataAnnotations.Display(Name:="Belegnummer", Description:="Accounting number", ShortName:="Belegnummer", Prompt:="Belegnummer für Finanzbuchhaltung", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=6)>
    <EntityMemberMetadata(FieldName:="AccNbr", Usage:=Usage.Edit, MaxLength:=25)>
    <DataAnnotations.Editable(True)> <Browsable(True)>
    Public Property [AccNbr] As String
        Get
            Return GetRowValue(Of String)("AccNbr")
        End Get
        Set(ByVal Value As String)
            SetRowValue(Of String)("AccNbr", Value)
        End Set
    End Property
    ''' <summary>
    ''' Nullable delivery date; an unset date stays Nothing rather than a placeholder value.
    ''' </summary>
    <DisplayName("Lieferdatum")> <Description("Feld: DeliveryDate. Deliverydate <caption=Lieferdatum> <fielduse=edit> <prompt=Datum derLieferung> <sort=7>")>
    <DataAnnotations.Display(Name:="Lieferdatum", Description:="Deliverydate", ShortName:="Lieferdatum", Prompt:="Datum derLieferung", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=7)>
    <EntityMemberMetadata(FieldName:="DeliveryDate", Usage:=Usage.Edit)>
    <DataAnnotations.Editable(True)> <Browsable(True)>
    Public Property [DeliveryDate] As DateTime?
        Get
            Return GetRowValue(Of DateTime?)("DeliveryDate")
        End Get
        Set(ByVal Value As DateTime?)
            SetRowValue(Of DateTime?)("DeliveryDate", Value)
        End Set
    End Property

    ''' <summary>
    ''' Nullable invoice date, stored directly in the InvDate column.
    ''' </summary>
    <DisplayName("Fakturadatum")> <Description("Feld: InvDate. Invoicedate <caption=Fakturadatum> <fielduse=edit> <prompt=Datum der Faktura> <sort=8>")>
    <DataAnnotations.Display(Name:="Fakturadatum", Description:="Invoicedate", ShortName:="Fakturadatum", Prompt:="Datum der Faktura", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=8)>
    <EntityMemberMetadata(FieldName:="InvDate", Usage:=Usage.Edit)>
    <DataAnnotations.Editable(True)> <Browsable(True)>
    Public Property [InvDate] As DateTime?
        Get
            Return GetRowValue(Of DateTime?)("InvDate")
        End Get
        Set(ByVal Value As DateTime?)
            SetRowValue(Of DateTime?)("InvDate", Value)
        End Set
    End Property
    ''' <summary>
    ''' Creation date is read-only here and not nullable. A missing value is returned as 1 January
    ''' 1900, so callers must treat that date as "not set" rather than test for Nothing.
    ''' </summary>
    <DisplayName("Erstellungsdatum")> <Description("Feld: CreationDate. Date of creation of doc <caption=Erstellungsdatum> <fielduse=edit> <prompt=Datum der Erstellung> <sort=9>")>
    <DataAnnotations.Display(Name:="Erstellungsdatum", Description:="Date of creation of doc", ShortName:="Erstellungsdatum", Prompt:="Datum der Erstellung", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=9)>
    <EntityMemberMetadata(FieldName:="CreationDate", Usage:=Usage.Edit)>
    <DataAnnotations.Editable(True)> <Browsable(True)>
    Public ReadOnly Property [CreationDate] As DateTime
        Get
            Return GetRowValue(Of DateTime)("CreationDate", New DateTime(1900, 1, 1))
        End Get
    End Property
    ''' <summary>
    ''' Nullable last printing date, settable like the other nullable dates.
    ''' </summary>
    <DisplayName("Druckdatum")> <Description("Feld: PrintingDate. Last Printingdate <caption=Druckdatum> <fielduse=edit> <prompt=Datum des Druckens> <sort=10>")>
    <DataAnnotations.Display(Name:="Druckdatum", Description:="Last Printingdate", ShortName:="Druckdatum", Prompt:="Datum des Druckens", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=10)>
    <EntityMemberMetadata(FieldName:="PrintingDate", Usage:=Usage.Edit)>
    <DataAnnotations.Editable(True)> <Browsable(True)>
    Public Property [PrintingDate] As DateTime?
        Get
            Return GetRowValue(Of DateTime?)("PrintingDate")
        End Get
        Set(ByVal Value As DateTime?)
            SetRowValue(Of DateTime?)("PrintingDate", Value)
        End Set
    End Property
    ''' <summary>
    ''' Nullable invoice run number; Nothing when the header was not produced by a numbered run.
    ''' </summary>
    <DisplayName("Fakturalaufnummer")> <Description("Feld: InvoiceRunNbr. Possible invoice run number if generated <caption=Fakturalaufnummer> <fielduse=edit> <prompt=Nummer des Fakturalaufs <sort=19> <sort=11>")>
    <DataAnnotations.Display(Name:="Fakturalaufnummer", Description:="Possible invoice run number if generated", ShortName:="Fakturalaufnummer", Prompt:="Nummer des Fakturalaufs <sort=19", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=11)>
    <EntityMemberMetadata(FieldName:="InvoiceRunNbr", Usage:=Usage.Edit)>
    <DataAnnotations.Editable(True)> <Browsable(True)>
    Public Property [InvoiceRunNbr] As Integer?
        Get
            Return GetRowValue(Of Integer?)("InvoiceRunNbr")
        End Get
        Set(ByVal Value As Integer?)
            SetRowValue(Of Integer?)("InvoiceRunNbr", Value)
        End Set
    End Property
    ''' <summary>
    ''' Completion flag. A missing column value reads as False, so a header without a stored value
    ''' counts as not completed.
    ''' </summary>
    <DisplayName("Abgeschlossen")> <Description("Feld: InvCompleted. tru if completed <caption=Abgeschlossen> <fielduse=edit> <prompt=Rechnung/Dokument ist abgeschlossen> <sort=12>")>
    <DataAnnotations.Display(Name:="Abgeschlossen", Description:="tru if completed", ShortName:="Abgeschlossen", Prompt:="Rechnung/Dokument ist abgeschlossen", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=12)>
    <EntityMemberMetadata(FieldName:="InvCompleted", Usage:=Usage.Edit)>
    <DataAnnotations.Editable(True)> <Browsable(True)>
    Public Property [InvCompleted] As Boolean
        Get
            Return GetRowValue(Of Boolean)("InvCompleted", False)
        End Get
        Set(ByVal Value As Boolean)
            SetRowValue(Of Boolean)("InvCompleted", Value)
        End Set
    End Property
    ''' <summary>
    ''' Nullable completion date, kept as a separate column from the InvCompleted flag; neither
    ''' setter updates the other.
    ''' </summary>
    <DisplayName("Verrechnungsdatum")> <Description("Feld: InvCompleteDate. Bill completion date <caption=Verrechnungsdatum> <fielduse=edit> <prompt=Verrechnung/Abschlussdatum> <sort=13>")>
    <DataAnnotations.Display(Name:="Verrechnungsdatum", Description:="Bill completion date", ShortName:="Verrechnungsdatum", Prompt:="Verrechnung/Abschlussdatum", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=13)>
    <EntityMemberMetadata(FieldName:="InvCompleteDate", Usage:=Usage.Edit)>
    <DataAnnotations.Editable(True)> <Browsable(True)>
    Public Property [InvCompleteDate] As DateTime?
        Get
            Return GetRowValue(Of DateTime?)("InvCompleteDate")
        End Get
        Set(ByVal Value As DateTime?)
            SetRowValue(Of DateTime?)("InvCompleteDate", Value)
        End Set
    End Property
    ''' <summary>
    ''' Flag for handing over to accounting. A missing value reads as False, and the flag is stored
    ''' independently of AccDeliveredDate.
    ''' </summary>
    <DisplayName("Wurde an Buchhaltung übergeben")> <Description("Feld: AccDelivered. delivered to accounting <caption=Wurde an Buchhaltung übergeben> <fielduse=edit> <prompt=Rechnung/Dokument wurde an Buchhaltung übergeben> <sort=14>")>
    <DataAnnotations.Display(Name:="Wurde an Buchhaltung übergeben", Description:="delivered to accounting", ShortName:="Wurde an Buchhaltung übergeben", Prompt:="Rechnung/Dokument wurde an Buchhaltung übergeben", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=14)>
    <EntityMemberMetadata(FieldName:="AccDelivered", Usage:=Usage.Edit)>
    <DataAnnotations.Editable(True)> <Browsable(True)>
    Public Property [AccDelivered] As Boolean
        Get
            Return GetRowValue(Of Boolean)("AccDelivered", False)
        End Get
        Set(ByVal Value As Boolean)
            SetRowValue(Of Boolean)("AccDelivered", Value)
        End Set
    End Property
    ''' <summary>
    ''' Nullable hand-over date, written directly without touching AccDelivered.
    ''' </summary>
    <DisplayName("An Buchhaltung übergeben am")> <Description("Feld: AccDeliveredDate. delivered to accounting date <caption=An Buchhaltung übergeben am> <fielduse=edit> <prompt=Rechnung/Dokument wurde an Buchhaltung übergeben am> <sort=15>")>
    <DataAnnotations.Display(Name:="An Buchhaltung übergeben am", Description:="delivered to accounting date", ShortName:="An Buchhaltung übergeben am", Prompt:="Rechnung/Dokument wurde an Buchhaltung übergeben am", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=15)>
    <EntityMemberMetadata(FieldName:="AccDeliveredDate", Usage:=Usage.Edit)>
    <DataAnnotations.Editable(True)> <Browsable(True)>
    Public Property [AccDeliveredDate] As DateTime?
        Get
            Return GetRowValue(Of DateTime?)("AccDeliveredDate")
        End Get
        Set(ByVal Value As DateTime?)
            SetRowValue(Of DateTime?)("AccDeliveredDate", Value)
        End Set
    End Property
    ''' <summary>
    ''' Raw language code, a foreign key into tblLangCodes on its Code column and limited to 2
    ''' characters. It is hidden; LanguageCodeObj is the browsable form.
    ''' </summary>
    <DisplayName("Sprach Code")> <Description("Feld: LanguageCode. language Code from table tblLangCodes <caption=Sprach Code> <fielduse=edit> <prompt=Sprache für Rechnung, Lieferschein usw.> <sort=16>")>
    <DataAnnotations.Display(Name:="Sprach Code", Description:="language Code from table tblLangCodes", ShortName:="Sprach Code", Prompt:="Sprache für Rechnung, Lieferschein usw.", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="LanguageCode", Usage:=Usage.Edit, MaxLength:=2, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblLangCodes", PkFieldName:="Code")>
    <DataAnnotations.Editable(False)> <Browsable(False)>
    Public Property [LanguageCode] As String
        Get
            Return GetRowValue(Of String)("LanguageCode")
        End Get
        Set(ByVal Value As String)
            ' The relation name "LanguageCodeObj" is passed with the new code so the setter is
            ' tied to the cached language object.
            SetRowValue(Of String)("LanguageCode", Value, "LanguageCodeObj")
        End Set
    End Property
    ''' <summary>
    ''' Resolved language record. Its metadata omits NoFilter, unlike the raw code, so this form can
    ''' take part in filtering while still being excluded from search.
    ''' </summary>
    <DisplayName("Sprach Code")> <Description("Feld: LanguageCode. language Code from table tblLangCodes <caption=Sprach Code> <fielduse=edit> <prompt=Sprache für Rechnung, Lieferschein usw.> <sort=16>")>
    <DataAnnotations.Display(Name:="Sprach Code", Description:="language Code from table tblLangCodes", ShortName:="Sprach Code", Prompt:="Sprache für Rechnung, Lieferschein usw.", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=16)>
    <EntityMemberMetadata(FieldName:="LanguageCode", Usage:=Usage.Edit, MaxLength:=2, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblLangCodes", PkFieldName:="Code")>
    <DataAnnotations.Editable(True)> <Browsable(True)>
    Public ReadOnly Property [LanguageCodeObj] As Ixtelix.Data.DataRowObject
        Get
            ' The language table belongs to the application's base data, so the lookup needs a
            ' manager, an application and a base data manager. Any missing link returns Nothing
            ' without caching.
            If GetRelObject(Of Ixtelix.Data.DataRowObject)("LanguageCodeObj") Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                If Manager.Application Is Nothing Then Return Nothing
                If Manager.Application.BaseDataManager Is Nothing Then Return Nothing
                ' The match is made on the "Code" column rather than a key Guid, because the
                ' foreign key points at tblLangCodes.Code.
                SetRelObject("LanguageCodeObj", Manager.Application.BaseDataManager.LangCodes.FindItem("Code", LanguageCode))
            End If
            Return GetRelObject(Of Ixtelix.Data.DataRowObject)("LanguageCodeObj")
        End Get
    End Property
    ''' <summary>
    ''' Raw foreign key of the invoice address into tblAddresses. It is hidden and not editable;
    ''' InvAddress carries the resolved record.
    ''' </summary>
    <DisplayName("Rechnungsadresse")> <Description("Feld: InvAddressKey. Key to invoice adress <caption=Rechnungsadresse> <fielduse=hidden> <prompt=Adresskey Invoiceadress> <sort=17>")>
    <DataAnnotations.Display(Name:="Rechnungsadresse", Description:="Key to invoice adress", ShortName:="Rechnungsadresse", Prompt:="Adresskey Invoiceadress", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="InvAddressKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key")>
    <DataAnnotations.Editable(False)> <Browsable(False)>
    Public Property [InvAddressKey] As Guid?
        Get
            Return GetRowValue(Of Guid?)("InvAddressKey")
        End Get
        Set(ByVal Value As Guid?)
            SetRowValue(Of Guid?)("InvAddressKey", Value, "InvAddress")
        End Set
    End Property
    ''' <summary>
    ''' Invoice address record, found through the application's address manager by its Key column
    ''' and cached under "InvAddress".
    ''' </summary>
    <DisplayName("Rechnungsadresse")> <Description("Feld: InvAddressKey. Key to invoice adress <caption=Rechnungsadresse> <fielduse=hidden> <prompt=Adresskey Invoiceadress> <sort=17>")>
    <DataAnnotations.Display(Name:="Rechnungsadresse", Description:="Key to invoice adress", ShortName:="Rechnungsadresse", Prompt:="Adresskey Invoiceadress", AutoGenerateField:=False, AutoGenerateFilter:=False, Order:=17)>
    <EntityMemberMetadata(FieldName:="InvAddressKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key")>
    <DataAnnotations.Editable(True)> <Browsable(True)>
    Public ReadOnly Property [InvAddress] As Ixtelix.Data.DataRowObject
        Get
            ' The address lookup needs the full manager, application and address manager chain.
            ' Any missing link returns Nothing uncached, so a later read can still succeed once
            ' the chain exists.
            If GetRelObject(Of Ixtelix.Data.DataRowObject)("InvAddress") Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                If Manager.Application Is Nothing Then Return Nothing
                If Manager.Application.AddressManager Is Nothing Then Return Nothing
                SetRelObject("InvAddress", Manager.Application.AddressManager.Addresses.FindItem("Key", InvAddressKey))
            End If
            Return GetRelObject(Of Ixtelix.Data.DataRowObject)("InvAddress")
        End Get
    End Property
    ''' <summary>
    ''' Raw foreign key of the invoice delivery address into tblAddresses, hidden in favour of
    ''' InvDeliveryAddress.
    ''' </summary>
    <DisplayName("Rechnungslieferadresse")> <Description("Feld: InvDeliveryAddressKey. Key to invoice delivery adress <caption=Rechnungslieferadresse> <fielduse=hidden> <prompt=invAdressdeliverykey Invoiceadress> <sort=18>")>
    <DataAnnotations.Display(Name:="Rechnungslieferadresse", Description:="Key to invoice delivery adress", ShortName:="Rechnungslieferadresse", Prompt:="invAdressdeliverykey Invoiceadress", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="InvDeliveryAddressKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key")>
    <DataAnnotations.Editable(False)> <Browsable(False)>
    Public Property [InvDeliveryAddressKey] As Guid?
        Get
            Return GetRowValue(Of Guid?)("InvDeliveryAddressKey")
        End Get
        Set(ByVal Value As Guid?)
            SetRowValue(Of Guid?)("InvDeliveryAddressKey", Value, "InvDeliveryAddress")
        End Set
    End Property
    ''' <summary>
    ''' Linked delivery address record. GetFullInvoiceDeliveryAddress formats it when the address is
    ''' not stored on the document itself.
    ''' </summary>
    <DisplayName("Rechnungslieferadresse")> <Description("Feld: InvDeliveryAddressKey. Key to invoice delivery adress <caption=Rechnungslieferadresse> <fielduse=hidden> <prompt=invAdressdeliverykey Invoiceadress> <sort=18>")>
    <DataAnnotations.Display(Name:="Rechnungslieferadresse", Description:="Key to invoice delivery adress", ShortName:="Rechnungslieferadresse", Prompt:="invAdressdeliverykey Invoiceadress", AutoGenerateField:=False, AutoGenerateFilter:=False, Order:=18)>
    <EntityMemberMetadata(FieldName:="InvDeliveryAddressKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key")>
    <DataAnnotations.Editable(True)> <Browsable(True)>
    Public ReadOnly Property [InvDeliveryAddress] As Ixtelix.Data.DataRowObject
        Get
            ' Same guarded lazy lookup as InvAddress, using InvDeliveryAddressKey and the cache
            ' entry "InvDeliveryAddress".
            If GetRelObject(Of Ixtelix.Data.DataRowObject)("InvDeliveryAddress") Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                If Manager.Application Is Nothing Then Return Nothing
                If Manager.Application.AddressManager Is Nothing Then Return Nothing
                ' A Nothing key or an unmatched key leaves the cache empty. In that case the
                ' delivery address text built from this record is an empty string.
                SetRelObject("InvDeliveryAddress", Manager.Application.AddressManager.Addresses.FindItem("Key", InvDeliveryAddressKey))
            End If
            Return GetRelObject(Of Ixtelix.Data.DataRowObject)("InvDeliveryAddress")
        End Get
    End Property
#End Region

End Class 'DocHdr
