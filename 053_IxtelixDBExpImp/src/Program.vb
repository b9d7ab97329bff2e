Imports System.Threading
Imports Ixtelix.DBExpImp.Api

''' <summary>
''' Start of the command-line dump export/import: the switches are read with Arguments, -e runs
''' ExportService, anything else ImportService. The exit code is 0 on success, 1 on failure.
''' </summary>
Module Program

    ''' <summary>
    ''' Returns the process exit code. The version and help branches return before logging is
    ''' configured, so they never use the -log path.
    ''' </summary>
    Function Main(commandLineArgs As String()) As Integer
        Dim args As New Arguments(commandLineArgs)
        If args.Version Then
            Console.WriteLine(GetType(Program).Assembly.GetName().Version)
            Return 0
        End If
        ' When switches are invalid, the text from GetInvalidArgsLogText is printed if it is not
        ' Nothing, and the usage line is printed otherwise. Help alone exits with 0; invalid
        ' switches exit with 1, even when help is also requested.
        If args.Help OrElse args.HasInvalidArgs Then
            Console.WriteLine(If(args.GetInvalidArgsLogText(), "IxtelixDBExpImp [-e] -impexname:<file> [-dbtype:<type>] [-conn:ODBC|Manual] -odbc:<dsn> | -server:<server> -dbname:<db> -login:<user> -pw:<password> [-tblnames:<list|*|file>] [-loadtype:a|o|u|n] [-crypted] [-skipmissingtables] [-exportintegrity:none|warn|strict|full] [-importintegrity:standard|tolerant|strict] [-mndname:<n>] [-buyr:<n>] [-flavour:<product>] [-rptdir|-babdir|-zipdir:<dir>] [-log:<path>] [-silent] [-version]"))
            Return If(args.HasInvalidArgs, 1, 0)
        End If

        DbExpImpLogConfiguration.ConfigureLogPath(args.Log)
        ' With -silent, Nothing is passed as the reporter, so the services get no progress object.
        ' Otherwise each reported message is written to the console through Progress(Of T), which
        ' posts to the synchronization context captured here.
        Dim progress As IProgress(Of ExportImportProgress) = If(args.Silent, Nothing, New Progress(Of ExportImportProgress)(Sub(value) Console.WriteLine(value.Message)))
        Try
            If args.ProcessType = ImpExpProcess.Export Then
                ' The asynchronous service is waited on synchronously. GetAwaiter().GetResult()
                ' rethrows the task's own exception rather than an AggregateException, so the
                ' Catch below prints that exception's message.
                Call New ExportService().ExecuteAsync(CommandLineRequestFactory.CreateExportRequest(args), progress, CancellationToken.None).GetAwaiter().GetResult()
            Else
                Call New ImportService().ExecuteAsync(CommandLineRequestFactory.CreateImportRequest(args), progress, CancellationToken.None).GetAwaiter().GetResult()
            End If
            Return 0
        Catch ex As Exception
            ' Every failure ends up here, including one thrown while the request is built from the
            ' switches. Only its message reaches stderr, and the exit code is 1.
            Console.Error.WriteLine(ex.Message)
            Return 1
        End Try
    End Function

End Module
