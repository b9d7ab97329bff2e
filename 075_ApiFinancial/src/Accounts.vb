' Holds tblAccounts rows as a collection of Account objects, loaded through the Table base class
' with an optional server-side filter expression. Parent-specific constructors build that filter
' from the key of a Currency, Tax, AccType or Account, and the first three of these also store the
' parent under a fixed name. On each insert, InsertItemCore reads those stored parents back and
' copies their keys into the new Account, so a collection opened from a parent keeps new rows
' attached to it.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations

Imports Ixtelix.Data
Imports Gallanix.Dal


''' <summary>
''' Tabelle: tblAccounts. Table for accounts definition including cost center, profit center, etc.
''' </summary>
<DisplayName("Konten")>
<Description("Tabelle: tblAccounts. Table for accounts definition including cost center, profit center, etc.")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblAccounts", DataTableName:="Accounts", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class Accounts
	Inherits Table(Of Account, FinancialManager)
#Region " Constructors "
	Friend Sub New(ByVal manager As FinancialManager)
		MyBase.New(manager)
	End Sub
	Friend Sub New(ByVal manager As FinancialManager, ByVal noLoadData As Boolean)
		MyBase.New(manager, noLoadData)
	End Sub

	Friend Sub New(manager As FinancialManager, filterExpression As String, sort As String)
		MyBase.New(manager, Nothing, filterExpression, sort)
	End Sub
	Friend Sub New(manager As FinancialManager, filterExpression As String)
		MyBase.New(manager, Nothing, filterExpression, "")
	End Sub
	Friend Sub New(manager As FinancialManager, getList As Func(Of IEnumerable(Of Account)), sort As String, ByVal sourceList As Accounts)
		MyBase.New(manager, getList, sort, sourceList)
	End Sub
	Friend Sub New(manager As FinancialManager, getList As Func(Of IEnumerable(Of Account)), ByVal sourceList As Accounts)
		MyBase.New(manager, getList, "", sourceList)
	End Sub

	''' <summary>
	''' Example: for a currency the filter becomes "([CurrencyKey] = '" plus the Key in Guid's
	''' default hyphenated text form plus "')", with "" as the sort; storing the Currency as parent
	''' lets inserted accounts take over its key.
	''' </summary>
	Friend Sub New(manager As FinancialManager, currency As Currency)
		' Filtered by currency
		MyBase.new(manager, nothing, "(" & "[CurrencyKey] = '" & currency.Key.ToString() & "')", "")
		Me.SetParentObj(Of Currency)("Currency", currency)
	 End sub
	Friend Sub New(manager As FinancialManager, tax As Tax)
		' Filtered by tax
		MyBase.new(manager, nothing, "(" & "[TaxKey] = '" & tax.Key.ToString() & "')", "")
		Me.SetParentObj(Of Tax)("Tax", tax)
	 End sub
	''' <summary>
	''' Matches accounts that name the given account as default cost center or as default profit
	''' center; no parent is stored, so InsertItemCore sets no key on items added here.
	''' </summary>
	Friend Sub New(manager As FinancialManager, account As Account)
		' Filtered by account
		MyBase.new(manager, nothing, "(" & "([DefCostCKey] = '" & account.Key.ToString() & "') OR " & "([DefProfCenterKey] = '" & account.Key.ToString() & "'))", "")
	 End sub
	Friend Sub New(manager As FinancialManager, accType As AccType)
		' Filtered by accType
		MyBase.new(manager, nothing, "(" & "[AccTypeKey] = '" & accType.Key.ToString() & "')", "")
		Me.SetParentObj(Of AccType)("AccType", accType)
	 End sub

	''' <summary>
	''' These read back the parents stored by the constructors; InsertItemCore checks each one for
	''' Nothing before using it.
	''' </summary>
	Friend ReadOnly Property Currency() As Currency
		Get
			Return Me.GetParentObj(Of [Currency])("Currency")
		End Get
	 End Property
	Friend ReadOnly Property Tax() As Tax
		Get
			Return Me.GetParentObj(Of [Tax])("Tax")
		End Get
	 End Property
	Friend ReadOnly Property AccType() As AccType
		Get
			Return Me.GetParentObj(Of [AccType])("AccType")
		End Get
	 End Property
#End Region

#Region " Read only Properties "
	<Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & ControlChars.CrLf & "Please use the ""Manager"" property from now on!")>
	<Browsable(False)>
	<[ReadOnly](True)>
	Public ReadOnly Property FinancialManager() As FinancialManager
		Get
			Return Me.Manager
		End Get
	End Property
#End Region

#Region " Suchfunktionen "
	''' <summary>
	''' Same in-memory lookup as AccTypes.ItemByPk; only the items loaded under this collection's
	''' filter are searched, and the first match wins.
	''' </summary>
	Public Function ItemByPk(ByVal key As Guid) As Account
		Return (If(Me.Count <= 0, Nothing, (From itm As Account In Me Where Equals(itm.Key, key)).FirstOrDefault()))
	End Function
#End Region

#Region " Collection Overrides "
	''' <summary>
	''' Runs before the base stores each inserted item; each parent key is copied on its own, so an
	''' item added to an AccType's Accounts takes that AccTypeKey even if it carried a different
	''' one. A Nothing item goes to the base unchanged.
	''' </summary>
	Protected Overrides Sub InsertItemCore(index As Integer, item As Account)
		If item IsNot Nothing Then
			If Me.Currency IsNot Nothing Then item.CurrencyKey = Me.Currency.Key
			If Me.Tax IsNot Nothing Then item.TaxKey = Me.Tax.Key
			If Me.AccType IsNot Nothing Then item.AccTypeKey = Me.AccType.Key
		End If
		MyBase.InsertItemCore(index, item)
	End Sub
#End Region
End Class
