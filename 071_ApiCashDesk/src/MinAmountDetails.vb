' Works out how far a receipt is from the minimum amount set on its cash device, both with and
' without VAT. Every value except the stored difference is read live from ReceiptData.CashDevice
' and its CashMinVat tax on each access. CalculateDiff refreshes MinAmtDiffIncl from the receipt
' total, and MinAmtDiffExcl is derived from that stored value.
Imports Api.Financial
Imports Ixtelix.Core

''' <summary>
''' Additional details about the cash device and its minimum amount.
''' Can be used to determine that the minimum amount is reached.
''' </summary>
Public Class MinAmountDetails

    Private _receiptData As ReceiptData
    ''' <summary>
    ''' Backing value of MinAmtDiffIncl, and the only figure here that CalculateDiff writes.
    ''' </summary>
    Private _minAmtDiffIncl As Decimal
    Private _minAmtDiffExcl As Decimal
    Private _vateCode As String
    Private _vatPct As Single
    Private _isStorno As Boolean

    Public Sub New(receiptData As ReceiptData)
        _receiptData = receiptData
    End Sub

    Public ReadOnly Property ReceiptData() As ReceiptData
        Get
            Return _receiptData
        End Get
    End Property

    ''' <summary>
    ''' Get the right cash device. It reacts also to a storno.
    ''' </summary>
    Public ReadOnly Property CashDevice() As CashDevice
        Get
            Return ReceiptData.CashDevice
        End Get
    End Property

    ''' <summary>
    ''' REadonly of the IsStorno flag from the receipt data table
    ''' </summary>
    Public ReadOnly Property IsStorno() As Boolean
        Get
            Return ReceiptData.IsStorno
        End Get
    End Property

    Public ReadOnly Property MinAmtIncl() As Decimal
        Get
            ' -1 marks a receipt without a cash device; MinAmtExcl passes it through because Tax
            ' is then Nothing as well.
            If (CashDevice Is Nothing) Then Return -1
            Return CashDevice.CashMinAmt
        End Get
    End Property

    Public ReadOnly Property MinAmtText() As String
        Get
            If (CashDevice Is Nothing) Then Return ""
            Return CashDevice.CashMinAmtText
        End Get
    End Property

    Public ReadOnly Property MinAmtExcl() As Single
        Get
            If Tax Is Nothing Then Return MinAmtIncl
            ' Removes VAT from the gross minimum: 50 at 8 percent gives 50 / 1.08 = 46.296...,
            ' which SwissCommercialRound then rounds.
            Return CType(MinAmtIncl / (1 + VatPct / 100), Single).SwissCommercialRound
        End Get
    End Property

    Public ReadOnly Property Tax() As Tax
        Get
            If (CashDevice Is Nothing) Then Return Nothing
            ' TryCast yields Nothing when CashMinVat is not a Tax, so both Excl properties fall
            ' back to the gross values.
            Return TryCast(CashDevice.CashMinVat, Tax)
        End Get
    End Property

    Public ReadOnly Property VatPct() As Single
        Get
            If Tax Is Nothing Then Return -1
            Return Tax.Pct
        End Get
    End Property


    Public Property MinAmtDiffIncl() As Decimal
        Get
            Return _minAmtDiffIncl
        End Get
        Set(value As Decimal)
            If value = _minAmtDiffIncl Then Exit Property
            _minAmtDiffIncl = value
        End Set
    End Property

    Public ReadOnly Property MinAmtDiffExcl() As Decimal
        Get
            If Tax Is Nothing Then Return MinAmtDiffIncl
            Return (MinAmtDiffIncl / (1 + (CDec(VatPct) / 100))).SwissCommercialRound
        End Get
    End Property

    Friend Sub CalculateDiff()
        ' Pop-up and storno receipts leave the stored difference unchanged.
        If ReceiptData Is Nothing Then Return
        If CashDevice Is Nothing Then Return
        If ReceiptData.IsPopUp Then Return
        If ReceiptData.IsStorno Then Return
        ' Shortfall = minimum - receipt total + stored difference; with minimum 50, total 30 and
        ' stored 0 this gives 20.
        Dim diff As Decimal = MinAmtIncl - ReceiptData.AmountIncl + MinAmtDiffIncl
        ' An overpaid receipt, a negative total, or a result equal to the whole minimum (an empty
        ' receipt with stored 0 gives exactly 50) counts as no shortfall.
        If (diff < 0) OrElse (diff = MinAmtIncl) OrElse (ReceiptData.AmountIncl < 0) Then diff = 0
        If CashDevice.MinAmtRequired = False Then diff = 0
        MinAmtDiffIncl = diff.SwissCommercialRound
    End Sub

End Class 'MinAmountDetails
