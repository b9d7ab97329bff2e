Imports System.ComponentModel

Namespace Global.Ixtelix.Tasks

    ''' <summary>
    ''' Ein Fortschrittsschritt einer langen Aufgabe. Beim Melden (IProgress) bedeuten Nothing und -1
    ''' "unverändert": ViewModelBaseWithProgress übernimmt nur die gesetzten Werte.
    ''' </summary>
    Public Class ProgressInfo
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' Backing fields of the properties below; the constructor fills them directly, so building
        ''' an instance raises no PropertyChanged.
        ''' </summary>
        Private _message As String
        Private _value As Double
        Private _progressText As String
        Private _maximum As Double
        Private _minimum As Double
        Private _isIndeterminate As Boolean
        Private _cancelBtnIsDisabled As Boolean

        ''' <summary>
        ''' Stores the values as given, including -1 and Nothing, which Update later reads as "leave
        ''' unchanged" when this instance is a report rather than the displayed state.
        ''' </summary>
        Public Sub New(message As String, value As Double, progressText As String, maximum As Double, minimum As Double, isIndeterminate As Boolean, cancelBtnIsDisabled As Boolean)
            _message = message
            _value = value
            _progressText = progressText
            _maximum = maximum
            _minimum = minimum
            _isIndeterminate = isIndeterminate
            _cancelBtnIsDisabled = cancelBtnIsDisabled
        End Sub

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Every setter calls this, even when the new value equals the old one, so a bound view
        ''' refreshes on each assignment that Update makes.
        ''' </summary>
        Protected Sub OnPropertyChanged(propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub

        ''' <summary>Meldung, die im Protokoll und über dem Balken steht.</summary>
        Public Property Message As String
            Get
                Return _message
            End Get
            Set(value As String)
                _message = value
                OnPropertyChanged(NameOf(Message))
            End Set
        End Property

        Public Property Value As Double
            Get
                Return _value
            End Get
            Set(value As Double)
                _value = value
                OnPropertyChanged(NameOf(Value))
            End Set
        End Property

        ''' <summary>Text unter dem Balken, z.B. "Datensatz 3 von 10".</summary>
        Public Property ProgressText As String
            Get
                Return _progressText
            End Get
            Set(value As String)
                _progressText = value
                OnPropertyChanged(NameOf(ProgressText))
            End Set
        End Property

        Public Property Maximum As Double
            Get
                Return _maximum
            End Get
            Set(value As Double)
                _maximum = value
                OnPropertyChanged(NameOf(Maximum))
            End Set
        End Property

        Public Property Minimum As Double
            Get
                Return _minimum
            End Get
            Set(value As Double)
                _minimum = value
                OnPropertyChanged(NameOf(Minimum))
            End Set
        End Property

        Public Property IsIndeterminate As Boolean
            Get
                Return _isIndeterminate
            End Get
            Set(value As Boolean)
                _isIndeterminate = value
                OnPropertyChanged(NameOf(IsIndeterminate))
            End Set
        End Property

        Public Property CancelBtnIsDisabled As Boolean
            Get
                Return _cancelBtnIsDisabled
            End Get
            Set(value As Boolean)
                _cancelBtnIsDisabled = value
                OnPropertyChanged(NameOf(CancelBtnIsDisabled))
            End Set
        End Property

        ''' <summary>
        ''' Übernimmt aus einer Meldung die gesetzten Werte (Text nicht Nothing, Zahlen nicht negativ).
        ''' </summary>
        Public Sub Update(info As ProgressInfo)
            ' A Nothing report is ignored, so the displayed state stays as it was.
            If info Is Nothing Then Return
            If info.Message IsNot Nothing Then Message = info.Message
            ' Only negative numbers are skipped, so 0 is applied. For example,
            ' LongRunningTaskWithLog.Report(message:="x") sends value, maximum and minimum as -1,
            ' which leaves Value, Maximum and Minimum untouched while Message becomes "x".
            If info.Value >= 0 Then Value = info.Value
            ' An empty string is not Nothing, so it does clear the text; ResetProgressInfo starts
            ' with "" for this reason.
            If info.ProgressText IsNot Nothing Then ProgressText = info.ProgressText
            If info.Maximum >= 0 Then Maximum = info.Maximum
            If info.Minimum >= 0 Then Minimum = info.Minimum
            ' The two flags have no "unchanged" marker and are always copied. Report therefore
            ' fills them from the task's own IsIndeterminate and CancelBtnIsDisabled when the
            ' caller leaves them out.
            IsIndeterminate = info.IsIndeterminate
            CancelBtnIsDisabled = info.CancelBtnIsDisabled
        End Sub

    End Class

End Namespace
