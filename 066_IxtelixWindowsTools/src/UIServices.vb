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

    Public Shared ReadOnly AccessKeyProperty As DependencyProperty = DependencyProperty.RegisterAttached("AccessKey", GetType(String), GetType(UIServices))
    Public Shared ReadOnly StrokeProperty As DependencyProperty = DependencyProperty.RegisterAttached(
        "Stroke", GetType(Media.Brush), GetType(UIServices), New PropertyMetadata(Nothing, AddressOf OnStrokeChanged))

    ''' <summary>
    ''' Zugriffsnummer eines Feldes in seiner Maske (die Reihenfolge, in der es angesprochen wird).
    ''' </summary>
    Public Shared Function GetAccessKey(element As DependencyObject) As String
        Return CStr(element.GetValue(AccessKeyProperty))
    End Function

    Public Shared Sub SetAccessKey(element As DependencyObject, value As String)
        element.SetValue(AccessKeyProperty, value)
    End Sub

    ''' <summary>
    ''' Rahmenfarbe eines Elements (z. B. einer GroupBox).
    ''' </summary>
    Public Shared Function GetStroke(element As DependencyObject) As Media.Brush
        Return CType(element.GetValue(StrokeProperty), Media.Brush)
    End Function

    Public Shared Sub SetStroke(element As DependencyObject, value As Media.Brush)
        element.SetValue(StrokeProperty, value)
    End Sub

    Private Shared Sub OnStrokeChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim ctrl As Controls.Control = TryCast(d, Controls.Control)
        If ctrl IsNot Nothing Then ctrl.BorderBrush = CType(e.NewValue, Media.Brush)
    End Sub

End Class
