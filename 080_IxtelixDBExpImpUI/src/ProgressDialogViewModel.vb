' Holds the state a progress dialog binds to for one run: title, current phase and its display
' text, a message, an overall and a detail progress bar, and the final outcome. Progress reports
' enter through ApplyProgress. The end of the run is recorded by MarkSucceeded, MarkCanceled or
' MarkFailed, and Cancel forwards a user request to the token source shared with the creator.
' Every property setter goes through SetValue, which raises PropertyChanged only on a real change.
' Setters are private except the two message flags, which the runner sets at construction.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Threading
Imports Ixtelix.DBExpImp.Api

Friend NotInheritable Class ProgressDialogViewModel
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Owned by the caller that created it; this class only cancels it and never disposes it.
    ''' </summary>
    Private ReadOnly cancellationTokenSource As CancellationTokenSource

    ''' <summary>
    ''' Title is stored through its field directly, so no change event is raised; nothing can be
    ''' subscribed yet. The token source check comes after that assignment.
    ''' </summary>
    Public Sub New(ByVal title As String, ByVal cancellationTokenSource As CancellationTokenSource)
        titleValue = title

        If cancellationTokenSource Is Nothing Then
            Throw New ArgumentNullException(NameOf(cancellationTokenSource))
        End If

        Me.cancellationTokenSource = cancellationTokenSource
        ' Phase still holds the enum's default value here, so PhaseText starts as that value's
        ' text. Both bars start indeterminate until the first progress report supplies ranges.
        PhaseText = GetPhaseText(Phase)
        OverallIsIndeterminate = True
        DetailIsIndeterminate = True
    End Sub

    Private titleValue As String
    Public Property Title As String
        Get
            Return titleValue
        End Get
        Private Set(value As String)
            SetValue(titleValue, value)
        End Set
    End Property

    Private phaseValue As ExportImportPhase
    Public Property Phase As ExportImportPhase
        Get
            Return phaseValue
        End Get
        Private Set(value As ExportImportPhase)
            ' PhaseText is recomputed on every set; its own SetValue suppresses the notification
            ' when the text is unchanged.
            SetValue(phaseValue, value)
            PhaseText = GetPhaseText(value)
        End Set
    End Property

    Private phaseTextValue As String
    Public Property PhaseText As String
        Get
            Return phaseTextValue
        End Get
        Private Set(value As String)
            SetValue(phaseTextValue, value)
        End Set
    End Property

    Private messageValue As String
    Public Property Message As String
        Get
            Return messageValue
        End Get
        Private Set(value As String)
            SetValue(messageValue, value)
        End Set
    End Property

    Private overallCurrentValue As Long
    Public Property OverallCurrent As Long
        Get
            Return overallCurrentValue
        End Get
        Private Set(value As Long)
            SetValue(overallCurrentValue, value)
        End Set
    End Property

    Private overallMaximumValue As Long
    Public Property OverallMaximum As Long
        Get
            Return overallMaximumValue
        End Get
        Private Set(value As Long)
            SetValue(overallMaximumValue, value)
        End Set
    End Property

    Private overallTextValue As String
    Public Property OverallText As String
        Get
            Return overallTextValue
        End Get
        Private Set(value As String)
            SetValue(overallTextValue, value)
        End Set
    End Property

    Private overallIsIndeterminateValue As Boolean
    Public Property OverallIsIndeterminate As Boolean
        Get
            Return overallIsIndeterminateValue
        End Get
        Private Set(value As Boolean)
            SetValue(overallIsIndeterminateValue, value)
        End Set
    End Property

    Private detailCurrentValue As Long
    Public Property DetailCurrent As Long
        Get
            Return detailCurrentValue
        End Get
        Private Set(value As Long)
            SetValue(detailCurrentValue, value)
        End Set
    End Property

    Private detailMaximumValue As Long
    Public Property DetailMaximum As Long
        Get
            Return detailMaximumValue
        End Get
        Private Set(value As Long)
            SetValue(detailMaximumValue, value)
        End Set
    End Property

    Private detailTextValue As String
    Public Property DetailText As String
        Get
            Return detailTextValue
        End Get
        Private Set(value As String)
            SetValue(detailTextValue, value)
        End Set
    End Property

    Private detailIsIndeterminateValue As Boolean
    Public Property DetailIsIndeterminate As Boolean
        Get
            Return detailIsIndeterminateValue
        End Get
        Private Set(value As Boolean)
            SetValue(detailIsIndeterminateValue, value)
        End Set
    End Property

    Private isCancellationRequestedValue As Boolean
    Public Property IsCancellationRequested As Boolean
        Get
            Return isCancellationRequestedValue
        End Get
        Private Set(value As Boolean)
            SetValue(isCancellationRequestedValue, value)
        End Set
    End Property

    ''' <summary>
    ''' Starts True because the view model is built just before the operation runs; any of the Mark
    ''' methods clears it.
    ''' </summary>
    Private isRunningValue As Boolean = True
    Public Property IsRunning As Boolean
        Get
            Return isRunningValue
        End Get
        Private Set(value As Boolean)
            SetValue(isRunningValue, value)
        End Set
    End Property

    Private hasSucceededValue As Boolean
    Public Property HasSucceeded As Boolean
        Get
            Return hasSucceededValue
        End Get
        Private Set(value As Boolean)
            SetValue(hasSucceededValue, value)
        End Set
    End Property

    Private hasFailedValue As Boolean
    Public Property HasFailed As Boolean
        Get
            Return hasFailedValue
        End Get
        Private Set(value As Boolean)
            SetValue(hasFailedValue, value)
        End Set
    End Property

    Private isCanceledValue As Boolean
    Public Property IsCanceled As Boolean
        Get
            Return isCanceledValue
        End Get
        Private Set(value As Boolean)
            SetValue(isCanceledValue, value)
        End Set
    End Property

    Private errorMessageValue As String
    Public Property ErrorMessage As String
        Get
            Return errorMessageValue
        End Get
        Private Set(value As String)
            SetValue(errorMessageValue, value)
        End Set
    End Property

    ''' <summary>
    ''' Both message flags default to True, and the runner overrides them for each call through the
    ''' object initializer.
    ''' </summary>
    Private showCancellationMessageValue As Boolean = True
    Friend Property ShowCancellationMessage As Boolean
        Get
            Return showCancellationMessageValue
        End Get
        Set(value As Boolean)
            SetValue(showCancellationMessageValue, value)
        End Set
    End Property

    Private showSuccessMessageValue As Boolean = True
    Friend Property ShowSuccessMessage As Boolean
        Get
            Return showSuccessMessageValue
        End Get
        Set(value As Boolean)
            SetValue(showSuccessMessageValue, value)
        End Set
    End Property

    ''' <summary>
    ''' Repeated calls cancel the token source only once. The flag is set first, so bindings reflect
    ''' the request before Cancel runs any registered callbacks synchronously on this thread.
    ''' </summary>
    Public Sub Cancel()
        If IsCancellationRequested Then Return

        IsCancellationRequested = True
        cancellationTokenSource.Cancel()
    End Sub

    ''' <summary>
    ''' Null reports are ignored. Message persists within a phase. For example, a report in phase A
    ''' with message x, followed by a blank-message report still in A, keeps x; a later blank report
    ''' in phase B clears it.
    ''' </summary>
    Public Sub ApplyProgress(ByVal progress As ExportImportProgress)
        If progress Is Nothing Then Return

        ' Must be read before Phase is assigned on the next line; afterwards the comparison would
        ' always be false.
        Dim phaseChanged As Boolean = Phase <> progress.Phase
        Phase = progress.Phase
        If Not String.IsNullOrWhiteSpace(progress.Message) Then
            Message = progress.Message
        ElseIf phaseChanged Then
            Message = String.Empty
        End If

        ' Each report replaces both bars completely, so a report without Detail resets that bar to
        ' 0 of 0 and indeterminate rather than keeping old figures.
        ApplyOverall(progress.Overall)
        ApplyDetail(progress.Detail)
    End Sub

    Public Sub MarkSucceeded()
        IsRunning = False
        HasSucceeded = True
    End Sub

    ''' <summary>
    ''' Also sets IsCancellationRequested, so the final state is consistent even when the run ended
    ''' as canceled without Cancel having been called here.
    ''' </summary>
    Public Sub MarkCanceled()
        IsRunning = False
        IsCanceled = True
        IsCancellationRequested = True
    End Sub

    ''' <summary>
    ''' A null exception yields an empty ErrorMessage rather than Nothing.
    ''' </summary>
    Public Sub MarkFailed(ByVal ex As Exception)
        IsRunning = False
        HasFailed = True
        ErrorMessage = If(ex?.Message, String.Empty)
    End Sub

    ''' <summary>
    ''' Nothing means no overall figures are known. Values reset to zero and the bar shows as
    ''' indeterminate instead of displaying stale numbers from an earlier report.
    ''' </summary>
    Private Sub ApplyOverall(ByVal value As ProgressValue)
        If value Is Nothing Then
            OverallCurrent = 0
            OverallMaximum = 0
            OverallText = Nothing
            OverallIsIndeterminate = True
            Return
        End If

        OverallCurrent = value.Current
        OverallMaximum = value.Maximum
        OverallText = value.Text
        OverallIsIndeterminate = value.IsIndeterminate
    End Sub

    ''' <summary>
    ''' Follows the same rules as ApplyOverall, applied to the detail bar.
    ''' </summary>
    Private Sub ApplyDetail(ByVal value As ProgressValue)
        If value Is Nothing Then
            DetailCurrent = 0
            DetailMaximum = 0
            DetailText = Nothing
            DetailIsIndeterminate = True
            Return
        End If

        DetailCurrent = value.Current
        DetailMaximum = value.Maximum
        DetailText = value.Text
        DetailIsIndeterminate = value.IsIndeterminate
    End Sub

    ''' <summary>
    ''' Maps each known phase to a resource string. Any other value falls back to Enum.ToString,
    ''' which gives the member name or, for an undefined value, its number.
    ''' </summary>
    Private Shared Function GetPhaseText(ByVal phase As ExportImportPhase) As String
        Select Case phase
            Case ExportImportPhase.Initializing
                Return GlobalStrings.ProgressPhaseInitializing

            Case ExportImportPhase.Validating
                Return GlobalStrings.ProgressPhaseValidating

            Case ExportImportPhase.ReadingSchema
                Return GlobalStrings.ProgressPhaseReadingSchema

            Case ExportImportPhase.ProcessingTables
                Return GlobalStrings.ProgressPhaseProcessingTables

            Case ExportImportPhase.ProcessingRows
                Return GlobalStrings.ProgressPhaseProcessingRows

            Case ExportImportPhase.ProcessingBinaryData
                Return GlobalStrings.ProgressPhaseProcessingBinaryData

            Case ExportImportPhase.ProcessingAdditionalContent
                Return GlobalStrings.ProgressPhaseProcessingAdditionalContent

            Case ExportImportPhase.CreatingArchive
                Return GlobalStrings.ProgressPhaseCreatingArchive

            Case ExportImportPhase.ExtractingArchive
                Return GlobalStrings.ProgressPhaseExtractingArchive

            Case ExportImportPhase.FinalizingImport
                Return GlobalStrings.ProgressPhaseFinalizingImport

            Case ExportImportPhase.Completing
                Return GlobalStrings.ProgressPhaseCompleting

            Case Else
                Return phase.ToString()
        End Select
    End Function

    ''' <summary>
    ''' Compares using the type's default equality comparer, so unchanged values raise no
    ''' PropertyChanged. The property name comes from CallerMemberName, so it is only correct when
    ''' this is called directly from the property's own setter.
    ''' </summary>
    Private Sub SetValue(Of T)(
        ByRef field As T,
        ByVal value As T,
        <CallerMemberName> Optional ByVal propertyName As String = Nothing
    )
        If EqualityComparer(Of T).Default.Equals(field, value) Then Return

        field = value
        OnPropertyChanged(propertyName)
    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' The event is raised on whichever thread set the property, and RaiseEvent does nothing when
    ''' there are no subscribers.
    ''' </summary>
    Private Sub OnPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub
End Class
