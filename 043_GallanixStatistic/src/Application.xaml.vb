' Starts the statistic program. It reads the data provider and connection string from the
' registry, asks the user for them when the string is blank and stores the answer, then opens the
' shared connection and shows the main window bound to a new view model.
Imports Api
Imports Api.Statistic
Imports Ixtelix.Data
Imports Ixtelix.Data.Core
Imports Ixtelix.Windows.Tools
Public Class Application
    Inherits System.Windows.Application

    Private _AppMain As Api.Application = MainApp.Instance.Application

    Private ReadOnly Property AppMain As Api.Application
        Get
            Return _AppMain
        End Get
    End Property

    Private Sub Application_Startup(ByVal sender As Object, ByVal e As System.Windows.StartupEventArgs)

        Dim pName As ProviderName = ConnStrExtensions.GetProviderFromRegistry()
        Dim connStr As String = ConnStrExtensions.GetConnStrFromRegistry()

        If String.IsNullOrWhiteSpace(connStr) Then

            ' If the user cancels the prompt, the program exits with code 1 before any connection
            ' or window is created.
            If UIHelper.TryGetDataConnectionStringFromUser(pName, connStr) Then

                ConnStrExtensions.SetProviderToRegistry(pName)
                ConnStrExtensions.SetConnStrToRegistry(connStr)

            Else
                'no connStr provided at all ->shutdown App
                Shutdown(1)
                Return

            End If

        End If


        MainApp.Instance.SetConnection(pName, connStr)

#Region "INITMAIN"

        Me.MainWindow = New MainWindow()
        Me.MainWindow.DataContext = New RecStatisticViewModel(AppMain.StatisticManager)

#End Region

        Me.MainWindow.Show()

    End Sub

End Class
