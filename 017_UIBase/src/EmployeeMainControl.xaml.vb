' Publishes the selected employee's key to the report server as the current-employee variable, and
' vetoes saving the bound Employees collection when the embedded contact control's SearchItem
' check returns False. The BeforeSaving subscription follows the data context.
Imports System.Windows
Imports Api.Base
Imports Ixtelix.Data
Imports Ixtelix.ReportServer.Api


Public Class EmployeeMainControl
    Private Sub EmployeeMainControl_CurrentChanged(sender As Object, e As RoutedEventArgs) Handles MyBase.CurrentChanged
        Dim tmp As Employee = Current
        If Not tmp Is Nothing Then
            tmp.Manager.Application.ReportServer.Variables.Update(RptVariables.ActEmployee, tmp.Key)
        End If
    End Sub

    Private Sub EmployeeMainControl_DataContextChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged
        ' Detaching from the old collection before attaching to the new one keeps exactly one
        ' handler on the bound collection.
        If Not Equals(e.OldValue, e.NewValue) Then
            Dim oldTmp As Employees = e.OldValue
            If Not oldTmp Is Nothing Then
                RemoveHandler oldTmp.BeforeSaving, AddressOf tmp_BeforeSaving
            End If
            Dim tmp As Employees = e.NewValue
            If Not tmp Is Nothing Then
                AddHandler tmp.BeforeSaving, AddressOf tmp_BeforeSaving
            End If
        End If
    End Sub

    Private Sub tmp_BeforeSaving(sender As Object, e As SavingCancelEventArgs)
        If Not ctrlEmployeeControl.iscContact.SearchItem Then
            e.Cancel = True
        End If
    End Sub
End Class
