' Models one line of a cash-desk receipt: either a part or the receipt's minimum-amount surcharge,
' with its units, unit prices, discount and VAT, and reports changes through
' INotifyPropertyChanged. The constructor links the line into its ReceiptData's detail list, and
' the line reads the surcharge data and the storno flag back from that receipt.
' CalculateHorizontal fills the VAT, discount and total fields from units and unit prices, then
' re-raises notifications for the price properties. OnPropertyChanged fans a change out to
' dependent properties and clears the cached Tax and VatCode when Tax is notified, so a new Part
' leads to a fresh tax lookup.
Imports System.ComponentModel
Imports Api.Parts
Imports Api.Common
Imports Api.Financial
Imports Ixtelix.Core


Public Class ReceiptDataDetails : Implements INotifyPropertyChanged
    ''' <summary>
    ''' The line adds itself to receiptData.ReceiptDataDetails, so creating it is what places it on
    ''' the receipt.
    ''' </summary>
    Sub New(cashDeskManager As CashDeskManager, receiptData As ReceiptData)
        MyBase.New()
        _cashDeskManager = cashDeskManager
        _receiptData = receiptData
        receiptData.ReceiptDataDetails.Add(Me)

    End Sub
#Region "Properties"
    Private _cashDeskManager As CashDeskManager
    Public ReadOnly Property CashDeskManager As CashDeskManager
        Get
            Return _cashDeskManager
        End Get
    End Property

    Private _receiptData As ReceiptData
    Public Property ReceiptData As ReceiptData
        Get
            Return _receiptData
        End Get
        Set(value As ReceiptData)
            If Not Equals(_receiptData, value) Then
                _receiptData = value
                OnPropertyChanged(NameOf(ReceiptData))
            End If
        End Set
    End Property

    Private _isMinamountDetails As Boolean
    Public Property IsMinAmountDetails As Boolean
        Get
            Return _isMinamountDetails
        End Get
        Set(value As Boolean)
            If (_isMinamountDetails <> value) Then
                _isMinamountDetails = value
                OnPropertyChanged(NameOf(IsMinAmountDetails))
            End If
        End Set
    End Property
    ''' <summary>
    ''' Read through ReceiptData on each access, so it needs ReceiptData to be set.
    ''' </summary>
    Public ReadOnly Property MinAmountDetails As MinAmountDetails
        Get
            Return ReceiptData.MinAmountDetails
        End Get
    End Property

    Private _part As Part
    Public Property Part As Part
        Get
            Return _part
        End Get
        Set(value As Part)
            If Not Equals(_part, value) Then
                _part = value
                OnPropertyChanged(NameOf(Part))
            End If
        End Set
    End Property

    ''' <summary>
    ''' A line flagged as the minimum-amount line, or one without a part, shows the receipt's
    ''' minimum-amount text instead of a part description.
    ''' </summary>
    Public ReadOnly Property PartDesc() As String
        Get
            If IsMinAmountDetails OrElse Part Is Nothing Then
                Return MinAmountDetails.MinAmtText
            Else
                Return Part.ToString()
            End If
        End Get
    End Property

    Private _tax As Financial.Tax
    Public ReadOnly Property Tax As Financial.Tax
        Get
            ' The part's tax is looked up once by TaxCodeER and cached. Changing Part raises a Tax
            ' notification, which clears the cache.
            If (_tax Is Nothing AndAlso Part IsNot Nothing) Then _tax = CashDeskManager.Application.FinancialManager.Taxes.Find(Part.TaxCodeER)
            ' This check runs on every read after the cached lookup, so while the flag is set the
            ' minimum-amount tax replaces the part's tax whenever it exists.
            If IsMinAmountDetails AndAlso MinAmountDetails.Tax IsNot Nothing Then _tax = MinAmountDetails.Tax
            Return _tax
        End Get
    End Property

    Private _vatCode As String
    Public ReadOnly Property VatCode As String
        Get
            ' Cached from Tax on the first read that finds a tax; the Tax notification clears it
            ' together with _tax.
            If _vatCode Is Nothing AndAlso Tax IsNot Nothing Then _vatCode = Tax.TaxCode
            Return _vatCode
        End Get
    End Property

    Private _vatPct As Single
    Public Property VatPct As Single
        Get
            Return _vatPct
        End Get
        Set(value As Single)
            If Not Equals(_vatPct, value) Then
                _vatPct = value
                OnPropertyChanged(NameOf(VatPct))
            End If
        End Set
    End Property

    Private _vatAmt As Decimal
    Public Property VatAmt As Decimal
        Get
            Return _vatAmt
        End Get
        Set(value As Decimal)
            If Not Equals(_vatAmt, value) Then
                _vatAmt = value
                OnPropertyChanged(NameOf(VatAmt))
            End If
        End Set
    End Property

    Private _vatAmtTot As Decimal
    Public Property VatAmtTot As Decimal
        Get
            Return _vatAmtTot
        End Get
        Set(value As Decimal)
            If Not Equals(_vatAmtTot, value) Then
                _vatAmtTot = value
                OnPropertyChanged(NameOf(VatAmtTot))
            End If
        End Set
    End Property

    Private _partunits As Single
    Public Property Partunits As Single
        Get
            Return _partunits
        End Get
        Set(value As Single)
            If Not Equals(_partunits, value) Then
                _partunits = value
                OnPropertyChanged(NameOf(Partunits))
            End If
        End Set
    End Property

    ''' <summary>
    ''' A part's price wins even when the line is flagged as minimum-amount; with neither, Nothing
    ''' becomes 0 for a Decimal.
    ''' </summary>
    Public ReadOnly Property RetailPrice() As Decimal
        Get
            If Part IsNot Nothing Then Return Part.EndPriceExcl
            If IsMinAmountDetails Then Return MinAmountDetails.MinAmtDiffExcl
            Return Nothing
        End Get
    End Property
    Public ReadOnly Property RetailPriceIncl() As Decimal
        Get
            If Part IsNot Nothing Then Return Part.EndPriceIncl
            If IsMinAmountDetails Then Return MinAmountDetails.MinAmtDiffIncl
            Return 0
        End Get
    End Property

    Private _discountPct As Single
    Public Property DiscountPct As Single
        Get
            Return _discountPct
        End Get
        Set(value As Single)
            If Not Equals(_discountPct, value) Then
                _discountPct = value
                OnPropertyChanged(NameOf(DiscountPct))
            End If
        End Set
    End Property

    Private _discountAmt As Decimal
    Public Property DiscountAmt As Decimal
        Get
            Return _discountAmt
        End Get
        Set(value As Decimal)
            If Not Equals(_discountAmt, value) Then
                _discountAmt = value
                OnPropertyChanged(NameOf(DiscountAmt))
            End If
        End Set
    End Property

    Private _retailPriceTot As Decimal
    Public Property RetailPriceTot As Decimal
        Get
            Return _retailPriceTot
        End Get
        Set(value As Decimal)
            If Not Equals(_retailPriceTot, value) Then
                _retailPriceTot = value
                OnPropertyChanged(NameOf(RetailPriceTot))
            End If
        End Set
    End Property
    Public ReadOnly Property RetailPriceTotIncl() As Decimal
        Get
            ' Example: incl price 2.50 times 3 units gives 7.50, or -7.50 on a storno receipt,
            ' before SwissCommercialRound; this is the only total here that CheckIsStorno negates.
            Return CheckIsStorno(RetailPriceIncl * CDec(Partunits)).SwissCommercialRound
        End Get
    End Property
    Public ReadOnly Property IsStorno As Boolean
        Get
            Return ReceiptData.IsStorno
        End Get
    End Property

    Private _vatIncluded As Boolean
    Public Property VatIncluded As Boolean
        Get
            Return _vatIncluded
        End Get
        Set(value As Boolean)
            If Not Equals(_vatIncluded, value) Then
                _vatIncluded = value
                OnPropertyChanged(NameOf(VatIncluded))
            End If
        End Set
    End Property

    Private _weighingNbr As String
    Public Property WeighingNbr As String
        Get
            Return _weighingNbr
        End Get
        Set(value As String)
            If String.Equals(_weighingNbr, value) = False Then
                _weighingNbr = value
                OnPropertyChanged(NameOf(WeighingNbr))
            End If
        End Set
    End Property

    ''' <summary>
    ''' VatIncluded is set by CalculateHorizontal, and its notification also raises PricePerUnit, so
    ''' bound views switch between incl and excl prices.
    ''' </summary>
    Public ReadOnly Property PricePerUnit As Single
        Get
            If VatIncluded Then Return RetailPriceIncl
            Return RetailPrice
        End Get
    End Property

    Private _weighingRecipeDate As Date
    Public Property WeighingRecipeDate As Date
        Get
            Return _weighingRecipeDate
        End Get
        Set(value As Date)
            If Not Equals(_weighingRecipeDate, value) Then
                _weighingRecipeDate = value
                OnPropertyChanged(NameOf(WeighingRecipeDate))
            End If
        End Set
    End Property

    Private Function CheckIsStorno(amt As Decimal) As Decimal
        If IsStorno Then Return amt * -1
        Return amt
    End Function

#End Region


    ''' <summary>
    ''' The flag belongs to the instance CalculateHorizontal is called on, not to the argument; it
    ''' stops nested calls while the setters below raise events that handlers may answer by
    ''' recalculating.
    ''' </summary>
    Private HorizontalCalcInProgress As Boolean
    Public Sub CalculateHorizontal(receiptDataDetails As ReceiptDataDetails, vatIncluded As Boolean)
        If receiptDataDetails Is Nothing OrElse HorizontalCalcInProgress Then Exit Sub
        HorizontalCalcInProgress = True

        With receiptDataDetails
            .VatIncluded = vatIncluded
            ' Both VAT amounts start at zero on each run, so values from an earlier calculation do
            ' not leak into the branch test further down.
            .VatAmt = Nothing
            .VatAmtTot = Nothing
            If vatIncluded Then
                ' Without a tax, VatPct keeps whatever value it had before.
                If .Tax IsNot Nothing Then .VatPct = .Tax.Pct
                .VatAmt = .RetailPriceIncl - .RetailPrice
            Else
                .VatPct = Nothing
                .VatAmt = Nothing
            End If

            ' Totals are built on the excl price; example: 2 units at 10.00 give itemTot 20.00.
            Dim itemTot As Decimal = CDec(.Partunits) * .RetailPrice

            ' A nonzero percentage converts to True and overrides any stored amount; example: 15
            ' percent of 20.00 gives DiscountAmt 3.00 and itemTotAfterDisc 17.00.
            If .DiscountPct Then
                .DiscountAmt = ((itemTot / 100) * CDec(.DiscountPct)).SwissCommercialRound()
            ' An explicit DiscountAmt is kept only when no percentage is set; with neither, the
            ' discount is 0.
            ElseIf .DiscountAmt Then
                .DiscountAmt = .DiscountAmt
            Else
                .DiscountAmt = 0
            End If

            Dim itemTotAfterDisc As Decimal = (itemTot - .DiscountAmt).SwissCommercialRound

            ' Taken only when a VAT rate exists but the incl and excl unit prices are equal;
            ' example: 17.00 after discount at 8.1 percent gives 1.377 before rounding, so here
            ' the VAT follows the discounted total.
            If .VatPct AndAlso .VatAmt = 0 Then
                .VatAmtTot = ((itemTotAfterDisc / 100) * CDec(.VatPct)).SwissCommercialRound
                .VatAmt = CDec(.RetailPriceIncl - .RetailPrice)
            Else
                ' Per-unit VAT times units does not reflect the discount; example: 0.77 times 2
                ' units gives 1.54. Without included VAT, VatAmt is 0, so the total is 0.
                .VatAmtTot = (.VatAmt * CDec(.Partunits)).SwissCommercialRound
            End If

            .RetailPriceTot = itemTotAfterDisc
            .RetailPriceTot = .RetailPriceTot
            ' The setters raise events only when a value changes, and RetailPriceTotIncl has no
            ' setter, so these notifications are raised on every calculation.
            UpdateProperties(receiptDataDetails)
        End With
        HorizontalCalcInProgress = False
    End Sub
    ''' <summary>
    ''' Raises the events on the given line rather than on Me, so listeners of the calculated line
    ''' get them.
    ''' </summary>
    Private Sub UpdateProperties(receiptDataDetails As ReceiptDataDetails)
        With receiptDataDetails
            .OnPropertyChanged(NameOf(RetailPriceTot))
            .OnPropertyChanged(NameOf(RetailPriceTotIncl))
            .OnPropertyChanged(NameOf(RetailPrice))
            .OnPropertyChanged(NameOf(RetailPriceIncl))
        End With
    End Sub

    Public Overridable Sub OnPropertyChanged(ByVal propertyName As String)
        Select Case propertyName
            ' Price and tax properties are derived from Part, so their listeners are told as well;
            ' notifying Tax also clears the cached tax and VAT code before anyone reads them
            ' again.
            Case NameOf(Part)
                OnPropertyChanged(NameOf(Tax))
                OnPropertyChanged(NameOf(RetailPrice))
                OnPropertyChanged(NameOf(RetailPriceIncl))
                OnPropertyChanged(NameOf(RetailPriceTot))
                OnPropertyChanged("PartName")
            Case NameOf(VatIncluded)
                OnPropertyChanged(NameOf(PricePerUnit))
            Case NameOf(Tax)
                ' Cleared before the event is raised, so a listener that reads Tax or VatCode in
                ' its handler gets a new lookup instead of the old cached value.
                _tax = Nothing
                _vatCode = Nothing
            Case Else
        End Select
        ' Dependent notifications are raised first, so listeners see the derived properties change
        ' before the property that caused them.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
End Class
