Imports System.Collections.Generic
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media
Imports Ixtelix.Data.Core

''' <summary>
''' Hilfsfunktionen für Fenster, Mauszeiger und den visuellen Baum.
''' </summary>
Public NotInheritable Class UIHelper

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Das Fenster, in dem das Element liegt, oder Nothing.
    ''' </summary>
    Public Shared Function GetWindow(element As DependencyObject) As Window
        If element Is Nothing Then Return Nothing
        Return If(TryCast(element, Window), Window.GetWindow(element))
    End Function

    ''' <summary>
    ''' Der Titel des Fensters, in dem das Element liegt, oder "" ohne Fenster.
    ''' </summary>
    Public Shared Function GetWindowTitle(element As DependencyObject) As String
        Dim win As Window = GetWindow(element)
        Return If(win Is Nothing, "", win.Title)
    End Function

    Public Shared Sub SetWaitCursor()
        Mouse.OverrideCursor = Cursors.Wait
    End Sub

    Public Shared Sub RemoveWaitCursor()
        Mouse.OverrideCursor = Nothing
    End Sub

    ''' <summary>
    ''' Der nächste Vorfahre vom Typ T im visuellen Baum (oder im logischen Baum, wo es keinen
    ''' visuellen Elternteil gibt), oder Nothing.
    ''' </summary>
    Public Shared Function FindVisualParent(Of T As DependencyObject)(child As DependencyObject) As T
        Dim parent As DependencyObject = GetParent(child)
        While parent IsNot Nothing
            Dim found As T = TryCast(parent, T)
            If found IsNot Nothing Then Return found
            parent = GetParent(parent)
        End While
        Return Nothing
    End Function

    Public Shared Function TryFindParent(Of T As DependencyObject)(child As DependencyObject) As T
        Return FindVisualParent(Of T)(child)
    End Function

    ''' <summary>
    ''' Alle Nachkommen vom Typ T im visuellen Baum.
    ''' </summary>
    Public Shared Function FindVisualChildren(Of T As DependencyObject)(parent As DependencyObject) As IEnumerable(Of T)
        Dim result As New List(Of T)
        If parent Is Nothing Then Return result
        For i As Integer = 0 To VisualTreeHelper.GetChildrenCount(parent) - 1
            Dim child As DependencyObject = VisualTreeHelper.GetChild(parent, i)
            Dim found As T = TryCast(child, T)
            If found IsNot Nothing Then result.Add(found)
            result.AddRange(FindVisualChildren(Of T)(child))
        Next
        Return result
    End Function

    Private Shared Function GetParent(child As DependencyObject) As DependencyObject
        If child Is Nothing Then Return Nothing
        If TypeOf child Is Visual OrElse TypeOf child Is Media3D.Visual3D Then
            Dim parent As DependencyObject = VisualTreeHelper.GetParent(child)
            If parent IsNot Nothing Then Return parent
        End If
        Return LogicalTreeHelper.GetParent(child)
    End Function

    ''' <summary>
    ''' True für eine Buchstaben- oder Zifferntaste (A-Z, 0-9, Ziffernblock 0-9).
    ''' </summary>
    Public Shared Function IsLetterOrDigit(key As Key) As Boolean
        Return (key >= Key.A AndAlso key <= Key.Z) OrElse (key >= Key.D0 AndAlso key <= Key.D9) OrElse (key >= Key.NumPad0 AndAlso key <= Key.NumPad9)
    End Function

    ''' <summary>
    ''' Fragt den Benutzer nach der Datenbankverbindung (SQL Server oder ODBC). Gibt False zurück,
    ''' wenn er abbricht; sonst stehen Provider und Verbindungszeichenfolge in den Parametern.
    ''' </summary>
    Public Shared Function TryGetDataConnectionStringFromUser(ByRef provider As ProviderName, ByRef connectionString As String) As Boolean
        Dim win As New ConnectionWindow(provider, connectionString)
        If win.ShowDialog() <> True Then Return False
        provider = win.Provider
        connectionString = win.ConnectionString
        Return True
    End Function

End Class
