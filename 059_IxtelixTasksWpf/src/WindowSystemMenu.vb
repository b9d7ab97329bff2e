Imports System.Runtime.InteropServices
Imports System.Windows
Imports System.Windows.Interop

''' <summary>
''' Provides a method to enabled or disable interaction with the close button (X) for a window.
''' </summary>
Public Module WindowSystemMenu
    ''' <summary>
    ''' Win32 values: the system menu Close command and the EnableMenuItem flags.
    ''' </summary>
    Private Const SC_CLOSE As UInteger = &HF060UI
    Private Const MF_BYCOMMAND As UInteger = &H0UI
    Private Const MF_ENABLED As UInteger = &H0UI
    Private Const MF_GRAYED As UInteger = &H1UI

    <DllImport("user32.dll")>
    Private Function GetSystemMenu(ByVal hWnd As IntPtr, ByVal bRevert As Boolean) As IntPtr
    End Function

    <DllImport("user32.dll")>
    Private Function EnableMenuItem(ByVal hMenu As IntPtr, ByVal uIDEnableItem As UInteger, ByVal uEnable As UInteger) As Integer
    End Function

    <DllImport("user32.dll")>
    Private Function DrawMenuBar(ByVal hWnd As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' Enables or disables the close button for a <see cref="Window"/>.
    ''' </summary>
    Public Sub SetCloseButtonEnabled(ByVal win As Window, ByVal enabled As Boolean)
        If win Is Nothing Then
            Throw New ArgumentNullException(NameOf(win))
        End If

        ' Window handles and menus must be touched on the window's thread. Invoke blocks the
        ' caller until the state is applied.
        If Not win.Dispatcher.CheckAccess() Then
            win.Dispatcher.Invoke(New Action(Sub() SetCloseButtonEnabled(win, enabled)))
            Return
        End If

        ' Before SourceInitialized there is no window handle and no system menu, so the change
        ' waits for that event.
        If Not IsHandleReady(win) Then
            Dim handler As EventHandler = Nothing
            handler = New EventHandler(
                    Sub(_s, _e)
                        ' The handler removes itself first so it runs only once per call.
                        RemoveHandler win.SourceInitialized, handler
                        ApplyCloseButtonState(win, enabled)
                    End Sub)
            AddHandler win.SourceInitialized, handler
            Return
        End If

        ApplyCloseButtonState(win, enabled)
    End Sub

    ''' <summary>
    ''' Disables the close button for a <see cref="Window"/>.
    ''' </summary>
    ''' <param name="win">The <see cref="Window"/> to disable the close button.</param>
    Public Sub DisableCloseButton(ByVal win As Window)
        SetCloseButtonEnabled(win, False)
    End Sub

    ''' <summary>
    ''' Enables the close button for a <see cref="Window"/>.
    ''' </summary>
    ''' <param name="win">The <see cref="Window"/> to enable.</param>
    Public Sub EnableCloseButton(ByVal win As Window)
        SetCloseButtonEnabled(win, True)
    End Sub

    ''' <summary>
    ''' Checks whether the window handle is ready. If not, the system menu can't be accessed.
    ''' </summary>
    ''' <param name="win">The <see cref="Window"/> to check.</param>
    ''' <returns><c>true</c> if the <see cref="Window"/> handle is ready, <c>false</c> otherwise.</returns>
    Private Function IsHandleReady(ByVal win As Window) As Boolean
        Dim helper As New WindowInteropHelper(win)
        Return helper.Handle <> IntPtr.Zero
    End Function

    ''' <summary>
    ''' Applies the close button state.
    ''' </summary>
    ''' <param name="win">The <see cref="Window"/> to apply the state to.</param>
    ''' <param name="enabled">The new state.</param>
    Private Sub ApplyCloseButtonState(ByVal win As Window, ByVal enabled As Boolean)
        Dim helper As New WindowInteropHelper(win)

        Dim hWnd As IntPtr = helper.Handle
        If hWnd = IntPtr.Zero Then
            Return
        End If

        ' With bRevert False, the window's own modifiable copy of the system menu is returned.
        Dim hMenu As IntPtr = GetSystemMenu(hWnd, False)
        If hMenu = IntPtr.Zero Then
            Return
        End If

        Dim flag As UInteger = If(enabled, MF_ENABLED, MF_GRAYED)
        ' MF_BYCOMMAND makes SC_CLOSE count as a command id, not a position. Graying the Close
        ' item also greys the title-bar X.
        EnableMenuItem(hMenu, SC_CLOSE, MF_BYCOMMAND Or flag)

        ' Redraws the window frame so the new button state shows at once.
        DrawMenuBar(hWnd)
    End Sub
End Module
