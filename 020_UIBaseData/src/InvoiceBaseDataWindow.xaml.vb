' Supplies the invoice base-data window with its lookup collections from an InvoiceManager in
' DataContext, assigned to cdc on Loaded. Initialized restores size and position through
' WinStateSaver and builds the menu Tag; Closing stores size and position back. Nothing is
' assigned when DataContext holds another type.
Imports System.ComponentModel
Imports System.Windows
Imports Api.Invoice
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Tools
Imports UI.Common

Public Class InvoiceBaseDataWindow
    Inherits Ixtelix.UserManagement.UI.UMWindowRights

#Region "Get manager"
    Private ReadOnly Property Manager As InvoiceManager
        Get
            Return TryCast(DataContext, InvoiceManager)
        End Get
    End Property
#End Region

#Region "Window Closing, Initialized, Loaded"
    Private Sub InvoiceBaseDataWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        WinStateSaver.Current.SetWindowSizeAndPosition(Me)
    End Sub

    Private Sub InvoiceBaseDataWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        WinStateSaver.Current.GetWindowSizeAndPosition(Me)
        ' Tag reads "27|" + group caption + "|" + MenuItmInvoiceBase.
        Tag = String.Format("27|{0}|{1}", MenuStrings.MenuGrpBasisData, MenuStrings.MenuItmInvoiceBase)
    End Sub

    Private Sub InvoiceBaseDataWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If Manager Is Nothing Then Exit Sub

        Dim itemsSourceInfoList As New List(Of ItemsSourceInfo)
        ' Deductions and InvAdditions name the members cboDeductionType and cboAddType of their
        ' details controls. DocInvNumberings, further down, names txtDocInvName.
        itemsSourceInfoList.Add(New ItemsSourceInfo(Manager.Deductions,
                                                    GetType(DeductionDetailControl),
                                                    NameOf(DeductionDetailControl.cboDeductionType)))
        itemsSourceInfoList.Add(New ItemsSourceInfo(Manager.InvAdditions,
                                                    GetType(AdditionsDetailControl),
                                                    NameOf(AdditionsDetailControl.cboAddType)))
        ' DeliverTypes and DocSources are the only entries here that use CheckGridEditable for
        ' their entity type instead of a details control.
        itemsSourceInfoList.Add(New ItemsSourceInfo(Manager.DeliverTypes,
                                                    Manager.Application.CheckGridEditable(GetType(DeliverTypes))))
        itemsSourceInfoList.Add(New ItemsSourceInfo(Manager.DocSources,
                                                    Manager.Application.CheckGridEditable(GetType(DocSources))))
        itemsSourceInfoList.Add(New ItemsSourceInfo(Manager.DocInvNumberings,
                                                    GetType(DocInvNbrDetailsControl),
                                                    NameOf(DocInvNbrDetailsControl.txtDocInvName)))
        ' Five entries are assigned: three with a details control and two with an editability
        ' flag.
        cdc.ItemsCollection = itemsSourceInfoList
    End Sub
#End Region

End Class
