' Window code for the contact base data lists, using an AddressManager DataContext just as the
' address window does. Size and position are restored on Initialized and saved on Closing. On
' Loaded it gives cdc four list descriptions.
Imports System.ComponentModel
Imports System.Windows

Imports Api.Address

Imports Ixtelix.UserManagement.UI
Imports Ixtelix.Windows.Tools
Imports UI.Common

Partial Public Class ContactBaseDataWindow
    Inherits UMWindowRights

    Private ReadOnly Property Manager As AddressManager
        Get
            ' This is Nothing when the DataContext is not an AddressManager, and Loaded then exits
            ' without touching cdc.
            Return TryCast(DataContext, AddressManager)
        End Get
    End Property

    '-------------------------------------------------------
    Private Sub ContactBaseDataWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        WinStateSaver.Current.SetWindowSizeAndPosition(Me)
    End Sub
    '-------------------------------------------------------
    Private Sub ContactBaseDataWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        WinStateSaver.Current.GetWindowSizeAndPosition(Me)
        ' The Tag follows the same pipe-separated pattern of a number, the group caption and the
        ' item caption.
        Me.Tag = $"24|{MenuStrings.MenuGrpBasisData}|{MenuStrings.MenuItmContact}"
    End Sub
    '-------------------------------------------------------
    Private Sub ContactBaseDataWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If Manager Is Nothing Then
            Exit Sub
        End If
        ' MailCodes, ContactFunctions and ContactSources take an editable flag from
        ' CheckGridEditable. SalutCodes uses SalutCodeDetailsControl with its txbSCode field.
        Dim itmSrc As New List(Of ItemsSourceInfo) From {
                New ItemsSourceInfo(Manager.MailCodes, Manager.Application.CheckGridEditable(GetType(MailCodes))),
                New ItemsSourceInfo(Manager.ContactFunctions, Manager.Application.CheckGridEditable(GetType(ContactFunctions))),
                New ItemsSourceInfo(Manager.ContactSources, Manager.Application.CheckGridEditable(GetType(ContactSources))),
                New ItemsSourceInfo(Manager.SalutCodes, GetType(SalutCodeDetailsControl), NameOf(SalutCodeDetailsControl.txbSCode))
        }
        cdc.ItemsCollection = itmSrc

    End Sub

End Class
