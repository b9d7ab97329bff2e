Imports Api.TechnicalData
Imports Ixtelix.Data.Core
Imports Xunit

Public Class ApiTechnicalDataTests

    ''' <summary>
    ''' One list drives both the one-time table creation and the clearing before every test.
    ''' </summary>
    Private Shared ReadOnly Tables As String() = {"tblProtocols", "tblProtocolTypes", "tblProtocolDetails"}
    Private Shared tablesCreated As Boolean
    Private ReadOnly Manager As TechnicalDataManager

    Public Sub New()
        If Not tablesCreated Then
            TestDb.CreateTables(Tables)
            tablesCreated = True
        End If
        ' Every test starts on empty protocol tables, so the unfiltered queries, such as the
        ' single TypeCode and the counts over all rows, see only that test's rows.
        For Each tbl In Tables
            TestDb.Execute("DELETE FROM [" & tbl & "]")
        Next
        Dim app As New Api.Application()
        Assert.True(app.SetConnection(ProviderName.Odbc, TestDb.ConnStr, Nothing))
        ' The program's start connects the report server to the same database.
        RepSrvTestDb.NewManager()
        Assert.True(app.ReportServer.SetConnection(ProviderName.Odbc, TestDb.ConnStr, Nothing))
        Manager = app.TechnicalDataManager
        ' DBLogger.Log is one shared logger, so each test resets it: old entries are deleted,
        ' entries are cached for a later summary, and no log file is kept, which makes the entries
        ' go to tblProtocolDetails.
        DBLogger.Log.DeleteLog()
        DBLogger.Log.CachingLogEntriesForSummary = True
        DBLogger.Log.StoreLogFile = False
    End Sub

    <Fact>
    Public Sub DBLogger_WritesTheEntriesAsDetailsAndTheirSummaryPerLevel()
        Dim log = DBLogger.Log
        Dim prot = log.InitNewProtocol(Manager, ProtcolTypeCode.InvoiceRun, "Lauf 7", "Test")
        log.Info("eins")
        log.Warning("zwei")
        log.Error("drei")
        log.SaveProtocol()

        ' With StoreLogFile off, ProtocolSource reads True and the entries become detail rows; the
        ' second test shows the other case, with False, the text in the Protocol column and no
        ' detail rows.
        Assert.Equal("True", Scalar($"SELECT [ProtocolSource] FROM [tblProtocols] WHERE [Key] = '{prot.Key}'"))
        ' Info, Warning and Error are stored in call order with the levels 2, 3 and 4.
        Assert.Equal("2,3,4", Scalar($"SELECT GROUP_CONCAT([LogLevel] ORDER BY [Sort]) FROM [tblProtocolDetails] WHERE [ProtocolKey] = '{prot.Key}'"))
        Assert.Equal(CStr(CInt(ProtcolTypeCode.InvoiceRun)), Scalar("SELECT [TypeCode] FROM [tblProtocolTypes]"))

        ' Errors, warnings and infos each get three banner lines, their entries and a closing line.
        Dim smry = log.CreateDBSummary(Manager, ProtcolTypeCode.InvoiceRunSummary, "Zusammenfassung")
        ' With one entry per level this gives 3 × (3 banner lines + 1 entry + 1 closing line) = 15
        ' rows.
        Assert.Equal("15", Scalar($"SELECT COUNT(*) FROM [tblProtocolDetails] WHERE [ProtocolKey] = '{smry.Key}'"))
        ' The blocks run from the highest level down: errors (4), then warnings (3), then infos
        ' (2).
        Assert.Equal("4,4,4,4,4,3,3,3,3,3,2,2,2,2,2", Scalar($"SELECT GROUP_CONCAT([LogLevel] ORDER BY [Sort]) FROM [tblProtocolDetails] WHERE [ProtocolKey] = '{smry.Key}'"))
        ' Sort 4 lies inside the error block, and the row there must carry the error entry's text.
        Assert.Contains("drei", Scalar($"SELECT [LogText] FROM [tblProtocolDetails] WHERE [ProtocolKey] = '{smry.Key}' AND [Sort] = 4"))
    End Sub

    <Fact>
    Public Sub DBLogger_StoresTheLogFileOrDeletesACancelledProtocol()
        Dim log = DBLogger.Log
        log.StoreLogFile = True
        Dim kept = log.InitNewProtocol(Manager, ProtcolTypeCode.BalanceImport, "Import")
        log.Warning("Datei fehlt")
        log.SaveProtocol()
        Assert.Equal("False", Scalar($"SELECT [ProtocolSource] FROM [tblProtocols] WHERE [Key] = '{kept.Key}'"))
        Assert.Contains("Datei fehlt", Scalar($"SELECT [Protocol] FROM [tblProtocols] WHERE [Key] = '{kept.Key}'"))
        ' Counts every detail row in the table, which only works because the constructor emptied
        ' it.
        Assert.Equal("0", Scalar("SELECT COUNT(*) FROM [tblProtocolDetails]"))

        Dim dropped = log.InitNewProtocol(Manager, ProtcolTypeCode.BalanceImport, "Abgebrochen")
        ' Cancelling removes the protocol's row and resets CurProtocolKey to Guid.Empty, leaving
        ' only the kept protocol.
        log.CancelProtocol()
        Assert.Equal("0", Scalar($"SELECT COUNT(*) FROM [tblProtocols] WHERE [Key] = '{dropped.Key}'"))
        Assert.Equal("1", Scalar("SELECT COUNT(*) FROM [tblProtocols]"))
        Assert.Equal(Guid.Empty, log.CurProtocolKey)
    End Sub

    <Fact>
    Public Sub DBLogger_SaveProtocolReturnsOnAUiThread()
        DBLogger.Log.InitNewProtocol(Manager, ProtcolTypeCode.InvoiceRun, "Lauf 8")
        ' Fails if SaveProtocol waits for work that it posts to the calling thread's context.
        Assert.True(FinishesOnUiThread(Sub() DBLogger.Log.SaveProtocol()))
    End Sub

    <Fact>
    Public Sub DBLogger_CancelProtocolReturnsOnAUiThread()
        DBLogger.Log.InitNewProtocol(Manager, ProtcolTypeCode.InvoiceRun, "Lauf 9")
        Assert.True(FinishesOnUiThread(Sub() DBLogger.Log.CancelProtocol()))
    End Sub

    ''' <summary>Runs the call on a thread whose context, like a busy UI thread's, runs nothing posted to it while the call blocks.</summary>
    Private Shared Function FinishesOnUiThread(action As Action) As Boolean
        ' A background thread, so a call that never returns cannot keep the test process alive.
        Dim t As New Threading.Thread(Sub()
                                          ' Installed before the call, so the call sees this as
                                          ' its current SynchronizationContext.
                                          Threading.SynchronizationContext.SetSynchronizationContext(New BusyUiContext())
                                          action()
                                      End Sub) With {.IsBackground = True}
        t.Start()
        ' Join returns False if the call has not finished after 10 seconds, so a deadlock becomes
        ' a failed assertion instead of a hang.
        Return t.Join(10000)
    End Function

    Private Class BusyUiContext : Inherits Threading.SynchronizationContext
        ''' <summary>
        ''' Discards every posted callback, so a continuation posted back to this context never
        ''' runs.
        ''' </summary>
        Public Overrides Sub Post(d As Threading.SendOrPostCallback, state As Object)
        End Sub
    End Class

    Private Shared Function Scalar(sql As String) As String
        Using conn = TestDb.Open(), cmd As New System.Data.Odbc.OdbcCommand(sql, conn)
            ' Convert.ToString turns a DBNull result into an empty string, so the helper always
            ' returns a string to compare.
            Return Convert.ToString(cmd.ExecuteScalar())
        End Using
    End Function

End Class
