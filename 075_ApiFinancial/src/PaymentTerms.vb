' Holds tblPaymentTerms rows as PaymentTerm entities for a FinancialManager, with lookups by Key
' and by Name. When the collection is built for an Account, it filters to rows whose ProfitAccKey
' equals that account's key and stores the account as parent ProfitAcc. After that, it stamps the
' key on each non-Nothing item it inserts, so new terms fall inside the same filter.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations

Imports Ixtelix.Data
Imports Gallanix.Dal

''' <summary>
''' Tabelle: tblPaymentTerms. Paymentterms (Zahlungskonditionen)
''' </summary>
<DisplayName("Zahlungskonditionen")>
<Description("Tabelle: tblPaymentTerms. Paymentterms (Zahlungskonditionen)")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblPaymentTerms", DataTableName:="PaymentTerms", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class PaymentTerms
	Inherits Table(Of PaymentTerm, FinancialManager)

#Region "Constructor"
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
    
  Friend Sub New(manager As FinancialManager, getList As System.Func(Of System.Collections.Generic.IEnumerable(Of PaymentTerm)), sort As String, sourceList As PaymentTerms)
    MyBase.New(manager, getList, sort, sourceList)
	End Sub	
  
  Friend Sub New(manager As FinancialManager, getList As System.Func(Of System.Collections.Generic.IEnumerable(Of PaymentTerm)), sourceList As PaymentTerms)
    MyBase.New(manager, getList, "", sourceList)
	End Sub
  
#End Region

#Region "Custom Code (it will not be changed by SmartCodeGenerator)"
	Friend Sub New(manager As FinancialManager, account As Account)
		' For an account whose Key is 1b4e28ba-2fa1-11d2-883f-0016d3cca427, the filter becomes
		' "([ProfitAccKey] = '1b4e28ba-2fa1-11d2-883f-0016d3cca427')". A Nothing account throws
		' NullReferenceException while this argument is built, before the base constructor runs.
		MyBase.New(manager, Nothing, "([ProfitAccKey] = '" + account.Key.ToString + "')", "")
		' The parent is stored after base construction, and InsertItemCore reads it through
		' ProfitAcc.
		Me.SetParentObj(Of Account)("ProfitAcc", account)
	End Sub

	Friend ReadOnly Property ProfitAcc As Account
		Get
			Return GetParentObj(Of Account)("ProfitAcc")
		End Get
	End Property

	Protected Overrides Sub InsertItemCore(index As Integer, item As PaymentTerm)
		' With a Nothing item or no parent account, the item passes to the base unchanged.
		If (item IsNot Nothing) AndAlso (ProfitAcc IsNot Nothing) Then
			' Overwrites any existing ProfitAccKey, so an item inserted here takes this account's
			' key even if it carried another one. The key is set before the base insert runs.
			item.ProfitAccKey = ProfitAcc.Key
		End If
		MyBase.InsertItemCore(index, item)
	End Sub

#End Region

#Region "Helper-Properties (they will not be changed by SmartCodeGenerator)"
	<Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" + vbNewLine +
					"Please use the ""Manager"" property from now on!", False)>
	<Browsable(False), [ReadOnly](True)>
	Public ReadOnly Property FinancialManager() As FinancialManager
		Get
			Return Manager
		End Get
	End Property

#End Region

#Region "New(Of ...)"

#End Region

#Region "ItemByPk (primary key)"
	Public Function ItemByPk(key As Guid) As PaymentTerm
		Return Me.FirstOrDefault(Function(itm) Object.Equals(itm.Key, key))
	End Function

#End Region

#Region "ItemBy ... (unique keys)"
	Public Function ItemByUk(name As String) As PaymentTerm
		' Object.Equals compares the strings ordinally and case-sensitively, so "Netto" does not
		' match "netto". With duplicate names, the first row wins. A Nothing name matches the
		' first row whose Name is Nothing.
		Return Me.FirstOrDefault(Function(itm) Object.Equals(itm.Name, name))
	End Function

#End Region

End Class
