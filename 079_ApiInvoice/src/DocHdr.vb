' Represents one row of tblDocHdr, a document header used by the invoice manager, and keeps its
' derived values in step as properties change. OnPropertyChanged is the hub. It reruns
' payment-term and sum calculations, converts addition and deduction amounts into percentages of
' AmountExcl, and pulls defaults from DocParam, DocType and the linked addresses. It also raises
' notifications for the composed address strings. OnPropertyChanging records the pre-edit
' document, invoice and account numbers, which are cleared again after a successful Save or a
' cancel. The shared DocHdrExtensions.CalcInProgress flag keeps the percentage conversions from
' re-entering one another.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Api.Financial
Imports Ixtelix.Core
Imports Ixtelix.Data

''' <summary>
''' Table storing the header of an invoice, qoutes, delivery papers, e.g.
''' </summary>
<DisplayName("Dokumente")>
<Description("Tabelle: tblDocHdr. Table storing the header of an invoice, qoutes, delivery papers, e.g.")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblDocHdr", DataTableName:="DocHdr", ConflictOption:=Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True, DefaultSort:="DocNr")>
Partial Public Class DocHdr
    Inherits DataRowObject(Of InvoiceManager)
    Implements IDocHdr


    ''' <summary>
    ''' TryCast yields Nothing when PaymentTerm holds some other type, so callers must check for
    ''' Nothing instead of catching a cast exception.
    ''' </summary>
    Public ReadOnly Property PaymentTermObj As PaymentTerm
        Get
            Return TryCast(Me.PaymentTerm, PaymentTerm)
        End Get
    End Property


    ''' <summary>
    ''' Computed on every read and not stored, so OnPropertyChanged raises the VatTotal notification
    ''' by hand whenever any of the three VAT amounts changes.
    ''' </summary>
    Public ReadOnly Property VatTotal As Decimal
        Get
            Return VatAmount1 + VatAmount2 + VatAmount3
        End Get
    End Property

    ''' <summary>
    ''' Net amount after the header-level addition and deduction, e.g. AmountExcl 1000 plus
    ''' InvAddAmt 50 minus InvDeductionAmt 30 gives 1020.
    ''' </summary>
    Public ReadOnly Property AmountExclTot As Decimal
        Get
            Return AmountExcl + InvAddAmt - InvDeductionAmt
        End Get
    End Property

    ''' <summary>
    ''' Private explicit implementations, reachable only through the IDocHdr interface, that forward
    ''' to the row's own DocType and Key.
    ''' </summary>
    Private ReadOnly Property IDocHdr_DocType As DocType Implements IDocHdr.DocType
        Get
            Return Me.DocType
        End Get
    End Property

    Private ReadOnly Property IDocHdr_Key As Guid Implements IDocHdr.Key
        Get
            Return Me.Key
        End Get
    End Property


    ' get complete Recipient Address as formatted string
    Public ReadOnly Property DocFullInvoiceAddress As String
        Get
            ' The multi-line form separates contact, street and place lines with vbCrLf, while the
            ' OneLine variants below use ", " instead.
            Return Me.GetFullInvoiceAddress(False)
        End Get
    End Property

    ' get complete Recipient Address as string on one line
    <Display(Name:="Rechnungsadresse", ShortName:="Rechnungsadresse", Prompt:="Rechnungsadresse", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(NoSearch:=False, NoFilter:=False)>
    Public ReadOnly Property DocFullInvoiceAddressOneLine As String
        Get
            Return Me.GetFullInvoiceAddress(True)
        End Get
    End Property
    ''' <summary>
    ''' Refreshed in bindings because OnPropertyChanged raises this name whenever
    ''' InvDeliveryAddressKey changes.
    ''' </summary>
    Public ReadOnly Property DocFullInvoiceDeliveryAddress As String
        Get
            Return Me.GetFullInvoiceDeliveryAddress(False)
        End Get
    End Property

    ' get complete Recipient Address as string on one line
    <Display(Name:="Rechnungslieferungsadresse", ShortName:="Rechnungslieferungsadresse", Prompt:="Rechnungslieferungsadresse", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(NoSearch:=False, NoFilter:=False)>
    Public ReadOnly Property DocFullInvoiceDeliveryAddressOneLine As String
        Get
            Return Me.GetFullInvoiceDeliveryAddress(True)
        End Get
    End Property
    Public ReadOnly Property DocFullShippingAddress As String
        Get
            Return Me.GetFullShippingAddress(False)
        End Get
    End Property

    ' get complete Recipient Address as string one line
    <Display(Name:="Lieferadresse", ShortName:="Lieferadresse", Prompt:="Lieferadresse", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(NoSearch:=False, NoFilter:=False)>
    Public ReadOnly Property DocFullShippingAddressOneLine As String
        Get
            Return Me.GetFullShippingAddress(True)
        End Get
    End Property
    Public ReadOnly Property DocFullOwnerAddress As String
        Get
            Return Me.GetFullOwnerAddress(False)
        End Get
    End Property

    ' get complete Recipient Address as string one line
    <Display(Name:="Eigentümeradresse", ShortName:="Eigentümeradresse", Prompt:="Eigentümeradresse", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(NoSearch:=False, NoFilter:=False)>
    Public ReadOnly Property DocFullOwnerAddressOneLine As String
        Get
            Return Me.GetFullOwnerAddress(True)
        End Get
    End Property

    ''' <summary>
    ''' A blank or whitespace-only InvoiceMailAdress gives an empty array rather than Nothing, so
    ''' callers can loop without a null check; splitting is left to
    ''' StringValidation.EMailAdrStringToArray.
    ''' </summary>
    Public ReadOnly Property InvoiceMailAdresses As String()
        Get
            Dim retString As String()
            If String.IsNullOrWhiteSpace(Me.InvoiceMailAdress) = True Then
                retString = {}
            Else
                retString = StringValidation.EMailAdrStringToArray(Me.InvoiceMailAdress)
            End If
            Return retString
        End Get
    End Property


    ''' <summary>
    ''' Held only in this field, not in the data row, so the selection lasts only as long as this
    ''' object.
    ''' </summary>
    Private _IsEmailSendSelected As Boolean

    Public Property IsEmailSendSelected As Boolean
        Get
            Return Me._IsEmailSendSelected
        End Get
        Set
            ' Raises PropertyChanged only on a real change, so setting the same value again
            ' triggers no binding refresh.
            If Me._IsEmailSendSelected <> Value Then
                Me._IsEmailSendSelected = Value
                Me.OnPropertyChanged("IsEmailSendSelected")
            End If
        End Set
    End Property

    ''' <summary>
    ''' True only between the BeforeCancelling and AfterCancelling events; OnPropertyChanged reads
    ''' it to skip the addition and deduction conversions while a cancel restores old values.
    ''' </summary>
    Private _IsCancelling As Boolean

    Public ReadOnly Property IsCancelling As Boolean
        Get
            Return Me._IsCancelling
        End Get
    End Property

    ''' <summary>
    ''' Joins the parts that are present with ": ", e.g. a type text T, DocNr 100 and InvNbr 200
    ''' give "T: Dok-Nr: 100: RE-Nr: 200"; blank parts are skipped along with their separator.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim sb As New Text.StringBuilder
        If Me.DocType IsNot Nothing Then
            sb.Append(Me.DocType.GetTextByLanguage(Me.LanguageCode))
        End If
        If String.IsNullOrWhiteSpace(Me.DocNr) = False Then
            If sb.Length > 0 Then sb.Append(": ")
            sb.Append("Dok-Nr: ")
            sb.Append(Me.DocNr)
        End If
        If String.IsNullOrWhiteSpace(Me.InvNbr) = False Then
            If sb.Length > 0 Then sb.Append(": ")
            sb.Append("RE-Nr: ")
            sb.Append(Me.InvNbr)
        End If
        Return sb.ToString
    End Function

    Public Sub New()
        MyBase.New()
        ' Number validation is on by default, so OnBeforeSaving checks the numbers unless a caller
        ' in the assembly turns this off.
        Me.DoNotValidateNumbers = False
    End Sub

    ''' <summary>
    ''' Marks the start of a cancel so that value restores arriving through OnPropertyChanged leave
    ''' percentages and keys alone.
    ''' </summary>
    Private Sub DocHdr_BeforeCancelling(sender As Object, e As SavingCancelEventArgs) Handles MyBase.BeforeCancelling
        Me._IsCancelling = True
    End Sub

    Private Sub DocHdr_AfterCancelling(sender As Object, e As SavingEventArgs) Handles MyBase.AfterCancelling
        Me._IsCancelling = False
    End Sub

    ''' <summary>
    ''' Runs before the new value is stored, so Me.DocNr still holds the old value here. Because
    ''' only a blank Original is filled, a change from 100 to 101 and then to 102 leaves
    ''' OriginalDocNr at 100.
    ''' </summary>
    Protected Overrides Sub OnPropertyChanging(propertyName As String)
        Select Case propertyName
            Case "DocNr"
                If String.IsNullOrWhiteSpace(Me.OriginalDocNr) Then Me.OriginalDocNr = Me.DocNr

            Case "InvNbr"
                If String.IsNullOrWhiteSpace(Me.OriginalInvNr) Then Me.OriginalInvNr = Me.InvNbr

            Case "AccNbr"
                If String.IsNullOrWhiteSpace(Me.OriginalAccNr) Then Me.OriginalAccNr = Me.AccNbr
        End Select
        MyBase.OnPropertyChanging(propertyName)
    End Sub
    ''' <summary>
    ''' After a cancel the originals are cleared, so the next edit captures a fresh pre-edit value.
    ''' </summary>
    Protected Overrides Sub OnAfterCancellingCore()
        Me.OriginalDocNr = String.Empty
        Me.OriginalInvNr = String.Empty
        Me.OriginalAccNr = String.Empty
        MyBase.OnAfterCancellingCore()
    End Sub

    ''' <summary>
    ''' Derived updates run first and the base notification comes last. Nested calls such as
    ''' OnPropertyChanged("DocFullInvoiceAddress") come back through this override, match no case
    ''' and fall through to the base.
    ''' </summary>
    Protected Overrides Sub OnPropertyChanged(propertyName As String)
        Select Case propertyName
            Case "PaymentTerm", "InvDate"
                Me.CalculatePayTerm()

            Case "InvDeduction", "InvAdd"
                Me.CalculateSum()

            ' Typing a text that differs from the chosen predefined deduction detaches it by
            ' clearing InvDeductionKey; the InvAddText case below does the same for additions.
            Case "InvDeductionText"
                If Me.InvDeduction IsNot Nothing AndAlso
                        Not String.Equals(Me.InvDeduction.DeductionText, Me.InvDeductionText) Then
                    Me.InvDeductionKey = Guid.Empty
                End If

            Case "InvAddText"
                If Me.InvAdd IsNot Nothing AndAlso
                        Not String.Equals(Me.InvAdd.AdditionText, Me.InvAddText) Then
                    Me.InvAddKey = Guid.Empty
                End If

            ' Amount to percent of AmountExcl, e.g. 50 on 1000 gives 5. A zero base yields 0
            ' because Decimal division by zero would throw. The shared flag stops the InvAddPct
            ' change from re-entering conversion; the key is cleared because a typed amount no
            ' longer matches a predefined addition.
            Case "InvAddAmt" ' calculate Add in Pct
                If Me.IsCancelling Then Exit Select
                If DocHdrExtensions.CalcInProgress Then Exit Select
                DocHdrExtensions.CalcInProgress = True
                Me.InvAddKey = Guid.Empty
                If Me.AmountExcl = 0 Then
                    Me.InvAddPct = 0
                Else
                    Me.InvAddPct = (Me.InvAddAmt / Me.AmountExcl) * 100
                End If
                DocHdrExtensions.CalcInProgress = False
                Me.CalculateSum()

            ' No amount is derived from the percentage here; it only detaches the predefined
            ' addition and reruns CalculateSum. When InvAddPct is set by the amount branch, the
            ' flag makes this branch exit early.
            Case "InvAddPct"
                If Me.IsCancelling Then Exit Select
                If DocHdrExtensions.CalcInProgress Then Exit Select
                DocHdrExtensions.CalcInProgress = True
                Me.InvAddKey = Guid.Empty
                DocHdrExtensions.CalcInProgress = False
                Me.CalculateSum()

            ' Same conversion as for additions, e.g. InvDeductionAmt 30 on AmountExcl 1000 gives
            ' InvDeductionPct 3; a zero AmountExcl gives 0.
            Case "InvDeductionAmt" ' calculate Deduction in Pct
                If Me.IsCancelling Then Exit Select
                If DocHdrExtensions.CalcInProgress Then Exit Select
                DocHdrExtensions.CalcInProgress = True
                Me.InvDeductionKey = Guid.Empty
                If Me.AmountExcl = 0 Then
                    Me.InvDeductionPct = 0
                Else
                    Me.InvDeductionPct = (Me.InvDeductionAmt / Me.AmountExcl) * 100
                End If
                DocHdrExtensions.CalcInProgress = False
                Me.CalculateSum()

            ' Like InvAddPct: it clears InvDeductionKey and recalculates, and exits when the
            ' amount branch holds the shared flag.
            Case "InvDeductionPct" ' calculate Deduction in PCT
                If Me.IsCancelling Then Exit Select
                If DocHdrExtensions.CalcInProgress Then Exit Select
                DocHdrExtensions.CalcInProgress = True
                Me.InvDeductionKey = Guid.Empty
                DocHdrExtensions.CalcInProgress = False
                Me.CalculateSum()

            ' Clearing DocParam keeps the values already taken; a new DocParam supplies the
            ' payment term key, additions and deductions, and texts, in that order.
            Case "DocParam"
                If Me.DocParam Is Nothing Then Exit Select
                Me.PaymentTermKey = Me.DocParam.PayTermKey
                Me.TakeAdditionsAndDeductions(Me.DocParam)
                Me.TakeTextsFromDocParam()


            ' VatTotal has no setter of its own, so its change is announced here straight through
            ' the base.
            Case "VatAmount1", "VatAmount2", "VatAmount3"
                MyBase.OnPropertyChanged("VatTotal")

            ' The type's defaults are applied before the addresses are copied into the header.
            Case "DocTypeKey"
                ' get values from DocType
                Me.TakeValuesFromDocType()
                Me.CopyAdrToDocHdr()

            ' The invoice delivery address follows the one stored on the chosen invoice address.
            ' It becomes Guid.Empty when no invoice address is set, and Nothing when the address
            ' is not an Api.Address.Address.
            Case "InvAddressKey"
                If Me.InvAddress Is Nothing Then
                    Me.InvDeliveryAddressKey = Guid.Empty
                Else
                    Dim adr As Api.Address.Address = TryCast(Me.InvAddress, Api.Address.Address)
                    If adr IsNot Nothing Then
                        Me.InvDeliveryAddressKey = adr.InvDeliveryAdressKey
                    Else
                        Me.InvDeliveryAddressKey = Nothing
                    End If
                End If
                ' The copy and the notification let the composed invoice address reflect the new
                ' key.
                Me.CopyAdrToDocHdr()
                Me.OnPropertyChanged("DocFullInvoiceAddress")

            Case "DeliveryAddressKey"
                Me.CopyAdrToDocHdr()
                Me.OnPropertyChanged("DocFullShippingAddress")

            Case "OwnerAddressKey"
                Me.CopyAdrToDocHdr()
                Me.OnPropertyChanged("DocFullOwnerAddress")

            Case "InvDeliveryAddressKey"
                Me.CopyAdrToDocHdr()
                Me.OnPropertyChanged("DocFullInvoiceDeliveryAddress")

            ' A new invoice address supplies language, texts and e-mail in that order.
            Case "InvAddress"
                Me.TakeLanguageFromInvAdr()
                Me.TakeTextsFromInvAdr()
                Me.TakeEMailFromInvAdress()

            ' Contacts feed into the composed strings, so a change to a contact only needs a fresh
            ' notification.
            Case "InvContact"
                Me.OnPropertyChanged("DocFullInvoiceAddress")

            Case "DeliveryContact"
                Me.OnPropertyChanged("DocFullShippingAddress")

            Case "OwnerContact"
                Me.OnPropertyChanged("DocFullOwnerAddress")

            Case "InvoiceMailAdress"
                Me.OnPropertyChanged("InvoiceMailAdresses")

            ' Public flags that are set here on every change of the respective number.
            Case "DocNr"
                Me.DocNbrChanged = True

            Case "InvNbr"
                Me.InvNbrChanged = True

            Case "AccNbr"
                Me.AccNbrChanged = True

        End Select
        MyBase.OnPropertyChanged(propertyName)
    End Sub

    ''' <summary>
    ''' Handler for property changes of detail lines; only the listed properties trigger a new
    ''' total, and every other line change is ignored.
    ''' </summary>
    Friend Sub OnDocDetPropChanged(sender As Object, e As ComponentModel.PropertyChangedEventArgs)
        Select Case e.PropertyName
            Case "RetailPriceTot", "LineType", "VatCodeObj", "PartUnits"
                Me.CalculateSum()
        End Select
    End Sub

    ''' <summary>
    ''' Sums are recalculated before persisting so that the stored totals are current. The QR
    ''' reference is rebuilt only while InvCompleted is False, so a completed document keeps its
    ''' reference. If the base save fails, the originals stay set and the used numbers are not
    ''' stored.
    ''' </summary>
    Public Overrides Function Save(Optional enableRefCollectionUpdater As Boolean = False) As Boolean
        ' A deleted document is only removed; its values can no longer be read or set.
        If Me.IsDeleted Then Return MyBase.Save(enableRefCollectionUpdater)
        Me.CalculateSum()
        If Me.InvCompleted = False Then
            Me.VESRCode = QrReferenceExtension.CreateQrReference(Me)
        End If
        Dim CanSave As Boolean = MyBase.Save(enableRefCollectionUpdater)
        If CanSave = True Then
            Me.OriginalDocNr = String.Empty
            Me.OriginalInvNr = String.Empty
            Me.OriginalAccNr = String.Empty
            Me.SaveCurrentUsedNumbers()
        End If
        Return CanSave
    End Function

    ''' <summary>
    ''' Failed number validation cancels the save unless DoNotValidateNumbers is set; the base still
    ''' runs so its handlers see the Cancel flag.
    ''' </summary>
    Protected Overrides Sub OnBeforeSaving(savingCancelEventArgs As SavingCancelEventArgs)
        If Not Me.DoNotValidateNumbers AndAlso Me.ValidateDocHdrNumbers = False Then savingCancelEventArgs.Cancel = True
        MyBase.OnBeforeSaving(savingCancelEventArgs)
    End Sub

    ''' <summary>
    ''' Only a key that has a value equal to Guid.Empty is an error; a DocTypeKey with no value
    ''' passes validation.
    ''' </summary>
    Protected Overrides Function Validating() As Boolean
        Dim hasNoError As Boolean = True
        If Me.DocTypeKey.HasValue = True AndAlso Me.DocTypeKey.Value = Guid.Empty Then
            hasNoError = False
            MyBase.SetColumnError(InvoiceStrings.ErrorMustStateDocType, "DocTypeKey")
        End If
        Return hasNoError
    End Function

    ''' <summary>
    ''' Each reset must succeed before the next one starts; the first False is returned at once and
    ''' the detail lines are deleted only after all three succeed.
    ''' </summary>
    Protected Overrides Function DeleteReferenceData() As Boolean
        Dim retVal As Boolean = Me.ResetInvoicedCleaneds
        If retVal = False Then Return retVal

        retVal = Me.ResetInvoicedWasteDatas
        If retVal = False Then Return retVal
        retVal = Me.RemoveInstallFeeCharged
        If retVal = False Then Return retVal

        Me.DocDetails.DeleteAll()
        Return retVal

    End Function

    ''' <summary>
    ''' No extra reference data is written on save, so this always reports success.
    ''' </summary>
    Protected Overrides Function SaveReferenceData() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Does nothing without a DocParam. Each assignment passes through OnPropertyChanging and
    ''' OnPropertyChanged, so the old numbers are captured as originals and the Changed flags are
    ''' set.
    ''' </summary>
    Public Sub GetDocInvNumbers()
        If Me.DocParam IsNot Nothing Then
            Me.DocNr = Me.DocParam.GetNextNumber(DocSearchBy.DocNbr, True, False)
            Me.InvNbr = Me.DocParam.GetNextNumber(DocSearchBy.InvNbr, True, False)
            Me.AccNbr = Me.DocParam.GetNextNumber(DocSearchBy.AccNbr, True, False)
        End If
    End Sub
    ''' <summary>
    ''' When the address is not kept in the document, the linked Address formats itself, and "" is
    ''' returned if it is missing or of another type. Otherwise, e.g. Name1 A, Name2 B, street S 1,
    ''' zip 8000 and place Z give "A B, S 1, 8000 Z" on one line.
    ''' </summary>
    Private Function GetFullInvoiceAddress(oneLine As Boolean) As String
        Dim firstSep As String = ", "
        If oneLine = False Then firstSep = vbCrLf

        If Me.InvAdrInDoc = False Then
            Dim adr As Api.Address.Address = TryCast(Me.InvAddress, Api.Address.Address)
            If adr Is Nothing Then Return ""
            Return adr.GetFullInvoiceAddress(oneLine)
        End If

        Dim sb As New Text.StringBuilder
        If String.IsNullOrWhiteSpace(Me.InvAdrName1) = False Then
            sb.Append(Me.InvAdrName1)
        End If

        If String.IsNullOrWhiteSpace(Me.InvAdrName2) = False Then
            If sb.Length > 0 Then sb.Append(" ")
            sb.Append(Me.InvAdrName2)
        End If

        If String.IsNullOrWhiteSpace(Me.InvAdrName3) = False Then
            If sb.Length > 0 Then sb.Append(" ")
            sb.Append(Me.InvAdrName3)
        End If

        If String.IsNullOrWhiteSpace(Me.InvContact) = False Then
            If sb.Length > 0 Then sb.Append(firstSep)
            sb.Append(Me.InvContact)
        End If

        If String.IsNullOrWhiteSpace(Me.InvAdrStreet) = False Then
            If sb.Length > 0 Then sb.Append(firstSep)
            sb.Append(Me.InvAdrStreet)
        End If

        ' Local to each group: it is reset below so that zip and place share exactly one separator
        ' before them, while the PO box gets its own.
        Dim firstSepUsed As Boolean = False
        If String.IsNullOrWhiteSpace(Me.InvAdrPObox) = False Then
            If firstSepUsed = False AndAlso sb.Length > 0 Then
                firstSepUsed = True
                sb.Append(firstSep)
            End If
            sb.Append(Me.InvAdrPObox)
        End If

        firstSepUsed = False
        If String.IsNullOrWhiteSpace(Me.InvAdrZip) = False Then
            If firstSepUsed = False AndAlso sb.Length > 0 Then
                firstSepUsed = True
                sb.Append(firstSep)
            End If
            sb.Append(Me.InvAdrZip)
        End If

        If String.IsNullOrWhiteSpace(Me.InvAdrPlace) = False Then
            If firstSepUsed = False AndAlso sb.Length > 0 Then
                firstSepUsed = True
                sb.Append(firstSep)
            End If
            ' The space goes between zip and place only when a zip was written, so a place without
            ' a zip has no leading space.
            If String.IsNullOrWhiteSpace(Me.InvAdrZip) = False Then sb.Append(" ")
            sb.Append(Me.InvAdrPlace)
        End If
        Return sb.ToString()
    End Function
    ''' <summary>
    ''' Raises the four composed-address notifications through the override, where they fall through
    ''' to the base so bindings re-read them.
    ''' </summary>
    Friend Sub ResetAddresses()
        Me.OnPropertyChanged(propertyName:="DocFullInvoiceAddress")
        Me.OnPropertyChanged(propertyName:="DocFullShippingAddress")
        Me.OnPropertyChanged(propertyName:="DocFullOwnerAddress")
        Me.OnPropertyChanged(propertyName:="DocFullInvoiceDeliveryAddress")
    End Sub
    ''' <summary>
    ''' Same layout as the invoice address, built from the Delivery fields. When the address is not
    ''' kept in the document, the linked delivery Address is formatted with its
    ''' GetFullInvoiceAddress.
    ''' </summary>
    Private Function GetFullShippingAddress(oneLine As Boolean) As String
        Dim firstSep As String = ", "
        If oneLine = False Then firstSep = vbCrLf

        If Me.DeliverAdrInDoc = False Then
            Dim adr As Api.Address.Address = TryCast(Me.DeliveryAddress, Api.Address.Address)
            If adr Is Nothing Then Return ""
            Return adr.GetFullInvoiceAddress(oneLine)
        End If

        Dim sb As New Text.StringBuilder
        If String.IsNullOrWhiteSpace(Me.DeliveryAdrName1) = False Then
            sb.Append(Me.DeliveryAdrName1)
        End If

        If String.IsNullOrWhiteSpace(Me.DeliveryAdrName2) = False Then
            If sb.Length > 0 Then sb.Append(" ")
            sb.Append(Me.DeliveryAdrName2)
        End If

        If String.IsNullOrWhiteSpace(Me.DeliveryAdrName3) = False Then
            If sb.Length > 0 Then sb.Append(" ")
            sb.Append(Me.DeliveryAdrName3)
        End If

        If String.IsNullOrWhiteSpace(Me.DeliveryContact) = False Then
            If sb.Length > 0 Then sb.Append(firstSep)
            sb.Append(Me.DeliveryContact)
        End If

        If String.IsNullOrWhiteSpace(Me.DeliveryAdrStreet) = False Then
            If sb.Length > 0 Then sb.Append(firstSep)
            sb.Append(Me.DeliveryAdrStreet)
        End If

        Dim firstSepUsed As Boolean = False
        If String.IsNullOrWhiteSpace(Me.DeliveryAdrPObox) = False Then
            If firstSepUsed = False AndAlso sb.Length > 0 Then
                firstSepUsed = True
                sb.Append(firstSep)
            End If
            sb.Append(Me.DeliveryAdrPObox)
        End If

        firstSepUsed = False
        If String.IsNullOrWhiteSpace(Me.DeliveryAdrZip) = False Then
            If firstSepUsed = False AndAlso sb.Length > 0 Then
                firstSepUsed = True
                sb.Append(firstSep)
            End If
            sb.Append(Me.DeliveryAdrZip)
        End If

        If String.IsNullOrWhiteSpace(Me.DeliveryAdrPlace) = False Then
            If firstSepUsed = False AndAlso sb.Length > 0 Then
                firstSepUsed = True
                sb.Append(firstSep)
            End If
            If String.IsNullOrWhiteSpace(Me.DeliveryAdrZip) = False Then sb.Append(" ")
            sb.Append(Me.DeliveryAdrPlace)
        End If
        Return sb.ToString()
    End Function
    ''' <summary>
    ''' Same layout again, built from the Owner fields, and it falls back to the linked owner
    ''' Address formatted with GetFullInvoiceAddress.
    ''' </summary>
    Private Function GetFullOwnerAddress(oneLine As Boolean) As String
        Dim firstSep As String = ", "
        If oneLine = False Then firstSep = vbCrLf

        If Me.OwnerAdrInDoc = False Then
            Dim adr As Api.Address.Address = TryCast(Me.OwnerAddress, Api.Address.Address)
            If adr Is Nothing Then Return ""
            Return adr.GetFullInvoiceAddress(oneLine)
        End If

        Dim sb As New Text.StringBuilder
        If String.IsNullOrWhiteSpace(Me.OwnerAdrName1) = False Then
            sb.Append(Me.OwnerAdrName1)
        End If

        If String.IsNullOrWhiteSpace(Me.OwnerAdrName2) = False Then
            If sb.Length > 0 Then sb.Append(" ")
            sb.Append(Me.OwnerAdrName2)
        End If

        If String.IsNullOrWhiteSpace(Me.OwnerAdrName3) = False Then
            If sb.Length > 0 Then sb.Append(" ")
            sb.Append(Me.OwnerAdrName3)
        End If

        If String.IsNullOrWhiteSpace(Me.OwnerContact) = False Then
            If sb.Length > 0 Then sb.Append(firstSep)
            sb.Append(Me.OwnerContact)
        End If

        If String.IsNullOrWhiteSpace(Me.OwnerAdrStreet) = False Then
            If sb.Length > 0 Then sb.Append(firstSep)
            sb.Append(Me.OwnerAdrStreet)
        End If

        Dim firstSepUsed As Boolean = False
        If String.IsNullOrWhiteSpace(Me.OwnerAdrPObox) = False Then
            If firstSepUsed = False AndAlso sb.Length > 0 Then
                firstSepUsed = True
                sb.Append(firstSep)
            End If
            sb.Append(Me.OwnerAdrPObox)
        End If

        firstSepUsed = False
        If String.IsNullOrWhiteSpace(Me.OwnerAdrZIP) = False Then
            If firstSepUsed = False AndAlso sb.Length > 0 Then
                firstSepUsed = True
                sb.Append(firstSep)
            End If
            sb.Append(Me.OwnerAdrZIP)
        End If

        If String.IsNullOrWhiteSpace(Me.OwnerAdrPlace) = False Then
            If firstSepUsed = False AndAlso sb.Length > 0 Then
                firstSepUsed = True
                sb.Append(firstSep)
            End If
            If String.IsNullOrWhiteSpace(Me.OwnerAdrZIP) = False Then sb.Append(" ")
            sb.Append(Me.OwnerAdrPlace)
        End If
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Set to True by OnPropertyChanged whenever DocNr, InvNbr or AccNbr changes.
    ''' </summary>
    Public DocNbrChanged As Boolean
    Public InvNbrChanged As Boolean
    Public AccNbrChanged As Boolean


    ''' <summary>
    ''' When True, OnBeforeSaving skips ValidateDocHdrNumbers; the constructor sets it to False.
    ''' </summary>
    Private _DoNotValidateNumbers As Boolean

    Friend Property DoNotValidateNumbers As Boolean
        Get
            Return Me._DoNotValidateNumbers
        End Get
        Set
            Me._DoNotValidateNumbers = Value
        End Set
    End Property
    ''' <summary>
    ''' Holds the first value from before an edit since the last successful save or cancel; it is
    ''' empty when nothing has changed.
    ''' </summary>
    Private _OriginalDocNr As String
    Friend Property OriginalDocNr As String
        Get
            Return Me._OriginalDocNr
        End Get
        Set
            Me._OriginalDocNr = Value
        End Set
    End Property
    Private _OriginalInvNr As String
    Friend Property OriginalInvNr As String
        Get
            Return Me._OriginalInvNr
        End Get
        Set
            Me._OriginalInvNr = Value
        End Set
    End Property
    Private _OriginalAccNr As String
    Friend Property OriginalAccNr As String
        Get
            Return Me._OriginalAccNr
        End Get
        Set
            Me._OriginalAccNr = Value
        End Set
    End Property
End Class
