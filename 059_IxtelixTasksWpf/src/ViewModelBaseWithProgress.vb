Imports Ixtelix.Core.Logging
Imports Ixtelix.Core.Logging.Wpf
Imports Ixtelix.Tasks
Imports Ixtelix.Windows.Controls.Core

''' <summary>
''' View-Model einer langen Aufgabe: Progress nimmt die Meldungen der Aufgabe entgegen und
''' übernimmt sie in ProgressInfo, das ProgressInfoControl anzeigt.
''' </summary>
Public MustInherit Class ViewModelBaseWithProgress(Of T As ProgressInfo)
    Inherits ViewModelBase

    Private ReadOnly _progress As Progress(Of T)
    Private _progressInfo As ProgressInfo
    Private _isInProgress As Boolean
    Private _isFinished As Boolean
    Private _isCanceling As Boolean

    Protected Sub New()
        _progress = New Progress(Of T)(AddressOf OnProgressReported)
        ResetProgressInfo()
    End Sub

    ''' <summary>
    ''' An die Aufgabe zu übergeben; die Meldungen kommen im Thread an, der das View-Model erstellt hat.
    ''' </summary>
    Public ReadOnly Property Progress As IProgress(Of T)
        Get
            Return _progress
        End Get
    End Property

    ''' <summary>
    ''' Der zusammengeführte Stand aller Meldungen seit dem letzten ResetProgressInfo.
    ''' </summary>
    Public ReadOnly Property ProgressInfo As ProgressInfo
        Get
            Return _progressInfo
        End Get
    End Property

    Public Property IsInProgress As Boolean
        Get
            Return _isInProgress
        End Get
        Set(value As Boolean)
            _isInProgress = value
            OnPropertyChanged(NameOf(IsInProgress))
        End Set
    End Property

    Public Property IsFinished As Boolean
        Get
            Return _isFinished
        End Get
        Set(value As Boolean)
            _isFinished = value
            OnPropertyChanged(NameOf(IsFinished))
        End Set
    End Property

    Public Property IsCanceling As Boolean
        Get
            Return _isCanceling
        End Get
        Set(value As Boolean)
            _isCanceling = value
            OnPropertyChanged(NameOf(IsCanceling))
        End Set
    End Property

    ''' <summary>
    ''' Setzt den Fortschritt für einen neuen Lauf zurück.
    ''' </summary>
    Protected Sub ResetProgressInfo()
        _progressInfo = New ProgressInfo("", 0, "", 100, 0, False, False)
        OnPropertyChanged(NameOf(ProgressInfo))
    End Sub

    Protected Overridable Sub OnProgressReported(info As T)
        _progressInfo.Update(info)
    End Sub

End Class

''' <summary>
''' View-Model einer langen Aufgabe, die ProgressInfo meldet.
''' </summary>
Public MustInherit Class ViewModelBaseWithProgress
    Inherits ViewModelBaseWithProgress(Of ProgressInfo)
End Class

''' <summary>
''' View-Model einer langen Aufgabe mit Protokoll (Log), das am Ende angezeigt wird.
''' </summary>
Public MustInherit Class ViewModelBaseWithProgressAndLog(Of TLog As SimpleLoggerBase)
    Inherits ViewModelBaseWithProgress

    Private _log As TLog

    Public ReadOnly Property Log As TLog
        Get
            Return _log
        End Get
    End Property

    Protected Sub InitLog(log As TLog)
        _log = log
        OnPropertyChanged(NameOf(Me.Log))
    End Sub

    ''' <summary>
    ''' Zeigt Zusammenfassung und Protokoll des Laufs im LogWindow.
    ''' </summary>
    Protected Sub DisplayProtocol(infoText As String, owner As System.Windows.Window, modal As Boolean)
        LogDisplayHelper.DisplayProtocol(Log, infoText, owner, modal)
    End Sub

End Class
