' A window for the mobile monitor view model. On initialization it restores its size and position
' and tags itself with menu number 21 plus the group and item texts. On Loaded it either closes at
' once, when the view model asks to cancel loading, or hands itself to the view model as its owner
' window. On closing it saves its size and position and deletes the temporary folder given by
' MobileMonitorManager.GetRootTemp.
Imports System.ComponentModel
Imports System.IO
Imports System.Windows
Imports Api.SQLiteDB
Imports Api.MobileSync
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Tools
Imports Ixtelix.UserManagement.UI
Imports Ixtelix.ReportServer.UI
Imports UI.Common

<RptButtonsSupport(True, "MobileMonitorWindowTitle", GetType(ResMngr))>
Public Class MobileMonitorWindow

    Inherits UMWindowRights

    '----------------------------------------------------------------------
    Public Sub New()
        InitializeComponent()
    End Sub

    '----------------------------------------------------------------------
    Private ReadOnly Property ViewModel As MobileMonitorViewModel
        Get
            ' Returns Nothing when DataContext is unset or holds another type, so each caller
            ' checks for Nothing before use.
            Return TryCast(DataContext, MobileMonitorViewModel)
        End Get
    End Property

    '----------------------------------------------------------------------
    Private Sub MobileMonitorWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        ' To correctly save the window size/ position when closed 
        WinStateSaver.Current.GetWindowSizeAndPosition(Me)

        MyBase.Tag = String.Format("21|{0}|{1}", MenuStrings.MenuGrpContainerCleaning, MenuStrings.MenuItmMobileMonitor)
    End Sub

    '----------------------------------------------------------------------
    Private Sub MobileMonitorWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        WinStateSaver.Current.SetWindowSizeAndPosition(Me)

        Try
            ' The True argument deletes the folder with all its contents. Any exception, such as a
            ' file still in use, is caught and dropped, so the window always finishes closing.
            If Directory.Exists(MobileMonitorManager.GetRootTemp) Then
                Directory.Delete(MobileMonitorManager.GetRootTemp, True)
            End If
        Catch ex As Exception
        End Try
    End Sub

    '----------------------------------------------------------------------
    Private Sub MobileMonitorWindow_Loaded(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles Me.Loaded
        ' Nel caso non ci spiano congiunzioni dati, chiudo la finestra
        If ViewModel IsNot Nothing Then
            ' Closing from Loaded still raises Closing, so the size save and the temp-folder
            ' cleanup run even for a window that never showed data.
            If ViewModel.cancelLoad Then
                Close()
            Else
                ' The view model only gets a reference to this window when loading goes ahead.
                ViewModel.ownerWin = Me
            End If
        End If
    End Sub

End Class
