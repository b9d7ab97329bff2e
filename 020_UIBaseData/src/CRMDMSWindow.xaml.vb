' Lets the user maintain CRM/DMS lookup lists through the cdc control, with a CrmDmsManager taken
' from the window's DataContext. On Initialized the saved size and position are read back from
' WinStateSaver and the menu Tag is built. On Closing the current size and position are stored
' again, so each new opening restores them. Loaded is the only place the list is built, and it
' does nothing when the DataContext is not a CrmDmsManager.
Imports System.ComponentModel
Imports System.Windows
Imports Api.CrmDms
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Tools
Imports UI.Common

Public Class CrmDmsWindow
    Inherits Ixtelix.UserManagement.UI.UMWindowRights

#Region "Get Manager"
    Private ReadOnly Property Manager As CrmDmsManager
        Get
            ' TryCast yields Nothing when DataContext is unset or holds another type, so callers
            ' must check the result before reading any collection.
            Return TryCast(DataContext, CrmDmsManager)
        End Get
    End Property
#End Region


#Region "Window Closing, Initialized and Loaded"
    Private Sub CrmDmsWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        WinStateSaver.Current.SetWindowSizeAndPosition(Me)
    End Sub

    Private Sub CrmDmsWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        WinStateSaver.Current.GetWindowSizeAndPosition(Me)
        ' Tag becomes a pipe-separated string: a fixed number, then the group caption, then the
        ' item caption, e.g. "32|" + MenuGrpBasisData + "|" + MenuItmCrm.
        Tag = String.Format("32|{0}|{1}", MenuStrings.MenuGrpBasisData, MenuStrings.MenuItmCrm)
    End Sub

    Private Sub CrmDmsWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If Manager Is Nothing Then Exit Sub

        Dim itemsSourceInfoList As New List(Of ItemsSourceInfo)
        ' All three entries pair a collection with the Boolean that CheckGridEditable returns for
        ' that entity type; no details control is given.
        itemsSourceInfoList.Add(New ItemsSourceInfo(Manager.NoteActions,
                                                    Manager.Application.CheckGridEditable(GetType(NoteActions))))
        itemsSourceInfoList.Add(New ItemsSourceInfo(Manager.NotePrios,
                                                    Manager.Application.CheckGridEditable(GetType(NotePrios))))
        itemsSourceInfoList.Add(New ItemsSourceInfo(Manager.NoteTypes,
                                                    Manager.Application.CheckGridEditable(GetType(NoteTypes))))
        cdc.ItemsCollection = itemsSourceInfoList
    End Sub
#End Region


End Class
