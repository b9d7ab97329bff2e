Imports System.IO
Imports Ixtelix.Core.Logging
Imports Xunit

Public Class IxtelixCoreLoggingTests

    <Fact>
    Public Sub SimpleLogger_WritesTheLogAndSummarisesChosenLevels()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "gx_log_" & Guid.NewGuid().ToString("N"))
        ' SUMMARY is the level the logger is created with; the checks below show Info kept and
        ' Trace dropped at it.
        Using log As SimpleLogger = SimpleLogger.Create(dir, "Run", LogLevel.SUMMARY)
            ' Switched on before any entry, since CreateSummary is built from the cached entries.
            log.CachingLogEntriesForSummary = True
            log.Info("Start")
            log.Trace("Verborgen")
            log.Warning("Achtung")
            log.Error("Kaputt", New InvalidOperationException("Ursache"))

            Dim text As String = log.GetLogText()
            Assert.Contains("Start", text)
            ' The exception's own message is written with the error entry.
            Assert.Contains("Ursache", text)
            Assert.DoesNotContain("Verborgen", text)
            Assert.Equal(1, log.CountOfError)

            ' Flags are combined with Or; only the error and the warning match, so the summary
            ' leaves out Start.
            Assert.True(log.CreateSummary(LogLevel.ERROR Or LogLevel.WARNING))
            Dim summary As String = File.ReadAllText(log.FullPathSummary)
            Assert.Contains("Kaputt", summary)
            Assert.Contains("Achtung", summary)
            Assert.DoesNotContain("Start", summary)
            Assert.Equal(2, log.LogSummaryEntriesCache.Count)
        End Using
        Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Sub CreateLogString_WritesAnExceptionThrownInCompiledCode()
        ' The inner exception is thrown from a method built at run time by compiling an expression
        ' tree.
        Dim thrower As Action = Expressions.Expression.Lambda(Of Action)(Expressions.Expression.Throw(Expressions.Expression.Constant(New InvalidOperationException("Dynamisch")))).Compile()
        Dim ex As Exception = Assert.Throws(Of InvalidOperationException)(Sub() thrower())

        Dim text As String = New Exception("Aussen", ex).CreateLogString()

        Assert.Contains("Message: Aussen", text)
        ' The inner exception is written under the outer one, indented by two spaces.
        Assert.Contains("  Message: Dynamisch", text)
    End Sub

End Class
