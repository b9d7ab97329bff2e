Imports System.Windows

''' <summary>
''' Öffnet Fenster anderer Teile über ihren Namen (Gallanix.WinService).
''' </summary>
Public Interface IWinService
    Function OpenWindow(ByVal winName As String, Optional ByVal DataContext As Object = Nothing, Optional SelectedTabIndex As Integer = 0) As Window
End Interface
