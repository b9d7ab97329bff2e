' Opens WPF windows by type and keeps a shared list of the ones it tracks, so asking again for a
' tracked type reuses that window. Each new window gets weak Closed and Loaded handlers. Closed
' clears its DataContext, removes it from the list and forces a garbage collection, and Loaded
' activates it. CloseAllWindows closes the tracked windows one by one and stops at the first close
' that does not shrink the list.
Imports System.Collections.Generic
Imports System.Windows
Imports Ixtelix.Windows.Tools

Public Class WindowsManager

#Region "Fields"
    Private Shared _listOfOpenedWindows As List(Of Window)
#End Region

#Region "Properties"

    ''' <summary>
    ''' The list is created on first read, and again after the setter assigns Nothing, so the getter
    ''' never returns Nothing.
    ''' </summary>
    Public Shared Property ListOfOpenedWindows() As List(Of Window)
        Get

            If _listOfOpenedWindows Is Nothing Then
                _listOfOpenedWindows = New List(Of Window)
            End If

            Return _listOfOpenedWindows
        End Get
        Set(ByVal value As List(Of Window))
            _listOfOpenedWindows = value
        End Set
    End Property

#End Region

#Region "Methods"

    Private Sub New()
    End Sub


    Public Shared Function OpenWindow(Of windowType As {Window, New})(
        Optional ByVal dataContext As Object = Nothing,
        Optional ByVal ignoreCheckIsOpen As Boolean = False,
        Optional ByVal title As String = "",
        Optional ByVal owner As Window = Nothing,
        Optional ByVal LicensingManager As Object = Nothing) As Window
        UIHelper.SetWaitCursor()

        ' The first tracked window of the requested type or a subtype is reused: it gets the new
        ' data context, is restored if minimised, is focused and is returned.
        If Not ignoreCheckIsOpen Then
            For Each win As Window In ListOfOpenedWindows
                If TypeOf win Is windowType Then
                    win.DataContext = dataContext
                    win.Activate()
                    If win.WindowState = WindowState.Minimized Then win.WindowState = WindowState.Normal
                    win.Focus()
                    UIHelper.RemoveWaitCursor()

                    Return win
                End If
            Next
        End If

        Dim newWin As windowType = Activator.CreateInstance(Of windowType)()

        If Not String.IsNullOrEmpty(title) Then
            newWin.Title = title
        End If

        ' Reflection sets a LicensingManager property only when the window type has one; otherwise
        ' the null-conditional call does nothing.
        newWin.[GetType]().GetProperty("LicensingManager")?.SetValue(newWin, LicensingManager)

        newWin.DataContext = dataContext

        ' Windows opened with ignoreCheckIsOpen are not tracked, so they are never reused and
        ' CloseAllWindows does not close them.
        If Not ignoreCheckIsOpen Then
            ListOfOpenedWindows.Add(newWin)
        End If

        WeakEventManager(Of Window, EventArgs).AddHandler(newWin, "Closed", AddressOf RemoveWindowFromList)
        WeakEventManager(Of Window, RoutedEventArgs).AddHandler(newWin, "Loaded", AddressOf Win_loaded)
        If owner IsNot Nothing Then
            newWin.Owner = owner
        End If

        If newWin.WindowState = WindowState.Maximized Then 'Workaround, da show maximaized nicht funzt
            newWin.WindowState = WindowState.Normal
            newWin.Show()
            newWin.WindowState = WindowState.Maximized
        Else
            newWin.Show() 'Alle Fenster nun mit show öffnen
        End If

        UIHelper.RemoveWaitCursor()

        Return newWin
    End Function

    Private Shared Sub RemoveWindowFromList(ByVal sender As Object, ByVal e As EventArgs)
        Dim win = TryCast(sender, Window)

        If win IsNot Nothing Then
            If win.DataContext IsNot Nothing Then
                win.DataContext = Nothing
            End If

            WeakEventManager(Of Window, EventArgs).RemoveHandler(win, "Closed", AddressOf RemoveWindowFromList)
            WeakEventManager(Of Window, RoutedEventArgs).RemoveHandler(win, "Loaded", AddressOf Win_loaded)
            ListOfOpenedWindows.Remove(win)
            win = Nothing
            ' Collects, waits for finalizers, then collects again, so objects released by
            ' finalizers are also reclaimed.
            GC.Collect()
            GC.WaitForPendingFinalizers()
            GC.Collect()
        End If
    End Sub


    Private Shared Sub Win_loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim test = TryCast(sender, Window)
        If test IsNot Nothing Then
            test.Activate()
        End If
    End Sub

    Public Shared Function CloseAllWindows() As Boolean
        ' A close that is cancelled leaves the window in the list, so the count stays the same;
        ' the method then returns False and leaves the later windows open.
        Dim numWinOpen As Integer = ListOfOpenedWindows.Count
        ' Iterates over a copy because each successful close removes the window from the shared
        ' list during the loop.
        Dim listOfWinToClose As List(Of Window) = New List(Of Window)
        For Each win As Window In ListOfOpenedWindows
            listOfWinToClose.Add(win)
        Next

        For Each win As Window In listOfWinToClose
            ' Skips windows that are no longer tracked, such as one that closed as a side effect
            ' of closing an earlier window.
            If Not ListOfOpenedWindows.Contains(win) Then Continue For
            win.Focus()
            win.Activate()
            win.Close()
            If numWinOpen = ListOfOpenedWindows.Count Then 'wennn das close in win.Close() ausgelöst wird; "Cancel=true;"
                Return False
            Else
                numWinOpen = ListOfOpenedWindows.Count
            End If
        Next

        Return True
    End Function
#End Region
End Class
