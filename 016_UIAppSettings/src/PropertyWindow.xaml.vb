Imports System.ComponentModel
Imports Api.AppSettings
Imports Ixtelix.Windows.Tools
Imports Ixtelix.UserManagement.UI
Imports UI.Common

Public Class PropertyWindow
  Inherits UMWindowRights

  ''' <summary>
  ''' Restores saved size and position as soon as the window is initialized.
  ''' </summary>
  Private Sub PropertyWindow_Initialized(sender As Object, e As EventArgs) Handles MyBase.Initialized
    'Window-Position und -Größe wiederherstellen
    WinStateSaver.Current.GetWindowSizeAndPosition(Me)

    Tag = String.Format("35|{0}|{1}", MenuStrings.MenuGrpBasisData, MenuStrings.MenuItmSettings)
  End Sub

  Private Sub PropertyWindow_Closing(sender As Object, e As CancelEventArgs) Handles MyBase.Closing
    'Window-Position und -Größe speichern
    WinStateSaver.Current.SetWindowSizeAndPosition(Me)

    ' AdminMode is switched off on closing, but only when the DataContext is an
    ' AppSettingsManager.
    Dim settingsManager = TryCast(DataContext, AppSettingsManager)

    If settingsManager IsNot Nothing Then
      'AdminMode ausschalten
      settingsManager.AdminMode = False
    End If
  End Sub

  ''' <summary>
  ''' The window is opened with the AppSettingsManager; its parameters are shown through a view
  ''' model over that manager.
  ''' </summary>
  Private Sub PropertyWindow_DataContextChanged(sender As Object, e As System.Windows.DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged
    Dim settingsManager = TryCast(DataContext, AppSettingsManager)
    If settingsManager IsNot Nothing Then cntrSystemParameters.DataContext = New SystemParametersViewModel(settingsManager)
  End Sub
End Class
