' Wraps one billable source entry (a Cleaned, a WasteData or an ObjectItem) in a single record
' shape that the invoice generator can sort, print and mark as billed. Each constructor rejects
' null, stores the source in its matching field, tags SrcType and calls the matching Init
' overload. That overload copies quantity, date, price, text code, addresses and display strings
' into private fields once. Those snapshot values are read through read-only properties. The
' invoicing-state properties instead read and write straight through to the wrapped source, chosen
' by SrcType, so changes made through them land on the source object itself.
Imports System.Text
Imports Api.Base
Imports Api.Parts
Imports Api.ContainersCleaning
Imports Api.Address
Imports Api.Balance

''' <summary>
''' Datensatz zum Generieren von Faktura-Rechnungen.
''' </summary>
Friend Class InvGenRecord
    ''' <summary>
    ''' Exactly one of these three holds the wrapped source, the one matching _SrcType; the other
    ''' two stay Nothing for the record's lifetime.
    ''' </summary>
    Private ReadOnly srcCleaned As Cleaned = Nothing
    Private ReadOnly srcWasteData As WasteData = Nothing
    Private ReadOnly srcObjectItem As ObjectItem = Nothing

#Region "Properties"

    ''' <summary>
    ''' Filled once by the Init overload for the source type and never reassigned afterwards, so
    ''' these values reflect the source as it was at construction, apart from changes inside
    ''' referenced objects.
    ''' </summary>
    Private _ObjectItem As ObjectItem
    Private _WasteType As WasteType
    Private _Number As Decimal
    Private _DetailDate As DateTime
    Private _Price1 As Decimal
    Private _TextCode1 As TextBlock
    Private _AdrKey As Guid
    Private _Location As Address.Address
    Private _InvAdrKey As Guid
    Private _InvoiceAdr As Address.Address
    Private _GrpAdrKey As Guid
    Private _GrpAdr As Address.Address
    Private _InvoiceAdrString As String
    Private _InvoicePerCode As InvCollective
    Private _LocationString As String
    Private _HasInvoiceAdr As Boolean
    Private _ObjectTypeString As String
    Private _ObjectItemString As String

#End Region

#Region "Sub New"

    ''' <summary>
    ''' Wraps a cleaning entry; a null source throws ArgumentNullException before any field is set.
    ''' </summary>
    Public Sub New(ByVal source As Cleaned)
    if source is nothing   then
      Throw new ArgumentNullException("source")
    End If

    _SrcType = SourceType.Cleaneds
    srcCleaned = source

    ' Init runs last so the snapshot is read from the source just stored.
    Init(srcCleaned)
  End Sub

    ''' <summary>
    ''' Wraps a weighed waste entry; these are the only records UpdateWasteRecAdresses acts on.
    ''' </summary>
    Public Sub New(ByVal source As WasteData)
	if(source is nothing) Then
      Throw new ArgumentNullException("source")
    End If

    _SrcType = SourceType.WasteDatas
    srcWasteData = source

    Init(srcWasteData)
  End Sub

    ''' <summary>
    ''' Wraps an object item directly; Init(ObjectItem) then fixes the quantity at one and picks the
    ''' big or small price.
    ''' </summary>
    Public Sub New(ByVal source As ObjectItem)
	if(source is nothing) Then
      Throw new ArgumentNullException("source")
    End If

    _SrcType = SourceType.ObjectItem
    srcObjectItem = source

    Init(srcObjectItem)
  End Sub

#End Region


#Region "Getter Properties"

  ''' <summary>
  ''' Set only by the constructors, always to one of three values; it decides which source field
  ''' every pass-through property uses.
  ''' </summary>
  Private _SrcType As SourceType

    Friend ReadOnly Property SrcType() As SourceType
    Get
    Return _SrcType
    End Get
  End Property

    Public ReadOnly Property ObjectItem() As ObjectItem
    Get
    Return _ObjectItem
    End Get
  End Property

    Public ReadOnly Property WasteType() As WasteType
    Get
    Return _WasteType
    End Get
  End Property

    Public ReadOnly Property Number() As Decimal
    Get
    Return _Number
    End Get
  End Property

    Public ReadOnly Property DetailDate() As DateTime
    Get
    Return _DetailDate
    End Get
  End Property

    Public ReadOnly Property Price1() As Decimal
    Get
    Return _Price1
    End Get
  End Property

    Public ReadOnly Property TextCode1() As TextBlock
    Get
        Return _TextCode1
    End Get
  End Property

    Public ReadOnly Property AdrKey() As Guid
    Get
    Return _AdrKey
    End Get
  End Property

    ''' <summary>
    ''' Location and GrpAdr are filled from the same source call in every Init overload, as are
    ''' AdrKey and GrpAdrKey, so the group pair always matches the location pair.
    ''' </summary>
    Public ReadOnly Property Location() As Address.Address
    Get
    Return _Location
    End Get
  End Property

    Public ReadOnly Property InvAdrKey() As Guid
    Get
    Return _InvAdrKey
    End Get
  End Property

    ''' <summary>
    ''' For ObjectItem sources this is the invoice address when one is set, otherwise the place
    ''' address (see GetInvAdr), so it can be non-null while HasInvoiceAdr is False.
    ''' </summary>
    Public ReadOnly Property InvoiceAdr() As Address.Address
    Get
    Return _InvoiceAdr
    End Get
  End Property

    Public ReadOnly Property GrpAdrKey() As Guid
    Get
    Return _GrpAdrKey
    End Get
  End Property

    Public ReadOnly Property GrpAdr() As Address.Address
    Get
    Return _GrpAdr
    End Get
  End Property

    Public ReadOnly Property InvoiceAdrString() As String
    Get
    Return _InvoiceAdrString
    End Get
  End Property

    ''' <summary>
    ''' ToString writes this as its integer enum value, and InvGenSource uses it as the second sort
    ''' key after the invoice address text.
    ''' </summary>
    Public ReadOnly Property InvoicePerCode() As InvCollective
    Get
    Return _InvoicePerCode
    End Get
  End Property

    Public ReadOnly Property LocationString() As String
    Get
    Return _LocationString
    End Get
  End Property

    Public ReadOnly Property ObjectTypeString() As String
    Get
    Return _ObjectTypeString
    End Get
  End Property

    Public ReadOnly Property ObjectItemString() As String
    Get
    Return _ObjectItemString
    End Get
  End Property

    ''' <summary>
    ''' For ObjectItem sources this is True only when a separate invoice address is set on the item;
    ''' the place-address fallback does not count.
    ''' </summary>
    Public ReadOnly Property HasInvoiceAdr() As Boolean
    Get
    Return _HasInvoiceAdr
    End Get
    End Property

#End Region

#Region "RaiseChangeEvents"

    ''' <summary>
    ''' Forwarded to the wrapped source; because the constructors always set one of the three
    ''' handled types, the Case Else branches here are not reached.
    ''' </summary>
    Public Property RaiseChangeEvents() As Boolean
        Get
            Select Case SrcType
                Case SourceType.Cleaneds
                    Return srcCleaned.RaiseChangeEvents
                Case SourceType.WasteDatas
                    Return srcWasteData.RaiseChangeEvents
                Case SourceType.ObjectItem
                    Return srcObjectItem.RaiseChangeEvents
                Case Else
                    Return False
            End Select
        End Get
        Set(value As Boolean)
            Select Case SrcType
                Case SourceType.Cleaneds
                    srcCleaned.RaiseChangeEvents = value
                Case SourceType.WasteDatas
                    srcWasteData.RaiseChangeEvents = value
                Case SourceType.ObjectItem
                    srcObjectItem.RaiseChangeEvents = value
                Case Else
                    Return
            End Select
        End Set
    End Property

#End Region

#Region "Data <-> WasteBalance"

    ''' <summary>
    ''' ObjectItem sources have no closed flag here: the getter reports False and the setter
    ''' discards the value.
    ''' </summary>
    Public Property Closed() As Boolean
        Get
            Select Case SrcType
                Case SourceType.Cleaneds
                    Return srcCleaned.Closed
                Case SourceType.WasteDatas
                    Return srcWasteData.Closed
                Case Else
                    Return False
            End Select
        End Get
        Set(value As Boolean)
            Select Case SrcType
                Case SourceType.Cleaneds
                    srcCleaned.Closed = value
                Case SourceType.WasteDatas
                    srcWasteData.Closed = value
                Case Else
                    Return
            End Select
        End Set
    End Property

    ''' <summary>
    ''' For ObjectItem sources the getter returns 0, not Nothing, so the result has a value even
    ''' then; the setter ignores the value.
    ''' </summary>
    Public Property InvoiceRunNbr() As Integer?
        Get
            Select Case SrcType
                Case SourceType.Cleaneds
                    Return srcCleaned.InvoiceRunNbr
                Case SourceType.WasteDatas
                    Return srcWasteData.InvoiceRunNbr
                Case Else
                    Return 0
            End Select
        End Get
        Set(value As Integer?)
            Select Case SrcType
                Case SourceType.Cleaneds
                    srcCleaned.InvoiceRunNbr = value
                Case SourceType.WasteDatas
                    srcWasteData.InvoiceRunNbr = value
                Case Else
                    Return
            End Select
        End Set
    End Property

    ''' <summary>
    ''' For ObjectItem sources the invoice number is kept in IdentDocHdrNbr, and both directions map
    ''' to that member.
    ''' </summary>
    Public Property InvoiceNbr() As String
        Get
            Select Case SrcType
                Case SourceType.Cleaneds
                    Return srcCleaned.InvoiceNbr
                Case SourceType.WasteDatas
                    Return srcWasteData.InvoiceNbr
                Case SourceType.ObjectItem
                    Return srcObjectItem.IdentDocHdrNbr
                Case Else
                    Return ""
            End Select
        End Get
        Set(value As String)
            Select Case SrcType
                Case SourceType.Cleaneds
                    srcCleaned.InvoiceNbr = value
                Case SourceType.WasteDatas
                    srcWasteData.InvoiceNbr = value
                Case SourceType.ObjectItem
                    srcObjectItem.IdentDocHdrNbr = value
                Case Else
                    Return
            End Select
        End Set
    End Property

    ''' <summary>
    ''' For ObjectItem sources the invoiced flag maps to IdentPriceCharged in both directions.
    ''' </summary>
    Public Property Invoiced() As Boolean
        Get
            Select Case SrcType
                Case SourceType.Cleaneds
                    Return srcCleaned.Invoiced
                Case SourceType.WasteDatas
                    Return srcWasteData.Invoiced
                Case SourceType.ObjectItem
                    Return srcObjectItem.IdentPriceCharged
                Case Else
                    Return False
            End Select
        End Get
        Set(value As Boolean)
            Select Case SrcType
                Case SourceType.Cleaneds
                    srcCleaned.Invoiced = value
                Case SourceType.WasteDatas
                    srcWasteData.Invoiced = value
                Case SourceType.ObjectItem
                    srcObjectItem.IdentPriceCharged = value
                Case Else
                    Return
            End Select
        End Set
    End Property

#End Region


#Region "Functions"

  ''' <summary>
  ''' Joins object item text, number, invoice address, collective code and location with " - ". The
  ''' number and the code always appear, while empty text parts are skipped. Example: no object
  ''' item, Number 2, invoice address "A", code value n and location "L" give "2 - A - n - L".
  ''' </summary>
  Public Overrides Function ToString() As String
    Dim tmpStr As New System.Text.StringBuilder

    If ObjectItem IsNot Nothing Then
      tmpStr.Append(ObjectItem.ToString)
    End If

    ' The separator is added only when the object item produced text, so a record without one
    ' starts directly with the number.
    If tmpStr.Length > 0 Then
      tmpStr.Append(" - ")
    End If

    tmpStr.Append(Number)

    If Not String.IsNullOrWhiteSpace(InvoiceAdrString) Then
      tmpStr.Append(" - ")
      tmpStr.Append(InvoiceAdrString)
    End If

    tmpStr.Append(" - ")
    tmpStr.Append(CInt(InvoicePerCode))

    If Not String.IsNullOrWhiteSpace(LocationString) Then
      tmpStr.Append(" - ")
      tmpStr.Append(LocationString)
    End If

    Return tmpStr.ToString
  End Function

    ''' <summary>
    ''' Builds log text of at most two lines. The invoice address line is left out when it equals
    ''' the location ignoring case, so an item billed to its own place logs only the "Standort"
    ''' line.
    ''' </summary>
    Public Function LogAdrText() As String
        Dim tmpStr As New System.Text.StringBuilder

        If Not String.IsNullOrWhiteSpace(LocationString) Then
            tmpStr.Append("Standort: ")
            tmpStr.Append(LocationString)
        End If

        If Not String.IsNullOrWhiteSpace(InvoiceAdrString) AndAlso Not String.Equals(LocationString, InvoiceAdrString, StringComparison.CurrentCultureIgnoreCase) Then
            ' A line break is inserted only when a location line already precedes it.
            If tmpStr.Length > 0 Then
                tmpStr.AppendLine()
            End If

            tmpStr.Append("Rechnungsadresse: ")
            tmpStr.Append(InvoiceAdrString)
        End If

        Return tmpStr.ToString()
    End Function

#End Region

#Region "Init Code"

    ''' <summary>
    ''' Cleaned entries carry no waste type. A null NbrCleaned becomes quantity 0 through
    ''' GetValueOrDefault before the conversion to Decimal.
    ''' </summary>
    Private Sub Init(ByVal source As Cleaned)
        _ObjectItem = source.ObjectItem
        _WasteType = Nothing
        _Number = CType(source.NbrCleaned.GetValueOrDefault, Decimal)
        _DetailDate = source.CleanDate
        _Price1 = source.Price1
        _TextCode1 = source.TextCode1
        _AdrKey = source.AdrKey
        _Location = source.GetLocation
        _InvAdrKey = source.GetInvAdrKey
        _InvoiceAdr = source.GetInvAdr
        _GrpAdrKey = source.AdrKey
        _GrpAdr = source.GetLocation
        _InvoiceAdrString = source.GetInvoiceAdrString
        _InvoicePerCode = source.GetInvoicePerCode
        _LocationString = source.GetLocationString
        _HasInvoiceAdr = source.HasInvAdr
        _ObjectTypeString = source.GetObjectTypeString
        _ObjectItemString = source.GetObjectItemString
    End Sub

    ''' <summary>
    ''' The quantity is the rounded net weight. Assigning Nothing leaves the price at 0 and the text
    ''' code reference empty, so waste records carry no price of their own.
    ''' </summary>
    Private Sub Init(ByVal source As WasteData)
        _ObjectItem = source.GetObjectItem
        _WasteType = source.WasteType
        _Number = CType(source.NetWheightRnd, Decimal)
        _DetailDate = source.Date
        _Price1 = Nothing
        _TextCode1 = Nothing
        _AdrKey = source.GetAdrKey
        _Location = source.GetLocation
        _InvAdrKey = source.GetInvAdrKey
        _InvoiceAdr = source.GetInvAdr
        _GrpAdrKey = source.GetAdrKey
        _GrpAdr = source.GetLocation
        _InvoiceAdrString = source.GetInvoiceAdrString
        _InvoicePerCode = source.GetInvoicePerCode
        _LocationString = source.GetLocationString
        _HasInvoiceAdr = source.HasInvAdr
        _ObjectTypeString = source.GetObjectTypeString
        _ObjectItemString = source.GetObjectItemString
    End Sub

    ''' <summary>
    ''' The quantity is fixed at one piece, and IdentBigSmall chooses between the big and the small
    ''' price. _DetailDate is not assigned, so it keeps DateTime's default value, which places these
    ''' records first among records tied on the earlier sort keys in InvGenSource.
    ''' </summary>
    Private Sub Init(ByVal source As ObjectItem)
        _ObjectItem = source
        _WasteType = source.GetWasteType
        _Number = Decimal.One
        If source.IdentBigSmall Then
            _Price1 = source.IdentPriceBig
        Else
            _Price1 = source.IdentPriceSmall
        End If
        _TextCode1 = source.IdentTextCode
        _AdrKey = source.GetAdrKey
        _Location = source.GetLocation
        _InvAdrKey = source.GetInvAdrKey
        _InvoiceAdr = source.GetInvAdr
        _GrpAdrKey = source.GetAdrKey
        _GrpAdr = source.GetLocation
        _InvoiceAdrString = source.GetInvoiceAdrString
        _InvoicePerCode = source.GetInvoicePerCode
        _LocationString = source.GetLocationString
        _HasInvoiceAdr = source.HasInvAdr
        _ObjectTypeString = source.GetObjectTypeString
        _ObjectItemString = source.GetObjectItemString
    End Sub

    ''' <summary>
    ''' Only WasteData-based records are refreshed, and for the other source types the call does
    ''' nothing. The snapshot strings held by this record are not re-read afterwards.
    ''' </summary>
    Friend Sub UpdateWasteRecAdresses()
        If srcWasteData IsNot Nothing Then
            srcWasteData.UpdateAdressTexts()
        End If
    End Sub

#End Region

End Class
