Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Threading

''' <summary>
''' Zeigt den Wartecursor, solange die Oberfläche beschäftigt ist.
''' </summary>
Public NotInheritable Class UIServices

    Private Shared _isBusy As Boolean

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Setzt den Wartecursor; er verschwindet von selbst, sobald der Dispatcher wieder untätig ist.
    ''' </summary>
    Public Shared Sub SetBusyState()
        SetBusyState(True)
    End Sub

    Private Shared Sub SetBusyState(busy As Boolean)
        If busy = _isBusy Then Return
        _isBusy = busy
        Mouse.OverrideCursor = If(busy, Cursors.Wait, Nothing)
        If busy Then
            Dim timer As New DispatcherTimer(TimeSpan.Zero, DispatcherPriority.ApplicationIdle, AddressOf DispatcherTimer_Tick, Dispatcher.CurrentDispatcher)
            timer.Start()
        End If
    End Sub

    Private Shared Sub DispatcherTimer_Tick(sender As Object, e As EventArgs)
        Dim timer = TryCast(sender, DispatcherTimer)
        If timer IsNot Nothing Then
            SetBusyState(False)
            timer.Stop()
        End If
    End Sub

End Class
