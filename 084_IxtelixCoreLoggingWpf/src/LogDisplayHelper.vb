Imports System.Windows
Imports Ixtelix.Core.Logging

''' <summary>
''' Zeigt das Protokoll eines Laufs im LogWindow: Zusammenfassung und vollständiges Log.
''' </summary>
Public Module LogDisplayHelper

    ''' <summary>
    ''' A Nothing log opens no window. The summary file and summary entries feed the window's main
    ''' view, and the full file and all entries feed its full-log view. If modal is set, the call
    ''' blocks until the window closes.
    ''' </summary>
    Public Sub DisplayProtocol(log As SimpleLoggerBase, Optional infoText As String = Nothing, Optional owner As Window = Nothing, Optional modal As Boolean = False)
        If log Is Nothing Then Return
        Dim win As New LogWindow With {
            .InfoText = infoText,
            .LogFilePath = log.FullPathSummary,
            .FullLogFilePath = log.FullPath,
            .ItemsSource = log.LogSummaryEntriesCache,
            .FullLogItemsSource = log.LogEntriesCache
        }
        If owner IsNot Nothing Then win.Owner = owner
        If modal Then win.ShowDialog() Else win.Show()
    End Sub

End Module
