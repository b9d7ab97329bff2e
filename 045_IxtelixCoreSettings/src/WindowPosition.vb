Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports System.Windows
Imports System.Windows.Interop
''' <summary>
''' Provides extension methods for <see cref="Window"/> positioning and screen bounds checking.
''' </summary>
Friend Module WindowExtensions
    ''' <summary>
    ''' Makes MonitorFromWindow return the nearest monitor instead of a null handle when the
    ''' window lies off every monitor.
    ''' </summary>
    Private Const MONITOR_DEFAULTTONEAREST As UInteger = 2

    <DllImport("user32.dll")>
    Private Function MonitorFromWindow(hwnd As IntPtr, dwFlags As UInteger) As IntPtr
    End Function

    <DllImport("user32.dll")>
    Private Function GetMonitorInfo(hMonitor As IntPtr, ByRef lpmi As MONITORINFO) As Boolean
    End Function

    ''' <summary>
    ''' Field order and Integer widths must match the Win32 RECT layout for marshalling.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Private Structure NativeRect
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure

    ''' <summary>
    ''' Must match the Win32 MONITORINFO layout. GetMonitorInfo needs cbSize set to this
    ''' structure's size before the call.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Private Structure MONITORINFO
        Public cbSize As Integer
        Public rcMonitor As NativeRect
        Public rcWork As NativeRect
        Public dwFlags As Integer
    End Structure

    ''' <summary>
    ''' Determines if the window fits entirely within the work area of the monitor containing the window.
    ''' </summary>
    ''' <param name="win">The window to check.</param>
    ''' <param name="windowSizeX">The width of the window.</param>
    ''' <param name="windowSizeY">The height of the window.</param>
    ''' <param name="autoAdjust">If true, moves the window into the visible area if it would not fit.</param>
    ''' <returns>True if the window fits within the screen's work area, false otherwise.</returns>
    ''' <remarks>Uses the work area of the monitor, excluding the taskbar.</remarks>
    <Extension()>
    Friend Function IsWindowOnAnyScreen(win As Window, windowSizeX As Short, windowSizeY As Short, autoAdjust As Boolean) As Boolean
        ' Example: with a work area from 0,0 to 1920,1040, Left 1800 and width 400 give a
        ' right edge of 2200, past 1920. With autoAdjust, Left then becomes 1520.
        Dim workArea = GetScreenBounds(win)
        Dim fullyOnScreenX = win.Left >= workArea.Left
        Dim fullyOnScreenY = win.Top >= workArea.Top
        Dim fullyOnScreenWidth = win.Left + windowSizeX <= workArea.Right
        Dim fullyOnScreenHeight = win.Top + windowSizeY <= workArea.Bottom

        If fullyOnScreenX AndAlso fullyOnScreenY AndAlso fullyOnScreenWidth AndAlso fullyOnScreenHeight Then
            Return True
        Else
            If autoAdjust Then
                ' The flags were computed before any move. The right and bottom fixes run
                ' last, so a window wider or taller than the work area ends with its right or
                ' bottom edge aligned and its left or top edge off screen.
                If Not fullyOnScreenX Then win.Left = workArea.Left
                If Not fullyOnScreenY Then win.Top = workArea.Top
                If Not fullyOnScreenWidth Then win.Left = workArea.Right - windowSizeX
                If Not fullyOnScreenHeight Then win.Top = workArea.Bottom - windowSizeY
            End If
            ' False is returned even when the window has just been moved.
            Return False
        End If
    End Function

    Private Function GetScreenBounds(win As Window) As Rect
        ' PresentationSource can be Nothing before the window is shown, so the interop handle
        ' is tried instead.
        Dim source = TryCast(PresentationSource.FromVisual(win), HwndSource)
        If source Is Nothing Then source = HwndSource.FromHwnd(New WindowInteropHelper(win).Handle)
        Dim hMonitor = MonitorFromWindow(source.Handle, MONITOR_DEFAULTTONEAREST)
        Dim mi As New MONITORINFO() With {.cbSize = Marshal.SizeOf(GetType(MONITORINFO))}
        GetMonitorInfo(hMonitor, mi)
        Dim rc = mi.rcWork
        ' Win32 rectangles give edges while Rect wants width and height. Edges 0,0,1920,1040
        ' give a 1920 by 1040 Rect at 0,0.
        Return Rect.Transform(New Rect(rc.Left, rc.Top, rc.Right - rc.Left, rc.Bottom - rc.Top), source.CompositionTarget.TransformFromDevice)
    End Function

End Module

''' <summary>
''' Represents the position and size of a window for persistent storage.
''' </summary>
Public Class WindowPosition
    ''' <summary>
    ''' Created on first use of WindowPosition. The file name is "Ui" plus the default name,
    ''' e.g. "UiMyApp.settings.json". GetManager hands every caller with this key the same
    ''' manager.
    ''' </summary>
    Private Shared ReadOnly uiSettingsManager As SettingsManager(Of UiSettings) = SettingsService.GetManager(Of UiSettings)(fileName:="Ui" & SettingsManager(Of UiSettings).GetDefaultFileName())
    Private _NameSpace As String
    Private _WindowName As String
    Private _State As WindowState
    Private _Top As Double
    Private _Left As Double
    Private _Width As Double
    Private _Height As Double
    ''' <summary>
    ''' Loads the window position from settings and applies it to the window.
    ''' </summary>
    ''' <param name="win">The window to load position for.</param>
    ''' <remarks>
    ''' Adds an event handler to ensure the window is visible on screen after content is rendered.
    ''' </remarks>
    Public Shared Sub LoadFromSettings(win As Window)
        If win IsNot Nothing AndAlso uiSettingsManager.Current.WindowPositions IsNot Nothing Then
            ' Keyed by the window's full type name, so all instances of one window class share
            ' one saved entry.
            Dim SettingsKey As String = win.GetType.FullName
            Dim thisPos As WindowPosition = Nothing
            ' Entries with a non-positive size, Left or Top below -5000, or a NaN Top or Left
            ' are ignored. The window then keeps its own defaults and gets no visibility
            ' check.
            If uiSettingsManager.Current.WindowPositions.TryGetValue(SettingsKey, thisPos) AndAlso
                Not thisPos.Width <= 0 AndAlso
                Not thisPos.Height <= 0 AndAlso
                Not thisPos.Left < -5000 AndAlso
                Not thisPos.Top < -5000 AndAlso
                Not Double.IsNaN(thisPos.Top) AndAlso
                Not Double.IsNaN(thisPos.Left) Then
                win.Top = thisPos.Top
                win.Left = thisPos.Left
                win.Width = thisPos.Width
                win.Height = thisPos.Height
                ' Dont allow minimised state to be restored
                win.WindowState = If(thisPos.State = WindowState.Minimized, WindowState.Normal, thisPos.State)
                ' Hook to ContentRendered to ensure window is on screen
                AddHandler win.ContentRendered, AddressOf EnsureWindowVisible
            End If
        End If
    End Sub

    ''' <summary>
    ''' Saves the current window position and size to settings.
    ''' </summary>
    ''' <param name="win">The window whose position should be saved.</param>
    Public Shared Sub SaveToSettings(win As Window)
        If win IsNot Nothing Then
            Dim SettingsKey As String = win.GetType.FullName
            Dim newPosition As New WindowPosition With
            {
                .[NameSpace] = win.GetType.Namespace,
                .WindowName = win.GetType.Name,
                .State = If(win.WindowState = WindowState.Minimized, WindowState.Normal, win.WindowState),
                .Top = win.Top,
                .Left = win.Left,
                .Width = win.Width,
                .Height = win.Height
            }

            ' The indexer adds the key or replaces the earlier entry.
            uiSettingsManager.Current.WindowPositions(SettingsKey) = newPosition
            ' Writes the whole UI settings file on every call, and any write error is
            ' swallowed by Save.
            uiSettingsManager.Save()
        End If
    End Sub

    ''' <summary>
    ''' Ensures the window is visible on any screen and adjusts position if necessary.
    ''' </summary>
    ''' <param name="sender">The window that triggered the event.</param>
    ''' <param name="e">Event arguments.</param>
    ''' <remarks>
    ''' This handler is automatically removed after being called once.
    ''' </remarks>
    Private Shared Sub EnsureWindowVisible(sender As Object, e As EventArgs)
        Dim win = TryCast(sender, Window)
        ' If the window is not yet loaded and visible, the handler stays attached and tries
        ' again on a later ContentRendered.
        If win IsNot Nothing AndAlso win.IsLoaded AndAlso win.IsVisible Then
            ' Width or Height is NaN when left automatic. CShort rounds to a whole number and
            ' throws OverflowException above 32767.
            If Not (Double.IsNaN(win.Width) OrElse Double.IsNaN(win.Height)) Then
                IsWindowOnAnyScreen(win, CShort(win.Width), CShort(win.Height), True)
            End If
            ' Detaching makes the on-screen adjustment run once per LoadFromSettings call.
            RemoveHandler win.ContentRendered, AddressOf EnsureWindowVisible
        End If
    End Sub

    ''' <summary>
    ''' Gets or sets the namespace of the window's view.
    ''' </summary>
    ''' <value>The namespace of the window's view.</value>
    ''' <returns>The namespace of the window's view.</returns>
    Public Property [NameSpace] As String
        Get
            Return _NameSpace
        End Get
        Set(value As String)
            _NameSpace = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the type of the window.
    ''' </summary>
    ''' <value>The type of the window.</value>
    ''' <returns>The type of the window.</returns>
    Public Property WindowName As String
        Get
            Return _WindowName
        End Get
        Set(value As String)
            _WindowName = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the window state.
    ''' </summary>
    ''' <value>The window state.</value>
    ''' <returns>The window state.</returns>
    Public Property State As WindowState
        Get
            Return _State
        End Get
        Set(value As WindowState)
            _State = value
        End Set
    End Property

    ''' <summary>
    ''' The property names are the JSON keys. After a rename, Newtonsoft.Json ignores the stored
    ''' value and it loads as 0, and a Width or Height of 0 makes LoadFromSettings skip the
    ''' entry.
    ''' </summary>
    Public Property Top As Double
        Get
            Return _Top
        End Get
        Set(value As Double)
            _Top = value
        End Set
    End Property

    Public Property Left As Double
        Get
            Return _Left
        End Get
        Set(value As Double)
            _Left = value
        End Set
    End Property

    Public Property Width As Double
        Get
            Return _Width
        End Get
        Set(value As Double)
            _Width = value
        End Set
    End Property

    Public Property Height As Double
        Get
            Return _Height
        End Get
        Set(value As Double)
            _Height = value
        End Set
    End Property


End Class
