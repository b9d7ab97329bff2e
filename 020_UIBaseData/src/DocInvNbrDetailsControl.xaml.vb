' Backs an editor for a DocInvNumbering record bound through DataContext, and guards its
' start-number box with a confirmation prompt. StartNbrChange records whether edits to the start
' number may pass without asking. DataContextChanged sets it for new records, a confirmed prompt
' sets it, and AfterSaving clears it, so a saved record asks again. A character counter for the
' comment box is refreshed on each text change.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports Api.Invoice
Imports Ixtelix.Data
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Controls.Core
Imports Ixtelix.Windows.Tools
Imports UI.Common
Imports UI.Common.Windows
Imports UI.Common.Windows.Dialogs

Public Class DocInvNbrDetailsControl

    ''' <summary>
    ''' True lets keystrokes in the start-number box through without a prompt; false makes the next
    ''' non-navigation key trigger the confirmation.
    ''' </summary>
    Dim StartNbrChange As Boolean = False

    Private WithEvents _docInvNumbering As DocInvNumbering

    Public ReadOnly Property DocInvNumbering() As DocInvNumbering
        Get
            ' Re-syncing the WithEvents field here is what attaches the AfterSaving handler to the
            ' current record; a DataContext that is not a DocInvNumbering yields Nothing.
            If _docInvNumbering IsNot DataContext Then _docInvNumbering = TryCast(DataContext, DocInvNumbering)
            Return _docInvNumbering
        End Get
    End Property

    Private Sub TextBox_TextChanged(sender As Object, e As TextChangedEventArgs)

        LbMaxLengthNote.Content = String.Format("({0}/{1})", txtDocInvComment.Text.Length, txtDocInvComment.MaxLength)

    End Sub


    Private Sub DocInvNbrDetailsControl_DataContextChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged

        If DocInvNumbering IsNot Nothing AndAlso DocInvNumbering.IsNew = True Then

            StartNbrChange = True

        Else

            StartNbrChange = False

        End If

    End Sub


    Private Shared Function IsNavigationKey(key As System.Windows.Input.Key) As Boolean
        Select Case key
            Case System.Windows.Input.Key.Tab, System.Windows.Input.Key.Left, System.Windows.Input.Key.Right,
                 System.Windows.Input.Key.Up, System.Windows.Input.Key.Down,
                 System.Windows.Input.Key.Home, System.Windows.Input.Key.End
                Return True
        End Select
        Return False
    End Function


    Private Sub txtDocInvStartNbr_PreviewKeyDown(sender As Object, e As System.Windows.Input.KeyEventArgs) Handles txtDocInvStartNbr.PreviewKeyDown

        If DocInvNumbering IsNot Nothing Then

            ' Navigation keys are exempt so the user can tab or move the caret without being
            ' prompted.
            If StartNbrChange = False AndAlso Not IsNavigationKey(e.Key) Then

                Dim result As MessageBoxResult = MessageBox.Show("Achtung die Aktuelle Nbr wird auf den neuen Anfangswert zurückgesetzt!", "Error Title", MessageBoxButton.OKCancel, MessageBoxImage.Exclamation)

                If result = MessageBoxResult.Cancel Then

                    ' Marking the key handled drops it before it reaches the text box, so
                    ' cancelling leaves the value unchanged and the next key prompts again.
                    e.Handled = True
                    StartNbrChange = False
                Else

                    StartNbrChange = True

                End If
            End If

        End If

    End Sub

    Private Sub _docInvNumbering_AfterSaving(sender As Object, e As Ixtelix.Data.SavingEventArgs) Handles _docInvNumbering.AfterSaving

        StartNbrChange = False

    End Sub
End Class
