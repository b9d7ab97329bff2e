Option Strict Off
Option Explicit On
Imports System
Imports System.Data
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Gallanix.Dal
Imports Ixtelix.Data

<DisplayName("Steuersätze"), Description("Tabelle: tblTaxes. Taxcodes VAT"), GridEditable(True), EntityClassMetadata(TableName:="tblTaxes", DataTableName:="Taxes", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)> _
Public Class Taxes
    Inherits Gallanix.Dal.Table(Of Tax, FinancialManager)

#Region "Constructors"
    Friend Sub New(manager As FinancialManager)
        MyBase.New(manager)
    End Sub
    Friend Sub New(manager As FinancialManager, noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub
    Friend Sub New(manager As FinancialManager, filterExpression As String, sort As String)
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub
    Friend Sub New(manager As FinancialManager, filterExpression As String)
        MyBase.New(manager, Nothing, filterExpression, "")
    End Sub
    Friend Sub New(manager As FinancialManager, getList As Func(Of IEnumerable(Of Tax)), sort As String, sourceList As Taxes)
        MyBase.New(manager, getList, sort, sourceList)
    End Sub
    Friend Sub New(manager As FinancialManager, getList As Func(Of IEnumerable(Of Tax)), sourceList As Taxes)
        MyBase.New(manager, getList, "", sourceList)
    End Sub
    Friend Sub New(manager As FinancialManager, account As Account)
        MyBase.New(manager, Nothing, "([VATAccKey] = '" & account.Key.ToString & "')", "")
        Me.SetParentObj("VATAcc", account)
    End Sub

    Friend ReadOnly Property VATAcc As Account
        Get
            Return Me.GetParentObj(Of Account)("VATAcc")
        End Get
    End Property
#End Region

#Region "Properties"

    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine & "Please use the ""Manager"" property from now on!", False), Browsable(False), [ReadOnly](True)> Public ReadOnly Property FinancialManager As FinancialManager
        Get
            Return MyBase.Manager
        End Get
    End Property

    Public Shadows Function ItemByPk(key As Guid) As Tax
        Return If(Me.Count <= 0, Nothing, Me.Where(Function(itm As Tax) Object.Equals(itm.Key, key)).FirstOrDefault)
    End Function

    Public Shadows Function ItemByUk(taxCode As String) As Tax
        Return If(Me.Count <= 0, Nothing, Me.Where(Function(itm As Tax) Object.Equals(itm.TaxCode, taxCode)).FirstOrDefault)
    End Function

#End Region

#Region "Methods overridden"

    Protected Overrides Sub InsertItemCore(index As Integer, item As Tax)
        If item IsNot Nothing AndAlso VATAcc IsNot Nothing Then
            item.VATAccKey = VATAcc.Key
        End If
        MyBase.InsertItemCore(index, item)
    End Sub

    Public Function FindByCode(code As String) As Tax
        If String.IsNullOrWhiteSpace(code) Then Return Nothing
        If Me.Count = 0 Then Return Nothing
        Return (From itm In Me Where String.Equals(itm.TaxCode, code, StringComparison.CurrentCultureIgnoreCase)).FirstOrDefault
    End Function

    Public Function Find(key As Guid) As Tax
        Return (From itm In Me Where Object.Equals(itm.Key, key)).FirstOrDefault
    End Function

#End Region

End Class

<DisplayName("Steuersätze"), Description("Tabelle: tblTaxes. Taxcodes VAT"), GridEditable(True), EntityClassMetadata(TableName:="tblTaxes", DataTableName:="Taxes", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)> _
Public Class Tax
    Inherits DataRowObject(Of FinancialManager)

#Region "Constructors"

#End Region

#Region "Relations"
    <DisplayName("Konten"), Browsable(False)> _
    Public ReadOnly Property Accounts As Accounts
        Get
            If Me.GetRelObject(Of Accounts)("Accounts") Is Nothing Then
                Me.SetRelObject("Accounts", New Accounts(MyBase.Manager, Me))
            End If
            Return Me.GetRelObject(Of Accounts)("Accounts")
        End Get
    End Property
#End Region

#Region "Properties"

    ''' <summary>
    ''' Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>
    ''' </summary>
    <DisplayName("Key"), Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")> _
    <Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
    <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)> _
    <Editable(True), Browsable(False)> _
    Public ReadOnly Property Key() As System.Guid
        Get
            Return Me.GetRowValue(Of System.Guid)("Key")
        End Get
    End Property

    ''' <summary>
    ''' Feld: TaxCode. <caption=Steuerschlüssel> <fielduse=mand> <prompt=Steuerschlüssel> <sort=2>
    ''' </summary>
    <DisplayName("Steuerschlüssel"), Description("Feld: TaxCode. <caption=Steuerschlüssel> <fielduse=mand> <prompt=Steuerschlüssel> <sort=2>")> _
    <Display(Name:="Steuerschlüssel", ShortName:="Steuerschlüssel", Prompt:="Steuerschlüssel", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
    <EntityMemberMetadata(FieldName:="TaxCode", Usage:=Usage.Mandatory, MaxLength:=10, IsUnique:=True)> _
    <Editable(True), Required(), Browsable(True)> _
    Public Property TaxCode() As System.String
        Get
            Return Me.GetRowValue(Of String)("TaxCode", "")
        End Get
        Set(ByVal value As System.String)
            MyBase.SetRowValue(Of String)("TaxCode", value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: Pct. <caption=Prozent> <fielduse=mand> <prompt=Prozent> <sort=3>
    ''' </summary>
    <DisplayName("Prozent"), Description("Feld: Pct. <caption=Prozent> <fielduse=mand> <prompt=Prozent> <sort=3>")> _
    <Display(Name:="Prozent", ShortName:="Prozent", Prompt:="Prozent", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
    <EntityMemberMetadata(FieldName:="Pct", Usage:=Usage.Mandatory)> _
    <Editable(True), Required(), Browsable(True)> _
    Public Property Pct() As Single
        Get
            Return Me.GetRowValue(Of System.Single)("Pct", 0)
        End Get
        Set(ByVal value As System.Single)
            MyBase.SetRowValue(Of System.Single)("Pct", value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: Quote. QUUOTE means additional reduction on the tax <caption=Quote> <fielduse=edit> <prompt=Quotenabzug auf Steuer> <sort=4>
    ''' </summary>
    <DisplayName("Quote"), Description("Feld: Quote. QUUOTE means additional reduction on the tax <caption=Quote> <fielduse=edit> <prompt=Quotenabzug auf Steuer> <sort=4>")> _
    <Display(Name:="Quote", Description:="QUUOTE means additional reduction on the tax", ShortName:="Quote", Prompt:="Quotenabzug auf Steuer", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
    <EntityMemberMetadata(FieldName:="Quote", Usage:=Usage.Edit, MaxLength:=25)> _
    <Editable(True), Browsable(True)> _
    Public Property Quote() As System.String
        Get
            Return Me.GetRowValue(Of System.String)("Quote")
        End Get
        Set(ByVal value As System.String)
            MyBase.SetRowValue(Of System.String)("Quote", value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: BruttoNetto. 1= brutto; 0=netto <caption=Brutto/Netto> <fielduse=edit> <prompt=Abzug von Brutto oder Netto> <sort=5>
    ''' </summary>
    <DisplayName("Brutto/Netto"), Description("Feld: BruttoNetto. 1= brutto; 0=netto <caption=Brutto/Netto> <fielduse=edit> <prompt=Abzug von Brutto oder Netto> <sort=5>")> _
    <Display(Name:="Brutto/Netto", Description:="1= brutto; 0=netto", ShortName:="Brutto/Netto", Prompt:="Abzug von Brutto oder Netto", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
    <EntityMemberMetadata(FieldName:="BruttoNetto", Usage:=Usage.Edit)> _
    <Editable(True), Browsable(True)> _
    Public Property BruttoNetto() As System.Nullable(Of System.Int32)
        Get
            Return Me.GetRowValue(Of System.Nullable(Of System.Int32))("BruttoNetto")
        End Get
        Set(ByVal value As System.Nullable(Of System.Int32))
            Me.SetRowValue(Of System.Nullable(Of System.Int32))("BruttoNetto", value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: VATAccKey. <caption=Automatikkonto> <fielduse=edit> <prompt=Automatikkonto> <sort=6>
    ''' </summary>
    <DisplayName("Automatikkonto"), Description("Feld: VATAccKey. <caption=Automatikkonto> <fielduse=edit> <prompt=Automatikkonto> <sort=6>")> _
    <Display(Name:="Automatikkonto", ShortName:="Automatikkonto", Prompt:="Automatikkonto", AutoGenerateField:=False, AutoGenerateFilter:=False)> _
    <EntityMemberMetadata(FieldName:="VATAccKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")> _
    <Editable(False), Browsable(False)> _
    Public Property VATAccKey() As System.Nullable(Of System.Guid)
        Get
            Return Me.GetRowValue(Of System.Nullable(Of System.Guid))("VATAccKey")
        End Get
        Set(ByVal value As System.Nullable(Of System.Guid))
            MyBase.SetRowValue(Of System.Nullable(Of System.Guid))("VATAccKey", value, "VATAcc")
        End Set
    End Property

    ''' <summary>
    ''' Feld: VATAccKey. <caption=Automatikkonto> <fielduse=edit> <prompt=Automatikkonto> <sort=6>
    ''' </summary>
    <DisplayName("Automatikkonto"), Description("Feld: VATAccKey. <caption=Automatikkonto> <fielduse=edit> <prompt=Automatikkonto> <sort=6>")> _
    <Display(Name:="Automatikkonto", ShortName:="Automatikkonto", Prompt:="Automatikkonto", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
    <EntityMemberMetadata(FieldName:="VATAccKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")> _
    <Editable(True), Browsable(True)> _
    Public ReadOnly Property VATAcc As Account
        Get
            If MyBase.GetRelObject(Of Account)("VATAcc") Is Nothing Then
                If MyBase.Manager Is Nothing Then Return Nothing
                MyBase.SetRelObject("VATAcc", MyBase.Manager.Accounts.FindItem("Key", Me.VATAccKey))
            End If
            Return MyBase.GetRelObject(Of Account)("VATAcc")
        End Get
    End Property

    ''' <summary>
    ''' Feld: BookingTxt. <caption=Buchungstext> <fielduse=edit> <prompt=Optionaler Buchungstext> <sort=7>
    ''' </summary>
    <DisplayName("Buchungstext"), Description("Feld: BookingTxt. <caption=Buchungstext> <fielduse=edit> <prompt=Optionaler Buchungstext> <sort=7>")> _
    <Display(Name:="Buchungstext", ShortName:="Buchungstext", Prompt:="Optionaler Buchungstext", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
    <EntityMemberMetadata(FieldName:="BookingTxt", Usage:=Usage.Edit, MaxLength:=25)> _
    <Editable(True), Browsable(True)> _
    Public Property BookingTxt() As System.String
        Get
            Return Me.GetRowValue(Of System.String)("BookingTxt")
        End Get
        Set(ByVal value As System.String)
            MyBase.SetRowValue(Of System.String)("BookingTxt", value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: AlterTaxCode. <caption=Alternativschlüssel> <fielduse=edit> <prompt=Alternativer Steuerschlüssel für externe Systeme> <sort=8>
    ''' </summary>
    <DisplayName("Alternativschlüssel"), Description("Feld: AlterTaxCode. <caption=Alternativschlüssel> <fielduse=edit> <prompt=Alternativer Steuerschlüssel für externe Systeme> <sort=8>")> _
    <Display(Name:="Alternativschlüssel", ShortName:="Alternativschlüssel", Prompt:="Alternativer Steuerschlüssel für externe Systeme", Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
    <EntityMemberMetadata(FieldName:="AlterTaxCode", Usage:=Usage.Edit, MaxLength:=15)> _
    <Editable(True), Browsable(True)> _
    Public Property AlterTaxCode() As System.String
        Get
            Return Me.GetRowValue(Of System.String)("AlterTaxCode")
        End Get
        Set(ByVal value As System.String)
            MyBase.SetRowValue(Of System.String)("AlterTaxCode", value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=10>
    ''' </summary>
    <DisplayName("Aenderungsdatum"), Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=10>")> _
    <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=10, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
    <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)> _
    <Editable(False), Browsable(True)> _
    Public ReadOnly Property DateEdited() As System.DateTime
        Get
            Return Me.GetRowValue(Of System.DateTime)("DateEdited", New DateTime(1900, 1, 1, 0, 0, 0))
        End Get
    End Property

    ''' <summary>
    ''' Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=11>
    ''' </summary>
    <DisplayName("Erfasser"), Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=11>")> _
    <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=11, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
    <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)> _
    <Editable(False), Browsable(True)> _
    Public ReadOnly Property UserEdited() As System.String
        Get
            Return Me.GetRowValue(Of System.String)("UserEdited", "sys")
        End Get
    End Property

    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine & "Please use the ""Manager"" property from now on!", False), Browsable(False), [ReadOnly](True)> _
    Public ReadOnly Property FinancialManager As FinancialManager
        Get
            Return MyBase.Manager
        End Get
    End Property

    <Browsable(True), [ReadOnly](True)> _
    Public ReadOnly Property Myself() As Tax
        Get
            Return Me
        End Get
    End Property


#End Region

#Region "Methods overridden"

    Public Overrides Function ToString() As String
        Return TaxCode
    End Function

    ''' <summary>
    ''' Compares two instances, returns True if their tax codes match (ignoring case)
    ''' </summary>
    Public Overrides Function Equals(obj As Object) As Boolean
        If obj Is Nothing Then Return False
        If Me.GetType.Equals(obj.GetType) = False Then Return False

        Dim itm As Tax = DirectCast(obj, Tax)
        Return (String.Equals(Me.TaxCode, itm.TaxCode, StringComparison.CurrentCultureIgnoreCase))

    End Function

    Shared Overloads Function Equals(objA As Tax, objB As Tax) As Boolean
        If objB Is Nothing Then
            Return (objA Is Nothing)
        End If
        If objA IsNot Nothing Then
            If objA.GetType.Equals(objB.GetType) = False Then Return False
        Else
            Return False
        End If

        Return objA.Equals(objB)
    End Function

#End Region

#Region "Methods not overriden"

    Protected Overrides Function Validating() As Boolean
        Return True
    End Function

    Protected Overrides Function DeleteReferenceData() As Boolean
        Return True
    End Function

    Protected Overrides Function SaveReferenceData() As Boolean
        Return True
    End Function

#End Region

End Class

<DisplayName("Zahlungsarten"), Description("Tabelle: tblPaymentTypes. Type of pyments like Cash, EC, Invoice, Twint, etc."), GridEditable(True), EntityClassMetadata(TableName:="tblPaymentTypes", DataTableName:="PaymentTypes", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)> _
Public Class PaymentTypes
    Inherits Gallanix.Dal.Table(Of PaymentType, FinancialManager)

#Region "Constructors"
    Friend Sub New(manager As FinancialManager)
        MyBase.New(manager)
    End Sub
    Friend Sub New(manager As FinancialManager, noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub
    Friend Sub New(manager As FinancialManager, filterExpression As String, sort As String)
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub
    Friend Sub New(manager As FinancialManager, filterExpression As String)
        MyBase.New(manager, Nothing, filterExpression, "")
    End Sub
    Friend Sub New(manager As FinancialManager, getList As Func(Of IEnumerable(Of PaymentType)), sort As String, sourceList As PaymentTypes)
        MyBase.New(manager, getList, sort, sourceList)
    End Sub
    Friend Sub New(manager As FinancialManager, getList As Func(Of IEnumerable(Of PaymentType)), sourceList As PaymentTypes)
        MyBase.New(manager, getList, "", sourceList)
    End Sub
#End Region

#Region "Properties"

    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine & "Please use the ""Manager"" property from now on!", False), Browsable(False), [ReadOnly](True)> Public ReadOnly Property FinancialManager As FinancialManager
        Get
            Return MyBase.Manager
        End Get
    End Property

    Public Shadows Function ItemByPk(key As Guid) As PaymentType
        Return If(Me.Count <= 0, Nothing, Me.Where(Function(itm As PaymentType) Object.Equals(itm.Key, key)).FirstOrDefault)
    End Function


#End Region


End Class

<DisplayName("Zahlungsarten"), Description("Tabelle: tblPaymentTypes. Type of pyments like Cash, EC, Invoice, Twint, etc."), GridEditable(True), EntityClassMetadata(TableName:="tblPaymentTypes", DataTableName:="PaymentTypes", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)> _
Public Class PaymentType
    Inherits DataRowObject(Of FinancialManager)

#Region "Constructors"

#End Region


#Region "Properties"

    ''' <summary>
    ''' Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <nosearch> <nofilter> <sort=1>
    ''' </summary>
    <DisplayName("Key"), Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <nosearch> <nofilter> <sort=1>")> _
    <Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
    <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)> _
    <Editable(True), Browsable(False)> _
    Public ReadOnly Property Key() As System.Guid
        Get
            Return Me.GetRowValue(Of System.Guid)("Key")
        End Get
    End Property

    ''' <summary>
    ''' Feld: ShortCode. short code of paymenttype <caption=Zahlungsart> <fielduse=edit> <prompt=Zahlungsart> <nosearch> <nofilter> <sort=2>
    ''' </summary>
    <DisplayName("Zahlungsart"), Description("Feld: ShortCode. short code of paymenttype <caption=Zahlungsart> <fielduse=edit> <prompt=Zahlungsart> <nosearch> <nofilter> <sort=2>")> _
    <Display(Name:="Zahlungsart", Description:="short code of paymenttype", ShortName:="Zahlungsart", Prompt:="Zahlungsart", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=False)> _
    <EntityMemberMetadata(FieldName:="ShortCode", Usage:=Usage.Edit, MaxLength:=6, NoSearch:=True, NoFilter:=True)> _
    <Editable(True), Browsable(True)> _
    Public Property ShortCode() As System.String
        Get
            Return Me.GetRowValue(Of System.String)("ShortCode")
        End Get
        Set(ByVal value As System.String)
            MyBase.SetRowValue(Of System.String)("ShortCode", value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: PayDesc. Long desc of payment channel of paymenttype <caption=Zahlungsanbieter> <fielduse=edit> <prompt=Netzwerk zAHLUNGSANBIETER> <nosearch> <nofilter> <sort=3>
    ''' </summary>
    <DisplayName("Zahlungsanbieter"), Description("Feld: PayDesc. Long desc of payment channel of paymenttype <caption=Zahlungsanbieter> <fielduse=edit> <prompt=Netzwerk zAHLUNGSANBIETER> <nosearch> <nofilter> <sort=3>")> _
    <Display(Name:="Zahlungsanbieter", Description:="Long desc of payment channel of paymenttype", ShortName:="Zahlungsanbieter", Prompt:="Netzwerk zAHLUNGSANBIETER", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=False)> _
    <EntityMemberMetadata(FieldName:="PayDesc", Usage:=Usage.Edit, MaxLength:=50, NoSearch:=True, NoFilter:=True)> _
    <Editable(True), Browsable(True)> _
    Public Property PayDesc() As System.String
        Get
            Return Me.GetRowValue(Of System.String)("PayDesc")
        End Get
        Set(ByVal value As System.String)
            MyBase.SetRowValue(Of System.String)("PayDesc", value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: PaymentPlace. ayment type B=Barkasse; I=per Invoice e <caption=Zahlungsort Barkasse=B; Rechnung=I> <fielduse=edit> <prompt=Ort der des Zahlungswegse Barkasse oder Rechnungs> <nosearch> <nofilter> <sort=4>
    ''' </summary>
    <DisplayName("Zahlungsort Barkasse=B; Rechnung=I"), Description("Feld: PaymentPlace. ayment type B=Barkasse; I=per Invoice e <caption=Zahlungsort Barkasse=B; Rechnung=I> <fielduse=edit> <prompt=Ort der des Zahlungswegse Barkasse oder Rechnungs> <nosearch> <nofilter> <sort=4>")> _
    <Display(Name:="Zahlungsort Barkasse=B; Rechnung=I", Description:="ayment type B=Barkasse; I=per Invoice e", ShortName:="Zahlungsort Barkasse=B; Rechnung=I", Prompt:="Ort der des Zahlungswegse Barkasse oder Rechnungs", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=False)> _
    <EntityMemberMetadata(FieldName:="PaymentPlace", Usage:=Usage.Edit, MaxLength:=25, NoSearch:=True, NoFilter:=True)> _
    <Editable(True), Browsable(True)> _
    Public Property PaymentPlace() As System.String
        Get
            Return Me.GetRowValue(Of System.String)("PaymentPlace")
        End Get
        Set(ByVal value As System.String)
            MyBase.SetRowValue(Of System.String)("PaymentPlace", value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: PaymentChannelKey. for future use Bar or CreditCard, Twint, etc. <caption=not implemented> <fielduse=edit> <prompt=noch nicht verwendet> <nosearch> <nofilter> <sort=5>
    ''' </summary>
    <DisplayName("not implemented"), Description("Feld: PaymentChannelKey. for future use Bar or CreditCard, Twint, etc. <caption=not implemented> <fielduse=edit> <prompt=noch nicht verwendet> <nosearch> <nofilter> <sort=5>")> _
    <Display(Name:="not implemented", Description:="for future use Bar or CreditCard, Twint, etc.", ShortName:="not implemented", Prompt:="noch nicht verwendet", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=False)> _
    <EntityMemberMetadata(FieldName:="PaymentChannelKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True)> _
    <Editable(True), Browsable(True)> _
    Public Property PaymentChannelKey() As System.Nullable(Of System.Guid)
        Get
            Return Me.GetRowValue(Of System.Nullable(Of System.Guid))("PaymentChannelKey")
        End Get
        Set(ByVal value As System.Nullable(Of System.Guid))
            MyBase.SetRowValue(Of System.Nullable(Of System.Guid))("PaymentChannelKey", value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: ButtonNbr. <sort=6>
    ''' </summary>
    <DisplayName("ButtonNbr"), Description("Feld: ButtonNbr. <sort=6>")> _
    <Display(Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
    <EntityMemberMetadata(FieldName:="ButtonNbr", Usage:=Usage.None)> _
    <Editable(True), Browsable(True)> _
    Public Property ButtonNbr() As System.Nullable(Of System.Int32)
        Get
            Return Me.GetRowValue(Of System.Nullable(Of System.Int32))("ButtonNbr")
        End Get
        Set(ByVal value As System.Nullable(Of System.Int32))
            MyBase.SetRowValue(Of System.Nullable(Of System.Int32))("ButtonNbr", value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=8>
    ''' </summary>
    <DisplayName("Aenderungsdatum"), Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=8>")> _
    <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
    <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)> _
    <Editable(False), Browsable(True)> _
    Public ReadOnly Property DateEdited() As System.DateTime
        Get
            Return Me.GetRowValue(Of System.DateTime)("DateEdited", New DateTime(1900, 1, 1, 0, 0, 0))
        End Get
    End Property

    ''' <summary>
    ''' Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=9>
    ''' </summary>
    <DisplayName("Erfasser"), Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=9>")> _
    <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=9, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
    <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)> _
    <Editable(False), Browsable(True)> _
    Public ReadOnly Property UserEdited() As System.String
        Get
            Return Me.GetRowValue(Of System.String)("UserEdited", "sys")
        End Get
    End Property

    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine & "Please use the ""Manager"" property from now on!", False), Browsable(False), [ReadOnly](True)> _
    Public ReadOnly Property FinancialManager As FinancialManager
        Get
            Return MyBase.Manager
        End Get
    End Property

    <Browsable(True), [ReadOnly](True)> _
    Public ReadOnly Property Myself() As PaymentType
        Get
            Return Me
        End Get
    End Property

#End Region

#Region "Methods overridden"

    Public Overrides Function ToString() As String
        Return ShortCode
    End Function

#End Region

#Region "Methods not overriden"

    Protected Overrides Function Validating() As Boolean
        Return True
    End Function

    Protected Overrides Function DeleteReferenceData() As Boolean
        Return True
    End Function

    Protected Overrides Function SaveReferenceData() As Boolean
        Return True
    End Function


#End Region

End Class
