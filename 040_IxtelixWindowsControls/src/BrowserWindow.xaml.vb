Imports System.Collections
Imports System.Windows

''' <summary>
''' Dialog zum Auswählen eines Datensatzes aus einer Liste; ShowDialog gibt True zurück, wenn einer
''' gewählt wurde (SelectedItem).
''' </summary>
Partial Public Class BrowserWindow

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' ItemsSource, SelectedItem and FilterProperty keep no state of their own. Each reads and
    ''' writes ctrlBrowser directly, so values set before ShowDialog reach the embedded control, and
    ''' SelectedItem read afterwards is the control's current row.
    ''' </summary>
    Public Property ItemsSource As IEnumerable
        Get
            Return ctrlBrowser.ItemsSource
        End Get
        Set(value As IEnumerable)
            ctrlBrowser.ItemsSource = value
        End Set
    End Property

    Public Property SelectedItem As Object
        Get
            Return ctrlBrowser.SelectedItem
        End Get
        Set(value As Object)
            ctrlBrowser.SelectedItem = value
        End Set
    End Property

    Public Property FilterProperty As FilterProperty
        Get
            Return ctrlBrowser.FilterProperty
        End Get
        Set(value As FilterProperty)
            ctrlBrowser.FilterProperty = value
        End Set
    End Property

    ''' <summary>
    ''' OK closes the dialog only when a row is selected. With no selection the click is ignored and
    ''' the window stays open, so a True result always comes with a SelectedItem.
    ''' </summary>
    Private Sub cmdOk_Click(sender As Object, e As RoutedEventArgs) Handles cmdOk.Click
        If SelectedItem IsNot Nothing Then DialogResult = True
    End Sub

    ''' <summary>
    ''' A double-click closes with True without checking SelectedItem itself, relying on the clicked
    ''' row being the selection.
    ''' </summary>
    Private Sub ctrlBrowser_RowDoubleClick(sender As Object, e As RoutedEventArgs) Handles ctrlBrowser.RowDoubleClick
        DialogResult = True
    End Sub

    ''' <summary>
    ''' Only a window shown without an Owner is switched to screen-centred placement; an owned
    ''' window keeps whatever placement was set elsewhere.
    ''' </summary>
    Private Sub BrowserWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If Owner Is Nothing Then WindowStartupLocation = WindowStartupLocation.CenterScreen
    End Sub

End Class
