' Gives the finance base-data window its lookup collections, taken from a FinancialManager in
' DataContext and assigned to cdc on Loaded. Window size and position are restored on Initialized
' and saved on Closing through WinStateSaver. Initialized also builds the menu Tag. Most entries
' name a details control and one of its members; only two rely on CheckGridEditable.
Imports System.ComponentModel
Imports System.Windows
Imports Api.Financial
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Tools
Imports UI.Common

Public Class FinanceBaseDataWindow
    Inherits Ixtelix.UserManagement.UI.UMWindowRights

#Region "Get manager"
    Private ReadOnly Property Manager As FinancialManager
        Get
            Return TryCast(DataContext, FinancialManager)
        End Get
    End Property
#End Region

#Region "Window Closing, Initialized and Loaded"
    Private Sub FinanceBaseDataWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        WinStateSaver.Current.SetWindowSizeAndPosition(Me)
    End Sub

    Private Sub FinanceBaseDataWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        WinStateSaver.Current.GetWindowSizeAndPosition(Me)
        ' Tag reads "28|" + group caption + "|" + MenuItmFinances.
        Tag = String.Format("28|{0}|{1}", MenuStrings.MenuGrpBasisData, MenuStrings.MenuItmFinances)
    End Sub

    Private Sub FinanceBaseDataWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If Manager Is Nothing Then Exit Sub

        Dim itemsSourceInfoList As New List(Of ItemsSourceInfo)

        ' Six of the eight entries (Accounts, Taxes, Banks, IntBanks, IntBankTypes, PaymentTerms)
        ' pass a details-control type plus a member name. For Accounts, NameOf yields "txbAccNbr".
        itemsSourceInfoList.Add(New ItemsSourceInfo(Manager.Accounts,
                                                    GetType(AccountDetailsControl),
                                                    NameOf(AccountDetailsControl.txbAccNbr)))
        ' AccTypes and Currencies are the two entries that pass the CheckGridEditable result for
        ' their entity type instead of a details control.
        itemsSourceInfoList.Add(New ItemsSourceInfo(Manager.AccTypes,
                                                    Manager.Application.CheckGridEditable(GetType(AccTypes))))
        itemsSourceInfoList.Add(New ItemsSourceInfo(Manager.Taxes,
                                                    GetType(TaxDetailsControl),
                                                    NameOf(TaxDetailsControl.txbTaxCode)))
        ' For banks the named member is txbClearingNr, while IntBanks uses txbShortName and
        ' IntBankTypes and PaymentTerms both use txbName.
        itemsSourceInfoList.Add(New ItemsSourceInfo(Manager.Banks,
                                                    GetType(BankDetailsControl),
                                                    NameOf(BankDetailsControl.txbClearingNr)))
        itemsSourceInfoList.Add(New ItemsSourceInfo(Manager.IntBanks,
                                                    GetType(IntBanksDetailsControl),
                                                    NameOf(IntBanksDetailsControl.txbShortName)))
        itemsSourceInfoList.Add(New ItemsSourceInfo(Manager.IntBankTypes,
                                                    GetType(IntBankTypeDetailsControl),
                                                    NameOf(IntBankTypeDetailsControl.txbName)))
        itemsSourceInfoList.Add(New ItemsSourceInfo(Manager.Currencies,
                                                    Manager.Application.CheckGridEditable(GetType(Currencies))))
        itemsSourceInfoList.Add(New ItemsSourceInfo(Manager.PaymentTerms,
                                                    GetType(PaymentTermDetailsControl),
                                                    NameOf(PaymentTermDetailsControl.txbName)))

        ' A new list is built each time Loaded fires and replaces whatever cdc.ItemsCollection
        ' held before.
        cdc.ItemsCollection = itemsSourceInfoList
    End Sub
#End Region

End Class
