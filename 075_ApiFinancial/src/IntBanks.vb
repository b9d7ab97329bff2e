' Builds a typed list of IntBank rows on top of Gallanix.Dal.Table, owned by a FinancialManager.
' The list is loaded either whole, by filter and sort, from a supplied item function, or
' restricted to the banks of one parent record. Each parent constructor builds a filter on the
' matching foreign-key column and records the parent under a relation name. InsertItemCore later
' reads those parents back and writes their keys into new items, so an item added to such a child
' list joins that parent.
Imports Ixtelix.Data
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel

<DisplayName("Interne Banken")>
<Description("Tabelle: tblIntBanks. Interne Banken by by own")>
<GridEditable(False), EntityClassMetadata(TableName:="tblIntBanks", DataTableName:="IntBanks", ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class IntBanks
	Inherits Gallanix.Dal.Table(Of IntBank, FinancialManager)

	Friend Sub New(manager As FinancialManager)
		MyBase.New(manager)
	End Sub

	Friend Sub New(manager As FinancialManager, noLoadData As Boolean)
		MyBase.New(manager, noLoadData)
	End Sub

	''' <summary>
	''' Passes Nothing where the item function would go, so the rows come from the table, filtered
	''' by filterExpression and ordered by sort.
	''' </summary>
	Friend Sub New(Manager As FinancialManager, filterExpression As String, sort As String)
		MyBase.New(Manager, Nothing, filterExpression, sort)
	End Sub

	Friend Sub New(manager As FinancialManager, filterExpression As String)
		MyBase.New(manager, Nothing, filterExpression, "")
	End Sub

	''' <summary>
	''' Fills the list from getList instead of a filter, and hands sourceList through to the base
	''' table.
	''' </summary>
	Friend Sub New(manager As FinancialManager, getList As System.Func(Of IEnumerable(Of IntBank)), sort As String, sourceList As IntBanks)
		MyBase.New(manager, getList, sort, sourceList)
	End Sub

	Friend Sub New(manager As FinancialManager, getList As System.Func(Of IEnumerable(Of IntBank)), sourceList As IntBanks)
		MyBase.New(manager, getList, "", sourceList)
	End Sub

	Friend Sub New(manager As FinancialManager, bank As Bank)
		' Guid.ToString gives the hyphenated form. For a bank with key
		' 1b4e28ba-2fa1-11d2-883f-0016d3cca427, the filter becomes ([ClearingNrKey] =
		' '1b4e28ba-2fa1-11d2-883f-0016d3cca427').
		MyBase.New(manager, Nothing, $"([ClearingNrKey] = '{bank.Key.ToString}')", "")
		SetParentObj(Of Bank)(NameOf(Clearing), bank)
	End Sub

	Friend Sub New(manager As FinancialManager, currency As Currency)
		MyBase.New(manager, Nothing, $"([CurrencyKey] = '{currency.Key.ToString}')", "")
		' The literal "Currency" must equal NameOf(Currency) used by the Currency property below,
		' or InsertItemCore would not find the parent.
		SetParentObj(Of Currency)("Currency", currency)
	End Sub

	Friend Sub New(manager As FinancialManager, intBankType As IntBankType)
		MyBase.New(manager, Nothing, $"([BankTypeKey] = '{intBankType.Key.ToString}')", "")
		SetParentObj(Of IntBankType)(NameOf(BankType), intBankType)
	End Sub

	Friend Sub New(manager As FinancialManager, account As Account)
		MyBase.New(manager, Nothing, $"([AccKey] = '{account.Key.ToString}')", "")
		SetParentObj(Of Account)(NameOf(Acc), account)
	End Sub

	Friend ReadOnly Property Clearing As Bank
		Get
			Return GetParentObj(Of Bank)(NameOf(Clearing))
		End Get
	End Property

	Friend ReadOnly Property Currency As Currency
		Get
			Return GetParentObj(Of Currency)(NameOf(Currency))
		End Get
	End Property

	Friend ReadOnly Property BankType As IntBankType
		Get
			Return GetParentObj(Of IntBankType)(NameOf(BankType))
		End Get
	End Property

	Friend ReadOnly Property Acc As Account
		Get
			Return GetParentObj(Of Account)(NameOf(Acc))
		End Get
	End Property

#Region "deprecated because of unsecure cyclic references"
	<Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine &
			  "Please use the ""Manager"" property from now on!")>
	<Browsable(False), [ReadOnly](True)>
	Public ReadOnly Property FinancialManager As FinancialManager
		Get
			Return Manager
		End Get
	End Property
#End Region
	''' <summary>
	''' Scans the loaded items in order and returns the first whose Key matches, or Nothing when
	''' none does.
	''' </summary>
	Public Overloads Function ItemByPk(key As Guid) As IntBank
		Return Me.FirstOrDefault(Function(itm)
									 Return itm.Key = key
								 End Function)
	End Function

	''' <summary>
	''' Child lists stamp each new item with the parent's key before insertion. For example, in a
	''' list built from a Bank, the added IntBank gets ClearingNrKey set to that Bank's Key, so it
	''' passes the list's filter.
	''' </summary>
	Protected Overrides Sub InsertItemCore(index As Integer, item As IntBank)
		If item IsNot Nothing Then
			If Me.Clearing IsNot Nothing Then item.ClearingNrKey = Me.Clearing.Key
			If Me.Currency IsNot Nothing Then item.CurrencyKey = Me.Currency.Key
			If Me.BankType IsNot Nothing Then item.BankTypeKey = Me.BankType.Key
			If Me.Acc IsNot Nothing Then item.AccKey = Me.Acc.Key
		End If
		' An item that is Nothing skips the stamping and goes to the base insert unchanged.
		MyBase.InsertItemCore(index, item)
	End Sub

End Class
