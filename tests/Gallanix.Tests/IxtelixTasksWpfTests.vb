Imports System.Threading
Imports Ixtelix.Core.Logging
Imports Ixtelix.Tasks
Imports Ixtelix.Tasks.Wpf
Imports Xunit

''' <summary>
''' Tests that progress reports merge into the view model's ProgressInfo, that ResetProgressInfo
''' clears it, and that a task needs a logger.
''' </summary>
Public Class IxtelixTasksWpfTests

    ''' <summary>Runs posted callbacks at once and in order, as the UI dispatcher does.</summary>
    Private Class InlineContext
        Inherits SynchronizationContext
        ''' <summary>
        ''' Runs the callback synchronously on the calling thread, so each report has reached the
        ''' view model before the next line of the test runs.
        ''' </summary>
        Public Overrides Sub Post(d As SendOrPostCallback, state As Object)
            d(state)
        End Sub
    End Class

    Private Class RunViewModel
        Inherits ViewModelBaseWithProgress
        Public Sub Reset()
            ' Makes the protected ResetProgressInfo callable from the test.
            ResetProgressInfo()
        End Sub
    End Class

    Private Class CountingTask
        Inherits LongRunningTaskWithLog(Of SimpleLogger)
        Public Sub New(progress As IProgress(Of ProgressInfo), log As SimpleLogger)
            MyBase.New(progress, log, CancellationToken.None)
        End Sub
        Public Sub Run()
            ' MaxCount is set before the loop because both the loop bound and the progress text
            ' depend on it.
            MaxCount = 4
            For i As Integer = 1 To MaxCount
                CurrentCount = i
                Report("Lesen", CurrentCount, CreateProgressText(CurrentCount, MaxCount, Nothing), MaxCount, 0)
            Next
            ' Ohne eigene Angabe gilt IsIndeterminate der Aufgabe.
            IsIndeterminate = True
            ' Nothing and -1 stand for "not given". The test expects Message, Value and Maximum
            ' from the last step to stay, while only ProgressText changes.
            Report(Nothing, -1, "fertig", -1, -1)
        End Sub
    End Class

    <Fact>
    Public Sub Progress_KeepsWhatALaterReportLeavesOut()
        Dim previous As SynchronizationContext = SynchronizationContext.Current
        ' Progress(Of T) captures SynchronizationContext.Current when it is created, so the inline
        ' context has to be installed before the view model is created.
        SynchronizationContext.SetSynchronizationContext(New InlineContext())
        Try
            Dim vm As New RunViewModel()
            Using task As New CountingTask(vm.Progress, New SimpleLogger())
                task.Run()
            End Using

            Assert.Equal("Lesen", vm.ProgressInfo.Message)
            Assert.Equal(4.0, vm.ProgressInfo.Value)
            Assert.Equal(4.0, vm.ProgressInfo.Maximum)
            Assert.Equal("fertig", vm.ProgressInfo.ProgressText)
            Assert.True(vm.ProgressInfo.IsIndeterminate)

            vm.Reset()
            Assert.Equal(0.0, vm.ProgressInfo.Value)
            Assert.Equal("", vm.ProgressInfo.Message)
        Finally
            ' The previous context is restored so later tests on this thread do not run posts
            ' inline.
            SynchronizationContext.SetSynchronizationContext(previous)
        End Try
    End Sub

    <Fact>
    Public Sub LongRunningTask_NeedsALogger()
        ' A null logger must make the constructor throw ArgumentNullException with this message.
        Dim ex = Assert.Throws(Of ArgumentNullException)(Function() New CountingTask(Nothing, Nothing))
        Assert.Contains("There is no logger available!", ex.Message)
    End Sub

End Class
