' ReceiptData holds one cash-desk receipt: its detail lines, payment amounts and up to three VAT
' groups, and reports changes to bound views through INotifyPropertyChanged. CalculateSum is the
' central recalculation: it adds or removes the minimum-amount line, joins the weighing numbers,
' groups the lines by tax code and copies the first three groups into the VatCode/VatPct
' properties. The totals and VAT amounts are not stored; each read recomputes them from the detail
' collection, so raising "CalculateSum" re-announces all of them. OnPropertyChanged also chains
' side effects: IsStorno triggers a recalculation and CashReceived updates CashBack. Property
' changes on the cash device found for the current PC are routed through WpfRaiseEventHelper and
' also trigger a recalculation.
Imports System.Collections.ObjectModel
Imports Api.Common
Imports System.ComponentModel
Imports System.Text
Imports System.Windows.Data
Imports Ixtelix.Core
Imports Ixtelix.Data

Public Class ReceiptData
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Builds the minimum-amount line up front, marked with IsMinAmountDetails and one part unit.
    ''' Remove makes sure it is not in the detail collection after construction; only
    ''' UpdateMinAmtRcptDetails puts it back. CashDevice may be Nothing, and ReceiptNbr checks for
    ''' that case.
    ''' </summary>
    Sub New(manager As CashDeskManager)
        _cashDeskManager = manager
        _receiptDate = DateTime.Now
        _cashDevice = manager.CashDevices.FindOnCurrentPC
        _MinAmountDetails = New MinAmountDetails(Me)
        _MinAmountRcptDetails = New ReceiptDataDetails(manager, Me) With {.IsMinAmountDetails = True, .Partunits = 1}
        ReceiptDataDetails.Remove(MinAmountRcptDetails)
    End Sub

    Private _cashDeskManager As CashDeskManager

    Public ReadOnly Property CashDeskManager() As CashDeskManager
        Get
            Return _cashDeskManager
        End Get
    End Property

    ''' <summary>
    ''' WithEvents lets _cashDevice_PropertyChanged receive the device's PropertyChanged
    ''' notifications.
    ''' </summary>
    Private WithEvents _cashDevice As CashDevice
    Public ReadOnly Property CashDevice() As CashDevice
        Get
            Return _cashDevice
        End Get
    End Property

    ''' <summary>
    ''' The collection holds the real article lines plus, while a minimum-amount difference exists,
    ''' the minimum-amount line, so the sums below include that line.
    ''' </summary>
    Public ReadOnly receiptDetails As New ObservableCollection(Of ReceiptDataDetails)

    Private receiptSourceList As New CollectionViewSource
    Public ReadOnly Property ReceiptDataDetails() As ObservableCollection(Of ReceiptDataDetails)
        Get
            Return Me.receiptDetails
        End Get
    End Property

    ''' <summary>
    ''' Each read assigns the source again and installs the filter again. The filter hides anything
    ''' that is not a ReceiptDataDetails, and it hides the minimum-amount line, so lists bound to
    ''' this view show only articles while the totals still count the surcharge.
    ''' </summary>
    Public ReadOnly Property ReceiptListView() As ICollectionView
        Get
            receiptSourceList.Source = Me.ReceiptDataDetails
            Dim view = receiptSourceList.View
            view.Filter = Function(obj As Object) As Boolean
                              Dim tmp = TryCast(obj, ReceiptDataDetails)
                              If tmp Is Nothing Then
                                  Return False
                              Else
                                  If tmp.IsMinAmountDetails Then
                                      Return False
                                  Else
                                      Return True
                                  End If
                              End If
                          End Function

            Return view
        End Get
    End Property

    Private _MinAmountDetails As MinAmountDetails
    Public ReadOnly Property MinAmountDetails() As MinAmountDetails
        Get
            Return _MinAmountDetails
        End Get
    End Property

    Private _MinAmountRcptDetails As ReceiptDataDetails
    Public ReadOnly Property MinAmountRcptDetails() As ReceiptDataDetails
        Get
            Return _MinAmountRcptDetails
        End Get
    End Property

    Private _isPopUp As Boolean
    Public Property IsPopUp() As Boolean
        Get
            Return _isPopUp
        End Get
        Set(ByVal value As Boolean)
            If Me._isPopUp <> value Then
                Me._isPopUp = value
                OnPropertyChanged("IsPopUp")
            End If
        End Set
    End Property



    Private _receiptDate As DateTime
    Public Property ReceiptDate() As DateTime
        Get
            ' A DateTime compared with Nothing is its default value, so an unset date is replaced
            ' by the current time on first read.
            If _receiptDate = Nothing Then _receiptDate = DateTime.Now
            Return _receiptDate
        End Get
        Set(ByVal value As DateTime)
            If _receiptDate <> value Then
                _receiptDate = value
                OnPropertyChanged("ReceiptDate")
            End If
        End Set
    End Property

    Private _cashReceived As Single               ' erhaltenes "Kleingeld" vom User
    Public Property CashReceived As Single
        Get
            Return _cashReceived
        End Get
        Set(ByVal value As Single)
            If _cashReceived <> value Then
                _cashReceived = value
                OnPropertyChanged("CashReceived")
            End If
        End Set
    End Property

    Private _cashBack As Single             ' auszubezahlendes Geld
    Public Property CashBack() As Single
        Get
            Return _cashBack
        End Get
        Set(ByVal value As Single)
            If _cashBack <> value Then
                _cashBack = value
                OnPropertyChanged("CashBack")
            End If
        End Set
    End Property

    Private _receiptNbr As Integer
    Public Property ReceiptNbr() As Integer
        Get
            ' Outside pop-up mode the cash device's current receipt number takes priority. The
            ' stored value, and therefore the setter, only shows in pop-up mode or when no device
            ' was found.
            If Not Me.IsPopUp AndAlso Me.CashDevice IsNot Nothing Then
                Return Me.CashDevice.ReceiptNbrActual
            End If

            Return _receiptNbr
        End Get
        Set(ByVal value As Integer)
            If _receiptNbr <> value Then
                _receiptNbr = value
                OnPropertyChanged("ReceiptNbr")
            End If
        End Set
    End Property

    Private _weighingNbr As String
    Public Property WeighingNbr() As String
        Get
            Return _weighingNbr
        End Get
        Set(ByVal value As String)
            If Not String.Equals(_weighingNbr, value) Then
                _weighingNbr = value
                OnPropertyChanged("WeighingNbr")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Sums every line in the collection, including the minimum-amount line when it is present.
    ''' </summary>
    Public ReadOnly Property AmountExcl As Decimal
        Get
            Return Me.ReceiptDataDetails.Sum(Function(itm) itm.RetailPriceTot)
        End Get
    End Property

    Public ReadOnly Property AmountIncl As Decimal
        Get
            Return Me.ReceiptDataDetails.Sum(Function(itm) itm.RetailPriceTotIncl)
        End Get
    End Property


    Private _vatCode1 As String
    Public Property VatCode1() As String
        Get
            Return _vatCode1
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(_vatCode1, value) Then
                _vatCode1 = value
                OnPropertyChanged("VatCode1")
            End If
        End Set
    End Property

    Private _vatPct1 As Single
    Public Property VatPct1() As Single
        Get
            Return _vatPct1
        End Get
        Set(ByVal value As Single)
            If Not Object.Equals(_vatPct1, value) Then
                _vatPct1 = value
                OnPropertyChanged("VatPct1")
            End If
        End Set
    End Property

    Public ReadOnly Property VatAmt1 As Decimal
        Get
            ' Extracts the VAT from the gross sum as gross minus the rounded net. For example,
            ' 107.70 at 7.7 % gives a net of 107.70 / 1.077 = 100.00 and a VAT of 7.70. Only the
            ' net part is rounded before the subtraction.
            Return SumRetailPriceIncl1 - (SumRetailPriceIncl1 / (1 + (CDec(VatPct1) / 100))).SwissCommercialRound
        End Get
    End Property

    Private _vatCode2 As String
    Public Property VatCode2() As String
        Get
            Return _vatCode2
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(_vatCode2, value) Then
                _vatCode2 = value
                OnPropertyChanged("VatCode2")
            End If
        End Set
    End Property

    Private _vatPct2 As Single

    Public Property VatPct2() As Single
        Get
            Return _vatPct2
        End Get
        Set(ByVal value As Single)
            If Not Object.Equals(_vatPct2, value) Then
                _vatPct2 = value
                OnPropertyChanged("VatPct2")
            End If
        End Set
    End Property

    Public ReadOnly Property VatAmt2 As Decimal
        Get
            Return SumRetailPriceIncl2 - (SumRetailPriceIncl2 / (1 + (CDec(VatPct2) / 100))).SwissCommercialRound
        End Get
    End Property

    Private _vatCode3 As String
    Public Property VatCode3() As String
        Get
            Return _vatCode3
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(_vatCode3, value) Then
                _vatCode3 = value
                OnPropertyChanged("VatCode3")
            End If
        End Set
    End Property

    Private _vatPct3 As Single
    Public Property VatPct3() As Single
        Get
            Return _vatPct3
        End Get
        Set(ByVal value As Single)
            If Not Object.Equals(_vatPct3, value) Then
                _vatPct3 = value
                OnPropertyChanged("VatPct3")
            End If
        End Set
    End Property

    Public ReadOnly Property VatAmt3 As Decimal
        Get
            Return SumRetailPriceIncl3 - (SumRetailPriceIncl3 / (1 + (CDec(VatPct3) / 100))).SwissCommercialRound
        End Get
    End Property

    ''' <summary>
    ''' Adds the three group amounts, which are each recomputed on every read.
    ''' </summary>
    Public ReadOnly Property VatTotal As Decimal
        Get
            Return VatAmt1 + VatAmt2 + VatAmt3
        End Get
    End Property


    ''' <summary>
    ''' These filter by percentage, while the SumRetailPriceIncl properties filter by code. Lines of
    ''' any code that share the percentage are included, and lines with a zero VatAmt are left out.
    ''' </summary>
    Public ReadOnly Property SumRetailPrice1 As Decimal
        Get
            Return Me.ReceiptDataDetails.Where(Function(itm) itm.VatPct = Me.VatPct1 AndAlso itm.VatAmt <> 0).Sum(Function(itm) itm.RetailPriceTot)
        End Get
    End Property
    Public ReadOnly Property SumRetailPrice2 As Decimal
        Get
            Return Me.ReceiptDataDetails.Where(Function(itm) itm.VatPct = Me.VatPct2 AndAlso itm.VatAmt <> 0).Sum(Function(itm) itm.RetailPriceTot)
        End Get
    End Property
    Public ReadOnly Property SumRetailPrice3 As Decimal
        Get
            Return Me.ReceiptDataDetails.Where(Function(itm) itm.VatPct = Me.VatPct3 AndAlso itm.VatAmt <> 0).Sum(Function(itm) itm.RetailPriceTot)
        End Get
    End Property


    ''' <summary>
    ''' Group membership here depends on VatCode, which CalculateSum sets; before the first
    ''' CalculateSum the codes are Nothing.
    ''' </summary>
    Public ReadOnly Property SumRetailPriceIncl1 As Decimal
        Get
            Return Me.ReceiptDataDetails.Where(Function(itm) itm.VatCode = Me.VatCode1 AndAlso itm.VatAmt <> 0).Sum(Function(itm) itm.RetailPriceTotIncl)
        End Get
    End Property
    Public ReadOnly Property SumRetailPriceIncl2 As Decimal
        Get
            Return Me.ReceiptDataDetails.Where(Function(itm) itm.VatCode = Me.VatCode2 AndAlso itm.VatAmt <> 0).Sum(Function(itm) itm.RetailPriceTotIncl)
        End Get
    End Property
    Public ReadOnly Property SumRetailPriceIncl3 As Decimal
        Get
            Return Me.ReceiptDataDetails.Where(Function(itm) itm.VatCode = Me.VatCode3 AndAlso itm.VatAmt <> 0).Sum(Function(itm) itm.RetailPriceTotIncl)
        End Get
    End Property

    Private _isStorno As Boolean
    Public Property IsStorno() As Boolean
        Get
            Return _isStorno
        End Get
        Set(ByVal value As Boolean)
            If _isStorno <> value Then
                _isStorno = value
                OnPropertyChanged("IsStorno")
            End If
        End Set
    End Property

    Private _paymentTypeName As String
    Public Property PaymentTypeName() As String
        Get
            Return _paymentTypeName
        End Get
        Set(ByVal value As String)
            If Not String.Equals(_paymentTypeName, value) Then
                _paymentTypeName = value
                OnPropertyChanged("PaymentTypeName")
            End If
        End Set
    End Property


    ''' <summary>
    ''' The line is put into the collection before MinAmountDetails.CalculateDiff and
    ''' CalculateHorizontal run. It is then dropped when the gross difference is zero, or otherwise
    ''' moved to the last index, because the target is the index of the last item.
    ''' </summary>
    Private Sub UpdateMinAmtRcptDetails()
        If Me.ReceiptDataDetails.Contains(MinAmountRcptDetails) = False Then
            Me.ReceiptDataDetails.Add(MinAmountRcptDetails)
        End If
        Me.MinAmountDetails.CalculateDiff()
        MinAmountRcptDetails.CalculateHorizontal(MinAmountRcptDetails, True)
        If Me.MinAmountDetails.MinAmtDiffIncl = 0 Then
            'keine Differenz -> löschen
            Me.ReceiptDataDetails.Remove(MinAmountRcptDetails)
        Else
            Me.ReceiptDataDetails.Move(Me.ReceiptDataDetails.IndexOf(Me.MinAmountRcptDetails), Me.ReceiptDataDetails.IndexOf(Me.receiptDetails.LastOrDefault))
        End If
    End Sub

    ''' <summary>
    ''' Joins the non-null weighing numbers with " , ". For example, "A", Nothing, "B" gives "A ,
    ''' B". With none, the result is an empty string, not Nothing.
    ''' </summary>
    Private Sub UpdateWeighingNbr()
        Dim strField As New System.Text.StringBuilder
        For Each itm In Me.ReceiptDataDetails
            If itm.WeighingNbr IsNot Nothing Then
                If Not String.IsNullOrWhiteSpace(strField.ToString) Then strField.Append(" , ")
                strField.Append(itm.WeighingNbr)
            End If
        Next
        Me.WeighingNbr = strField.ToString
    End Sub

    ''' <summary>
    ''' Guards against re-entry, since the change events raised inside CalculateSum can lead back
    ''' into it (for example, through IsStorno or cash device handlers). The flag is only tested
    ''' after the minimum-amount and weighing updates and after the empty case.
    ''' </summary>
    Private calcInProgress As Boolean
    Public Sub CalculateSum()
        Me.UpdateMinAmtRcptDetails()
        Me.UpdateWeighingNbr()
        Dim list = Me.CreateVatList
        ' An empty receipt gets the fresh default list, so all three VAT groups are cleared to an
        ' empty code and zero percent.
        If Me.ReceiptDataDetails.Count = 0 Then
            Me.SetVatProps(Me, list)
            OnPropertyChanged("CalculateSum")
            Exit Sub
        End If
        If calcInProgress Then Exit Sub
        calcInProgress = True
        ' Lines without a Tax object are skipped. The groups keep the order in which each tax code
        ' first appears, so that order decides which group lands in slot 1, 2 or 3.
        Dim totals = New DocTotals()
        For Each itm As ReceiptDataDetails In Me.ReceiptDataDetails
            If itm.Tax IsNot Nothing Then
                totals.AddUpdate(New DocTotal() With {.TaxCode = itm.VatCode, .TaxPct = itm.VatPct,
                                    .SumRetailPrice = itm.RetailPriceTot, .Vat = itm.VatAmt, .Units = itm.Partunits})
            End If
        Next
        ' Only the first three groups are copied into slots 1 to 3; any further tax codes get no
        ' VatCode/VatPct slot.
        Dim i As Integer = 0
        For Each total As DocTotal In totals
            Select Case i
                Case 0
                    list(1).Code = total.TaxCode
                    list(1).Pct = total.TaxPct
                    list(1).Amount = total.CalcTaxAmountTotal.SwissCommercialRound
                Case 1
                    list(2).Code = total.TaxCode
                    list(2).Pct = total.TaxPct
                    list(2).Amount = total.CalcTaxAmountTotal.SwissCommercialRound
                Case 2
                    list(3).Code = total.TaxCode
                    list(3).Pct = total.TaxPct
                    list(3).Amount = total.CalcTaxAmountTotal.SwissCommercialRound
            End Select
            i += 1
            If i > 2 Then Exit For
        Next
        ' Setting the six properties raises a change only for values that actually differ; the
        ' "CalculateSum" event then re-announces all the derived totals.
        Me.SetVatProps(Me, list)
        OnPropertyChanged("CalculateSum")
        ' Refresh re-applies the filter so the view reflects lines that were added, moved or
        ' removed above.
        Me.ReceiptListView.Refresh()
        ' Raising CashReceived again recomputes CashBack against the new AmountIncl.
        If Me.CashReceived > 0 Then
            OnPropertyChanged("CashReceived")
        End If
        calcInProgress = False
    End Sub

    ''' <summary>
    ''' Keys 1 to 3 of the dictionary map to the VatCode/VatPct property pairs 1 to 3.
    ''' </summary>
    Private Sub SetVatProps(receipt As ReceiptData, vatInfoList As Dictionary(Of Integer, VatInfo))
        If receipt Is Nothing Then Throw New ArgumentNullException("receiptData")
        receipt.VatCode1 = vatInfoList(1).Code
        receipt.VatPct1 = vatInfoList(1).Pct
        receipt.VatCode2 = vatInfoList(2).Code
        receipt.VatPct2 = vatInfoList(2).Pct
        receipt.VatCode3 = vatInfoList(3).Code
        receipt.VatPct3 = vatInfoList(3).Pct
    End Sub

    ''' <summary>
    ''' Each slot starts with an empty code and zero percent, so slots that CalculateSum does not
    ''' fill reset the matching properties.
    ''' </summary>
    Private Function CreateVatList() As Dictionary(Of Integer, VatInfo)
        Dim vatInfos = New Dictionary(Of Integer, VatInfo)
        vatInfos.Add(1, New VatInfo)
        vatInfos.Add(2, New VatInfo)
        vatInfos.Add(3, New VatInfo)
        Return vatInfos
    End Function

    ''' <summary>
    ''' The side effects run before the event itself is raised. "CalculateSum" fans out to every
    ''' computed total. "IsStorno" sets the payment name and recalculates. "CashReceived" sets
    ''' CashBack to received minus AmountIncl outside pop-up mode, for example 50 − 37.40 = 12.60.
    ''' </summary>
    Protected Overridable Sub OnPropertyChanged(ByVal propertyName As String)
        Select Case propertyName
            Case "CalculateSum"
                Me.OnPropertyChanged("VatAmt1")
                Me.OnPropertyChanged("VatAmt2")
                Me.OnPropertyChanged("VatAmt3")
                Me.OnPropertyChanged("VatTotal")
                Me.OnPropertyChanged("SumRetailPrice1")
                Me.OnPropertyChanged("SumRetailPrice2")
                Me.OnPropertyChanged("SumRetailPrice3")
                Me.OnPropertyChanged("SumRetailPriceIncl1")
                Me.OnPropertyChanged("SumRetailPriceIncl2")
                Me.OnPropertyChanged("SumRetailPriceIncl3")
                Me.OnPropertyChanged("AmountExcl")
                Me.OnPropertyChanged("AmountIncl")
            Case "IsStorno"
                If Me.IsStorno Then
                    Me.PaymentTypeName = "Storno"
                Else
                    Me.PaymentTypeName = ""
                End If
                Me.CalculateSum()
            Case "CashReceived"
                If IsPopUp = False Then
                    Me.CashBack = Me.CashReceived - Me.AmountIncl
                End If
        End Select
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub


    Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' The handler body runs through SafeRaiseEventOnDispatcher. Changes to the minimum amount,
    ''' minimum VAT or requirement flag recalculate the receipt. A text change only refreshes the
    ''' minimum-amount line's PartDesc.
    ''' </summary>
    Private Sub _cashDevice_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _cashDevice.PropertyChanged
        WpfRaiseEventHelper.SafeRaiseEventOnDispatcher(Sub()
                                                           Select Case e.PropertyName
                                                               Case "CashMinAmt", "CashMinVat", "MinAmtRequired"
                                                                   Me.CalculateSum()
                                                               Case "CashMinAmtText"
                                                                   Me.MinAmountRcptDetails.OnPropertyChanged("PartDesc")
                                                           End Select
                                                       End Sub)
    End Sub

    ''' <summary>
    ''' Default values so that an unfilled slot clears its VAT properties.
    ''' </summary>
    Private Class VatInfo
        Public Sub New()
            Code = ""
            Pct = 0
            Amount = 0
        End Sub

        Public Property Code() As String
        Public Property Pct() As Single
        Public Property Amount() As Decimal
    End Class

    ''' <summary>
    ''' One tax group built by CalculateSum; the fields come from the first line seen for that code.
    ''' </summary>
    Private Class DocTotal
        Public Property TaxCode() As String
        Public Property TaxPct() As Single
        Public Property SumRetailPrice() As Decimal                                     ' retailPrice without tax
        Public Property Vat() As Decimal

        Public Property Units() As Decimal

        ''' <summary>
        ''' Line VAT times units; for example, Vat 0.77 and Units 3 give 2.31.
        ''' </summary>
        Public ReadOnly Property CalcTaxAmountTotal() As Decimal
            Get
                Return Me.Vat * Me.Units
            End Get
        End Property

    End Class

    ''' <summary>
    ''' A list of tax groups keyed by tax code, compared case-insensitively.
    ''' </summary>
    Private Class DocTotals
        Inherits Collection(Of DocTotal)

        ''' <summary>
        ''' A new code appends the given object itself. For a known code, only SumRetailPrice is
        ''' added; TaxPct, Vat and Units keep the first line's values.
        ''' </summary>
        Public Sub AddUpdate(ByVal docTot As DocTotal)
            If docTot Is Nothing Then
                Throw New ArgumentNullException("docTot")
            End If

            Dim tmp = Me.FindByTaxCode(docTot.TaxCode)
            If tmp Is Nothing Then
                Me.Add(docTot)
                Exit Sub
            End If

            tmp.SumRetailPrice += docTot.SumRetailPrice
        End Sub

        ''' <summary>
        ''' Returns Nothing when the list is empty or no code matches, and uses a current-culture,
        ''' case-insensitive comparison.
        ''' </summary>
        Public Function FindByTaxCode(ByVal taxCode As String) As DocTotal
            Return If(Me.Count = 0,
               Nothing,
               Me.Where(Function(itm) String.Equals(itm.TaxCode, taxCode, StringComparison.CurrentCultureIgnoreCase)).FirstOrDefault)
        End Function
    End Class

End Class
