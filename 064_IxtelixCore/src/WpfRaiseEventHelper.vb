Imports System.Reflection
Imports System.Windows.Threading

''' <summary>
''' Führt eine Aktion auf dem Dispatcher der WPF-Anwendung aus, z.B. um aus einem Hintergrund-Thread
''' Daten zu ändern, an die die Oberfläche gebunden ist.
''' </summary>
''' <remarks>Ohne laufende WPF-Anwendung (Dienst, Konsole, Test) wird die Aktion direkt ausgeführt.</remarks>
Public Module WpfRaiseEventHelper

    ''' <summary>
    ''' System.Windows.Application is looked up by name, so this library needs no reference to
    ''' PresentationFramework.
    ''' </summary>
    Private ReadOnly _currentAppProperty As PropertyInfo =
        Type.GetType("System.Windows.Application, PresentationFramework, Version=4.0.0.0, Culture=neutral, PublicKeyToken=31bf3856ad364e35", False)?.GetProperty("Current")

    ''' <summary>
    ''' Runs the action synchronously: directly on the UI thread or without an application, else
    ''' through Dispatcher.Invoke.
    ''' </summary>
    Public Sub SafeRaiseEventOnDispatcher(action As Action)
        If action Is Nothing Then Throw New ArgumentNullException("action")
        Dim disp As Dispatcher = Nothing
        Dim app As DispatcherObject = If(_currentAppProperty Is Nothing, Nothing, TryCast(_currentAppProperty.GetValue(Nothing, Nothing), DispatcherObject))
        If app IsNot Nothing Then disp = app.Dispatcher
        If disp Is Nothing OrElse disp.CheckAccess() Then
            action()
        Else
            InvokeOn(disp, action)
        End If
    End Sub

    ''' <summary>
    ''' Kept apart so that a runtime without Dispatcher.Invoke(Action) (Mono) can still compile
    ''' SafeRaiseEventOnDispatcher.
    ''' </summary>
    Private Sub InvokeOn(disp As Dispatcher, action As Action)
        disp.Invoke(action)
    End Sub

End Module
