' Keeps running overall and detail counters for an export or import and turns them into
' ExportImportProgress reports. Counters and maxima use -1 for unknown. Report merges any supplied
' values into that state, raises a maximum that falls below its count, builds "count of max" texts
' from the format strings, and pushes one snapshot to the IProgress. SetNextProgress advances the
' overall count, setting SubCurrentCount reports on change, and ResetProgressValues clears all
' counters without reporting.
Imports System.Text

Friend NotInheritable Class ExportImportProgressReporter

    Private ReadOnly progressValue As IProgress(Of ExportImportProgress)
    Private subCurrentCountValue As Integer = -1
    Private subProgressTextFormatValue As String

    Friend Sub New(ByVal progress As IProgress(Of ExportImportProgress))
        ' A null progress is replaced by a Progress with a no-op handler, so Report can call it
        ' unconditionally.
        Me.progressValue = If(progress, New Progress(Of ExportImportProgress)(AddressOf IgnoreProgress))
    End Sub

    Friend Property Phase As ExportImportPhase = ExportImportPhase.ProcessingRows
    Friend Property ProgressTextFormat As String = GlobalStrings.ProgressRecordProcessed
    Friend Property CurrentCount As Integer = -1
    Friend Property MaxCount As Integer = -1
    Friend Property IsIndeterminate As Boolean
    Friend Property SubIsIndeterminate As Boolean

    ''' <summary>
    ''' Falls back to ProgressTextFormat when no separate detail format is set or it is blank.
    ''' </summary>
    Friend Property SubProgressTextFormat As String
        Get
            If String.IsNullOrWhiteSpace(Me.subProgressTextFormatValue) Then
                Return Me.ProgressTextFormat
            Else
                Return Me.subProgressTextFormatValue
            End If
        End Get
        Set(value As String)
            Me.subProgressTextFormatValue = value
        End Set
    End Property

    Friend Property SubCurrentCount As Integer
        Get
            Return Me.subCurrentCountValue
        End Get
        Set(value As Integer)
            ' Only a changed value triggers a report, so setting the same count again sends
            ' nothing.
            If Me.subCurrentCountValue <> value Then
                Me.subCurrentCountValue = value
                Me.Report()
            End If
        End Set
    End Property

    Friend Property SubMaxCount As Integer = -1

    Friend Sub Report(Optional ByVal message As String = Nothing, Optional ByVal value As Double = -1,
                      Optional ByVal progressText As String = Nothing, Optional ByVal maximum As Double = -1,
                      Optional ByVal minimum As Double = -1, Optional ByVal additionalProgressText As String = Nothing,
                      Optional ByVal subMessage As String = Nothing, Optional ByVal subValue As Double = -1,
                      Optional ByVal subProgressText As String = Nothing, Optional ByVal subMaximum As Double = -1,
                      Optional ByVal subMinimum As Double = -1, Optional ByVal subAdditionalProgressText As String = Nothing)
        ' Only values above -1 overwrite the stored state, so the -1 defaults leave earlier counts
        ' untouched.
        If value > -1 Then
            Me.CurrentCount = CInt(value)
        End If

        If maximum > -1 Then
            Me.MaxCount = CInt(maximum)
        End If

        If subValue > -1 Then
            ' The backing field is written directly rather than the property, so this does not
            ' start a nested Report.
            Me.subCurrentCountValue = CInt(subValue)
        End If

        If subMaximum > -1 Then
            Me.SubMaxCount = CInt(subMaximum)
        End If

        ' A count beyond its maximum lifts the maximum; for example, count 12 with maximum 10 is
        ' reported as 12 of 12.
        If Me.CurrentCount > Me.MaxCount Then
            Me.MaxCount = Me.CurrentCount
        End If

        If Me.SubCurrentCount > Me.SubMaxCount Then
            Me.SubMaxCount = Me.SubCurrentCount
        End If

        Dim formattedProgressText As String = progressText
        ' Text is built only when none was passed and both count and maximum are known. The format
        ' receives the count as {0} and the maximum as {1}.
        If formattedProgressText Is Nothing AndAlso Me.CurrentCount > -1 AndAlso Me.MaxCount > -1 Then
            formattedProgressText = Me.CreateProgressText(Me.CurrentCount, Me.MaxCount, additionalProgressText)
        End If

        Dim formattedSubProgressText As String = subProgressText
        If formattedSubProgressText Is Nothing AndAlso Me.SubCurrentCount > -1 AndAlso Me.SubMaxCount > -1 Then
            formattedSubProgressText = Me.CreateSubProgressText(Me.SubCurrentCount, Me.SubMaxCount, subAdditionalProgressText)
        End If

        Me.progressValue.Report(New ExportImportProgress(Me.Phase, message, New ProgressValue(Me.CurrentCount, Me.MaxCount, formattedProgressText, Me.IsIndeterminate),
                                                  New ProgressValue(Me.SubCurrentCount, Me.SubMaxCount, formattedSubProgressText, Me.SubIsIndeterminate)))
    End Sub

    ' Is used in the GUI to reset progress values before they might be set for a finalization process.
    Friend Sub ResetProgressValues()
        ' Fields are set without going through the SubCurrentCount setter, so clearing sends no
        ' report.
        Me.CurrentCount = -1
        Me.MaxCount = -1
        Me.subCurrentCountValue = -1
        Me.SubMaxCount = -1
    End Sub

    Friend Sub SetNextProgress(Optional ByVal additionalProgressText As String = Nothing, Optional ByVal [step] As Integer = 1)
        ' From the reset state, CurrentCount -1 plus step 1 gives 0, which Report accepts because
        ' it is above -1. Every other option is left at its no-change value.
        Me.Report(Nothing, Me.CurrentCount + [step], Nothing, -1, -1, additionalProgressText, Nothing, -1, Nothing, -1, -1, Nothing)
    End Sub

    Private Function CreateSubProgressText(ByVal subCount As Integer, ByVal subMaximum As Integer,
                                     Optional ByVal additionalLine As String = Nothing) As String
        Dim progressText As New StringBuilder()

        progressText.AppendFormat(Me.SubProgressTextFormat, subCount, subMaximum)

        If Not String.IsNullOrWhiteSpace(additionalLine) Then
            ' An extra line, if given, goes below the formatted count on a line of its own.
            progressText.AppendLine()
            progressText.Append(additionalLine)
        End If

        Return progressText.ToString()
    End Function

    Private Function CreateProgressText(ByVal count As Integer, ByVal maximum As Integer,
                                         Optional ByVal additionalLine As String = Nothing) As String
        Dim progressText As New StringBuilder()

        progressText.AppendFormat(Me.ProgressTextFormat, count, maximum)

        If Not String.IsNullOrWhiteSpace(additionalLine) Then
            progressText.AppendLine()
            progressText.Append(additionalLine)
        End If

        Return progressText.ToString()
    End Function

    Private Shared Sub IgnoreProgress(ByVal value As ExportImportProgress)
    End Sub

End Class
