' Links the cleaning-statistics view to a ContainersCleaningManager taken from the DataContext.
' Checking the edit box opens a password dialog, and its result sets the manager's edit
' permission. If permission is granted, keyboard focus moves to the object-type field. A new entry
' gets the current time as its initial date. The Checked handler is attached only between Loaded
' and Unloaded.
Imports System.Windows
Imports Ixtelix.Windows.Tools
Imports Ixtelix.Windows.Controls.Core
Imports UI.Common
Imports Api
Imports Api.ContainersCleaning

Public Class CleanedStatisticControl
    ''' <summary>
    ''' Nothing when the DataContext is missing or of another type, so each handler checks it first.
    ''' </summary>
    Private ReadOnly Property Manager As ContainersCleaningManager
        Get
            Return TryCast(DataContext, ContainersCleaningManager)
        End Get
    End Property

    Private Sub CleanedStatisticControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        AddHandler chkEdit.Checked, AddressOf chkEdit_Checked
    End Sub

    Private Sub chkEdit_Checked(sender As Object, e As RoutedEventArgs)
        If Manager IsNot Nothing Then
            Dim pw = New PasswordWindow With {.Title = UIHelper.GetWindowTitle(Me), .Password = "behälter"}

            ' A False result also revokes permission granted earlier.
            Manager.CanEditCleanedStatistic = pw.ShowDialog().Value

            If Manager.CanEditCleanedStatistic Then
                ctrlTypeDetails.iscObjectType.Focus()
                Input.Keyboard.Focus(ctrlTypeDetails.iscObjectType)
            End If
        End If
    End Sub

    Private Sub cntlEditButtons_NewButtonClick(sender As Object, e As CancelRoutedEventArgs) Handles cntlEditButtons.NewButtonClick
        If Manager IsNot Nothing Then
            ' Only the first item flagged IsNew is stamped, and with none, focus still moves.
            Dim tmp = Manager.CleanedStatistics.Where(Function(itm) itm.IsNew).FirstOrDefault()

            If tmp IsNot Nothing Then
                tmp.InitialDate = DateTime.Now
            End If

            ctrlTypeDetails.iscObjectType.Focus()
            Input.Keyboard.Focus(ctrlTypeDetails.iscObjectType)
        End If
    End Sub

    Private Sub CleanedStatisticControl_Unloaded(sender As Object, e As RoutedEventArgs) Handles Me.Unloaded
        ' Pairs with Loaded, so reloading doesn't attach the handler twice.
        RemoveHandler chkEdit.Checked, AddressOf chkEdit_Checked
    End Sub
End Class
