Imports System.IO
Imports System.Text
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports Ixtelix.Core.Logging

''' <summary>
''' Zeigt Log-Einträge (ItemsSource) oder, ohne Einträge, den Inhalt der Logdatei (LogFilePath)
''' und druckt ihn.
''' </summary>
Partial Public Class LogControl

    ''' <summary>
    ''' Bubbling routed event. The LogFilePath setter raises it only after the text has been
    ''' reloaded, so handlers already see the new content.
    ''' </summary>
    Public Shared ReadOnly LogFilePathChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("LogFilePathChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(LogControl))

    Private _itemsSource As IEnumerable(Of ILogEntry)
    Private _logFilePath As String

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Every set reloads the text, even when the same collection is set again. Entries take
    ''' precedence over the file, so Nothing or an empty collection falls back to LogFilePath.
    ''' </summary>
    Public Property ItemsSource As IEnumerable(Of ILogEntry)
        Get
            Return _itemsSource
        End Get
        Set(value As IEnumerable(Of ILogEntry))
            _itemsSource = value
            ShowLog()
        End Set
    End Property

    Public Property LogFilePath As String
        Get
            Return _logFilePath
        End Get
        Set(value As String)
            ' An unchanged path neither reloads the file nor raises LogFilePathChanged. Nothing
            ' and an empty string count as different here, so switching between them does reload.
            If String.Equals(_logFilePath, value) Then Return
            _logFilePath = value
            ShowLog()
            [RaiseEvent](New RoutedEventArgs(LogFilePathChangedEvent, Me))
        End Set
    End Property

    Public Custom Event LogFilePathChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            [AddHandler](LogFilePathChangedEvent, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            [RemoveHandler](LogFilePathChangedEvent, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As RoutedEventArgs)
            [RaiseEvent](e)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' These three properties pass straight through to cmdPrint and store nothing themselves. They
    ''' rely on InitializeComponent having run in the constructor.
    ''' </summary>
    Public Property PrintBtnStyle As Style
        Get
            Return cmdPrint.Style
        End Get
        Set(value As Style)
            cmdPrint.Style = value
        End Set
    End Property

    Public Property PrintBtnIsEnabled As Boolean
        Get
            Return cmdPrint.IsEnabled
        End Get
        Set(value As Boolean)
            cmdPrint.IsEnabled = value
        End Set
    End Property

    Public Property PrintBtnVisibility As Visibility
        Get
            Return cmdPrint.Visibility
        End Get
        Set(value As Visibility)
            cmdPrint.Visibility = value
        End Set
    End Property

    ''' <summary>
    ''' Any() and the For Each each enumerate ItemsSource, so a lazy sequence is enumerated twice
    ''' per call.
    ''' </summary>
    Private Sub ShowLog()
        If _itemsSource IsNot Nothing AndAlso _itemsSource.Any() Then
            Dim sb As New StringBuilder()
            For Each entry As ILogEntry In _itemsSource
                ' One line per entry: the date in the current culture's general format G, then the
                ' level and the text. The full exception text follows on its own lines when there
                ' is one.
                sb.AppendLine($"{entry.LogDate:G}  {entry.LogLevel}  {entry.Text}")
                If entry.Exception IsNot Nothing Then sb.AppendLine(entry.Exception.ToString())
            Next
            txtLog.Text = sb.ToString()
        ElseIf Not String.IsNullOrWhiteSpace(_logFilePath) AndAlso File.Exists(_logFilePath) Then
            ' FileShare.ReadWrite lets the file be opened while another writer still holds it
            ' open.
            Using reader As New StreamReader(New FileStream(_logFilePath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                txtLog.Text = reader.ReadToEnd()
            End Using
        Else
            ' With no entries and no existing file, the box is cleared rather than left with the
            ' previous text.
            txtLog.Text = ""
        End If
    End Sub

    Private Sub cmdPrint_Click(sender As Object, e As RoutedEventArgs) Handles cmdPrint.Click
        Dim dlg As New PrintDialog()
        ' ShowDialog returns a Nullable(Of Boolean). Only an explicit True goes on to print.
        If dlg.ShowDialog() <> True Then Return
        ' Prints the text box content as it is shown, not ItemsSource or the file again. The
        ' padding of 48 device-independent units is half an inch.
        Dim doc As New FlowDocument(New Paragraph(New Run(txtLog.Text))) With {.FontFamily = txtLog.FontFamily, .FontSize = 11, .PagePadding = New Thickness(48)}
        dlg.PrintDocument(CType(doc, IDocumentPaginatorSource).DocumentPaginator, "Log")
    End Sub

End Class
