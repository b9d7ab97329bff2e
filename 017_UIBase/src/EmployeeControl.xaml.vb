' Moves keyboard focus to the contact control whenever the data context changes.
Imports System.Windows

Public Class EmployeeControl

    Private Sub EmployeeControl_DataContextChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged
        iscContact.Focus()
    End Sub
End Class
