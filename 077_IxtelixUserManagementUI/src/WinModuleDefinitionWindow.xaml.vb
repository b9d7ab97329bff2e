' On initialization the window asks the shared WinStateSaver.Current to get its size and position,
' and on closing it asks the same object to set them.
Imports Ixtelix.Windows.Tools

Public Class WinModuleDefinitionWindow
    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub


    ''' <summary>
    ''' Initialized is raised before the window is first shown, so the size and position are applied
    ''' before it appears.
    ''' </summary>
    Private Sub WinModulDefinitionWindow_Initialized(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Initialized
        Dim oStateSaver As WinStateSaver = WinStateSaver.Current

        oStateSaver.GetWindowSizeAndPosition(Me)
    End Sub

    Private Sub WinModulDefinitionWindow_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim oStateSaver As WinStateSaver = WinStateSaver.Current

        oStateSaver.SetWindowSizeAndPosition(Me)
    End Sub
End Class
