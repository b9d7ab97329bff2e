Imports System.Threading
Imports Ixtelix.Core.Logging

Namespace Global.Ixtelix.Tasks

    ''' <summary>
    ''' Basis einer langen Aufgabe, die ihren Fortschritt über IProgress meldet, in ein Protokoll
    ''' schreibt und über das CancellationToken abgebrochen werden kann.
    ''' </summary>
    Public MustInherit Class LongRunningTaskWithLog(Of TLog As SimpleLoggerBase)
        Implements IDisposable

        Private ReadOnly _progress As IProgress(Of ProgressInfo)
        Private ReadOnly _log As TLog
        Private ReadOnly _ct As CancellationToken

        Protected Sub New(progress As IProgress(Of ProgressInfo), log As TLog, ct As CancellationToken)
            If log Is Nothing Then Throw New ArgumentNullException(NameOf(log), Wpf.GlobalStrings.ExErrMsgNoLoggerInstance)
            _progress = progress
            _log = log
            _ct = ct
        End Sub

        Public ReadOnly Property Log As TLog
            Get
                Return _log
            End Get
        End Property

        Protected ReadOnly Property Ct As CancellationToken
            Get
                Return _ct
            End Get
        End Property

        ''' <summary>Anzahl der bisher verarbeiteten Datensätze.</summary>
        Public Property CurrentCount As Integer

        ''' <summary>Anzahl aller zu verarbeitenden Datensätze.</summary>
        Public Property MaxCount As Integer

        ''' <summary>Gilt für die Meldungen, die es nicht selbst angeben.</summary>
        Public Property IsIndeterminate As Boolean

        ''' <summary>Gilt für die Meldungen, die es nicht selbst angeben.</summary>
        Public Property CancelBtnIsDisabled As Boolean

        ''' <summary>
        ''' Meldet einen Fortschritt; Nothing und -1 lassen den Wert unverändert. Ohne Angabe gelten
        ''' IsIndeterminate und CancelBtnIsDisabled der Aufgabe.
        ''' </summary>
        Protected Sub Report(Optional message As String = Nothing, Optional value As Double = -1, Optional progressText As String = Nothing, Optional maximum As Double = -1, Optional minimum As Double = -1, Optional isIndeterminate As Boolean? = Nothing, Optional cancelBtnIsDisabled As Boolean? = Nothing)
            If _progress IsNot Nothing Then
                _progress.Report(New ProgressInfo(message, value, progressText, maximum, minimum, If(isIndeterminate, Me.IsIndeterminate), If(cancelBtnIsDisabled, Me.CancelBtnIsDisabled)))
            End If
        End Sub

        ''' <summary>
        ''' "Datensatz {0} von {1} verarbeitet...", oder der angegebene Text mit diesen Platzhaltern.
        ''' </summary>
        Protected Shared Function CreateProgressText(count As Integer, maxCount As Integer, text As String) As String
            Return String.Format(If(text, Wpf.GlobalStrings.RecordXofYprocessed), count, maxCount)
        End Function

        ''' <summary>
        ''' Zählt CurrentCount um step weiter und meldet den Stand mit dem Zähltext; ein zusätzlicher
        ''' Text steht in einer Zeile darunter.
        ''' </summary>
        Protected Sub SetNextProgress(Optional additionalProgressText As String = Nothing, Optional [step] As Integer = 1)
            CurrentCount += [step]
            Dim text As String = CreateProgressText(CurrentCount, MaxCount, Nothing)
            If Not String.IsNullOrWhiteSpace(additionalProgressText) Then text &= Environment.NewLine & additionalProgressText
            Report(Nothing, CurrentCount, text, MaxCount)
        End Sub

        Protected Overridable Sub Dispose(disposing As Boolean)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

    End Class

End Namespace
