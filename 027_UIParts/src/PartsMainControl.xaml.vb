' Reacts to the parts main control's events: a new current record focuses the part number box and
' passes the part's key to the report server variables, tab changes toggle view-only mode, and a
' data refresh notifies the view model.
Imports System.Security
Imports System.Windows
Imports System.Windows.Controls
Imports Api.Parts
Imports Ixtelix.Data
Imports Ixtelix.ReportServer.Api
Imports Ixtelix.Windows.Controls.Core
Partial Public Class PartsMainControl
    Inherits Ixtelix.Windows.Controls.MainControl

#Region "Constructor"

    Public Sub New()
        InitializeComponent()
    End Sub

#End Region

#Region "Event handlers"

    Private Sub PartsMainControl_CurrentChanged(sender As Object, e As RoutedEventArgs) _
        Handles Me.CurrentChanged

        Me.PartDetC.txtPartnummer.Focus()

        ' A Nothing current record skips the update, but a non-Part value makes CType throw.
        Dim cpart As Part = CType(Me.Current, Part)

        If Not cpart Is Nothing Then
            cpart.Manager.Application.ReportServer.Variables.Update(RptVariables.ActPartnumber, cpart.Key)
        End If
    End Sub
    Private Sub tcParts_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) _
      Handles tcParts.SelectionChanged

        ' Only tab indexes 3 and 6 set view-only mode; any other index, including -1, clears it.
        If Me.tcParts.SelectedIndex = 3 OrElse Me.tcParts.SelectedIndex = 6 Then
            Me.IsViewOnly = True
        Else
            Me.IsViewOnly = False
        End If
    End Sub
    Private Sub PartsMainControl_AfterRefreshData(sender As Object, e As RoutedEventArgs) _
     Handles Me.AfterRefreshData

        ' TryCast gives Nothing for any other DataContext type, which skips the notification.
        Dim partsViewModel As PartsViewModel = TryCast(Me.DataContext, PartsViewModel)

        If Not partsViewModel Is Nothing Then
            partsViewModel.CurrentObjectItemChanged()
        End If

    End Sub
#End Region

End Class
