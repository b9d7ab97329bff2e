' Tracks open WPF windows in one shared list so that each window type normally has a single
' instance. OpenWindow either brings back a tracked instance of the requested type or creates,
' tracks and shows a new one, wiring its Closed and Loaded events. The Closed handler detaches
' those events and removes the window from the list. CloseAllWindows closes the tracked windows
' one by one and stops as soon as a close leaves the list unchanged.
Imports System.Windows
Imports Ixtelix.Windows.Tools
Imports Ixtelix.UserManagement.Api

Public Class WindowsManager
    Private Sub New()
    End Sub
    Private Shared _listOfOpenedWindows As List(Of Window)

    ''' <summary>
    ''' The list is created on first read. Setting it to Nothing is allowed because the next read
    ''' replaces it with an empty list.
    ''' </summary>
    Public Shared Property ListOfOpenedWindows As List(Of Window)
        Get
            If _listOfOpenedWindows Is Nothing Then
                _listOfOpenedWindows = New List(Of Window)
            End If
            Return _listOfOpenedWindows
        End Get
        Set(value As List(Of Window))
            _listOfOpenedWindows = value
        End Set
    End Property

    ''' <summary>
    ''' Creates, opens (and/or activate previously opened) instance of windowType
    ''' </summary>
    Public Shared Function OpenWindow(Of windowType As {Window, New})(Optional dataContext As Object = Nothing,
                                                                    Optional ignoreCheckIsOpen As Boolean = False,
                                                                    Optional title As String = "", Optional owner As Window = Nothing) As Window
        UIHelper.SetWaitCursor()
        'usually we create only one window with specified type
        If ignoreCheckIsOpen = False Then
            ' TryCast also matches subclasses of windowType, so the first tracked window of that
            ' type or a derived type is reused.
            For Each item In ListOfOpenedWindows
                Dim win = TryCast(item, windowType)
                If win IsNot Nothing Then
                    'если такое окно уже открыто - активируем
                    win.Activate()
                    ' This restores a minimized window and leaves a maximized one as it is.
                    If win.WindowState = WindowState.Minimized Then win.WindowState = WindowState.Normal
                    win.Focus()
                    ' The wait cursor set at the start is cleared on this early return as well.
                    UIHelper.RemoveWaitCursor()
                    Return win
                End If
            Next
        End If

        'if window wasn't found or openedWindow is empty - creating new one
        Dim newWin As windowType = New windowType
        If Not String.IsNullOrEmpty(title) Then
            newWin.Title = title
        End If
        newWin.DataContext = dataContext
        ' A window opened with ignoreCheckIsOpen = True is never tracked. Later calls won't reuse
        ' it, and CloseAllWindows won't close it. Its Closed handler still runs, but the Remove
        ' there does nothing.
        If ignoreCheckIsOpen = False Then
            ListOfOpenedWindows.Add(newWin)
        End If
        AddHandler newWin.Closed, AddressOf RemoveWindowFromList
        AddHandler newWin.Loaded, AddressOf Win_loaded

        If owner IsNot Nothing Then
            newWin.Owner = owner
        End If
        newWin.Show()

        UIHelper.RemoveWaitCursor()
        Return newWin
    End Function

    Private Shared Sub RemoveWindowFromList(sender As Object, e As EventArgs)
        Dim win As Window = TryCast(sender, Window)
        If win IsNot Nothing Then
            ' Clearing DataContext releases the bound data when the window closes.
            If Not win.DataContext Is Nothing Then win.DataContext = Nothing
            ' Detaching the handlers drops the shared static references to the window.
            RemoveHandler win.Closed, AddressOf RemoveWindowFromList
            RemoveHandler win.Loaded, AddressOf Win_loaded
            ListOfOpenedWindows.Remove(win)
            win = Nothing
        End If
    End Sub

    Private Shared Sub Win_loaded(sender As Object, e As RoutedEventArgs)
        Dim win As Window = TryCast(sender, Window)
        If win IsNot Nothing Then
            ' Activating on Loaded brings a newly shown window to the front.
            win.Activate()
        End If
    End Sub

    Public Shared Function CloseAllWindows() As Boolean
        ' This is the baseline used to check whether each Close actually removed a window from the
        ' list.
        Dim lastOpenedWindows = ListOfOpenedWindows.Count

        'copy openedWindows in list, bc it'll be changed during the loop
        Dim copyListOfOpenedWindows As New List(Of Window)
        For Each item In ListOfOpenedWindows
            copyListOfOpenedWindows.Add(item)
        Next

        For Each Winitem In copyListOfOpenedWindows
            ' Skips windows that were already removed during the loop, for example an owned window
            ' that closed along with its owner.
            If Not ListOfOpenedWindows.Contains(Winitem) Then Continue For
            Winitem.Focus()
            Winitem.Activate()

            'if window still exists - operation is cancelled
            Winitem.Close()
            ' Closed fires only if closing was not cancelled. With 3 windows, the first close
            ' drops the count to 2. If the second close is cancelled, the count stays at 2 and the
            ' method returns False, leaving the rest open.
            If lastOpenedWindows = ListOfOpenedWindows.Count Then
                Return False
            End If
            lastOpenedWindows = ListOfOpenedWindows.Count
        Next
        ' Also returned when the list was empty to begin with.
        Return True
    End Function
End Class
