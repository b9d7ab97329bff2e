Imports Ixtelix.Windows.Tools

Public Class RptGroupsLanguagesWindow

#Region " Constructors "

Public Sub New()

' This call is required by the designer.
InitializeComponent()

' Add any initialization after the InitializeComponent() call.

End Sub

#End Region ' Constructors

#Region " Methods "

''' <summary>
''' Applies the shared icon if one is set and restores the stored bounds.
''' </summary>
Private Sub Window_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
If WindowHelper.SpecialWindowIcon IsNot Nothing Then
Me.Icon = WindowHelper.SpecialWindowIcon
End If
WinStateSaver.Current.GetWindowSizeAndPosition(Me)
End Sub

''' <summary>
''' Stores the bounds on close for Window_Initialized to restore.
''' </summary>
Private Sub Window_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
WinStateSaver.Current.SetWindowSizeAndPosition(Me)
End Sub

''' <summary>
''' Saves the group names of the ReportServerManager in DataContext and shows them in the tree.
''' </summary>
Private Sub cmdSave_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles cmdSave.Click
Dim manager = TryCast(DataContext, Ixtelix.ReportServer.Api.ReportServerManager)
If manager IsNot Nothing AndAlso manager.ReportTrees.Save(False) Then manager.ResetNodes()
End Sub

#End Region ' Methods

End Class
