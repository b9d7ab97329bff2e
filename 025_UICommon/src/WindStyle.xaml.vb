' Code-behind for a custom window style that supplies the title-bar behaviour of the styled
' window. Each handler takes the template element that raised the event and passes a
' SystemCommands action to ForWindowFromTemplate for its window. WindowLoaded must run first so
' that WindowStateChanged is attached and resizes the frame padding on maximize and restore.
Imports System.Windows
Imports Ixtelix.Windows.Tools

Public Class WindStyle

    Public Sub IconMouseLeftButtonDown(sender As Object, e As Input.MouseButtonEventArgs)
        ' Any click count above one, such as a double-click, closes the window.
        If e.ClickCount > 1 Then _
            CType(sender, Controls.Image).ForWindowFromTemplate(Sub(w) SystemCommands.CloseWindow(w))
    End Sub

    Public Sub IconMouseUp(sender As Object, e As Input.MouseButtonEventArgs)
        Dim iconElement = CType(sender, FrameworkElement)
        ' Screen point at the horizontal centre of the icon's bottom edge, taken before the
        ' callback so the system menu opens just below the icon.
        Dim lPtInScr = iconElement.PointToScreen(New Point(iconElement.ActualWidth / 2, iconElement.ActualHeight))
        CType(sender, Controls.Image).ForWindowFromTemplate(
            Sub(w)
                SystemCommands.ShowSystemMenu(w, lPtInScr)
            End Sub)
    End Sub

    Public Sub WindowLoaded(sender As Object, e As RoutedEventArgs)
        AddHandler CType(sender, Window).StateChanged, AddressOf WindowStateChanged
    End Sub

    Public Sub WindowStateChanged(sender As Object, e As EventArgs)
        Dim wnd = CType(sender, Window)
        Dim hwnd = wnd.GetWindowHandle()
        ' The template must contain a Border named PART_Container, or the cast fails.
        Dim partContainer = CType(wnd.Template.FindName("PART_Container", wnd), Controls.Border)
        If wnd.WindowState = WindowState.Maximized Then
            ' Padding adds the taskbar's room to the 7/5 frame, e.g. screen height 1080 with
            ' work-area bottom 1040 gives bottom padding 45; a maximized window on a non-primary
            ' screen keeps its old padding.
            If System.Windows.Forms.Screen.FromHandle(hwnd).Primary Then
                partContainer.Padding = New Thickness(
                    SystemParameters.WorkArea.Left + 7,
                    SystemParameters.WorkArea.Top + 7,
                    SystemParameters.PrimaryScreenWidth - SystemParameters.WorkArea.Right + 7,
                    SystemParameters.PrimaryScreenHeight - SystemParameters.WorkArea.Bottom + 5
                )
                Return
            End If
        Else
            partContainer.Padding = New Thickness(7, 7, 7, 5)
        End If
    End Sub

    Public Sub CloseButtonClick(sender As Object, e As RoutedEventArgs)

        CType(sender, Controls.Button).ForWindowFromTemplate(Sub(w) SystemCommands.CloseWindow(w))

    End Sub

    Public Sub MinButtonClick(sender As Object, e As RoutedEventArgs)

        CType(sender, Controls.Button).ForWindowFromTemplate(Sub(w) SystemCommands.MinimizeWindow(w))

    End Sub

    Public Sub MaxButtonClick(sender As Object, e As RoutedEventArgs)

        CType(sender, Controls.Button).ForWindowFromTemplate(
            Sub(w)
                ' Toggles between maximized and restored.
                If w.WindowState = WindowState.Maximized Then
                    SystemCommands.RestoreWindow(w)
                Else
                    SystemCommands.MaximizeWindow(w)
                End If
            End Sub)

    End Sub

End Class
