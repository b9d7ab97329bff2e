' Opens the Crystal Reports file behind a Report, fills its parameters, and then previews, exports
' or prints it. Each report-handling entry point gets its document from AutoSetParams, which opens
' the file against the shared data set's connection and assigns a value to every matching
' parameter. A caller may then override one named parameter through SetRepParValues. All paths
' except a successful preview close and dispose the ReportDocument themselves, while preview hands
' it to the display window. Printing goes either straight to the printer or, for printers listed
' in an environment variable, through a temporary PDF that the shell's printto verb prints and a
' background task later deletes.
Imports System.Drawing.Printing
Imports System.Diagnostics
Imports System.IO
Imports System.Threading
Imports System.Threading.Tasks
Imports System.Windows
Imports Ixtelix.ReportServer.Api
Imports Ixtelix.ReportServer.Utility
Imports Ixtelix.ReportServer.Dal
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Public Module CrRepHelpers

    ''' <summary>
    ''' Factor that turns Crystal unit values into millimetres when multiplied and turns millimetres
    ''' back into Crystal units when divided into them; used by the converters and DebugPageMargins.
    ''' </summary>
    Private Const Koef As Decimal = 0.0175D

    Private Const MilimeterToInch As Decimal = 0.03937D

    ''' <summary>
    ''' Set on the first call, so the version check and its possible warning run at most once per
    ''' process.
    ''' </summary>
    Private _crVersionChecked As Boolean = False

    Private ReadOnly CrMinimumVersion As New Version(13, 0, 32)

    Public Sub CheckCrystalReportsVersion()
        If _crVersionChecked Then Return
        ' The flag is set before the check, so a check that fails is not retried.
        _crVersionChecked = True

        Try
            Dim asm As Reflection.Assembly = Reflection.Assembly.GetAssembly(GetType(ReportDocument))
            If asm Is Nothing Then Return
            ' Compares the file version of the assembly containing ReportDocument, using only
            ' major, minor and build, so 13.0.31.x warns while 13.0.32.x does not.
            Dim fvi As FileVersionInfo = FileVersionInfo.GetVersionInfo(asm.Location)
            Dim assemblyVersion As New Version(fvi.FileMajorPart, fvi.FileMinorPart, fvi.FileBuildPart)
            If assemblyVersion >= CrMinimumVersion Then Return
            Dim version As String = String.Format("{0}.{1}.{2}", fvi.FileMajorPart, fvi.FileMinorPart, fvi.FileBuildPart)
            System.Windows.MessageBox.Show(String.Format(RptSrvUIStrings.MsgTxtCrystalReportsVersionOutdated, version, CrMinimumVersion.ToString(3)), RptSrvUIStrings.MsgTitleInformation, MessageBoxButton.OK, MessageBoxImage.Warning)
        Catch ex As Exception
            ' Any failure while reading the version is only traced and never reaches the caller.
            Trace.WriteLine("CheckCrystalReportsVersion - Error: " & ex.Message)
        End Try
    End Sub
#Region "Crystal Reports functions"

    Public Sub PreviewReport(report As Report, Optional crParamName As String = Nothing, Optional crParamValue As Object = Nothing)

        If report Is Nothing Then Throw New ArgumentNullException(NameOf(report))

        ' The file is checked before AutoSetParams, so a missing file surfaces as
        ' FileNotFoundException carrying its path.
        If Not File.Exists(report.ReportPath) Then Throw New FileNotFoundException(RptSrvUIStrings.ErrorFileWasNotFound, report.ReportPath)

        Dim rep As ReportDocument = AutoSetParams(report)

        If rep Is Nothing Then Return

        If Not String.IsNullOrWhiteSpace(crParamName) Then
            ' SetRepParValues has already warned the user, and the document is released here
            ' because no window will own it.
            If Not SetRepParValues(rep, crParamName, crParamValue) Then
                rep.Close()
                rep.Dispose()
                Exit Sub
            End If
        End If

        ' The manager's printer is applied only when it is set and valid; otherwise the document
        ' keeps its own printer setting.
        If report.Manager.PrinterSettings IsNot Nothing AndAlso report.Manager.PrinterSettings.IsValid Then rep.PrintOptions.PrinterName = report.Manager.PrinterSettings.PrinterName

        Dim previewWindow As New ReportDisplayWindow With {.DataContext = report}

        previewWindow.Show()

        ' The document is not closed here because the viewer keeps using it after this method
        ' returns.
        previewWindow.ReportDisplayControl.ReportSource = rep
    End Sub

    Public Sub ExportRepToDisk(Report As Ixtelix.ReportServer.Api.Report, fileName As String)
        If Report Is Nothing Then Throw New ArgumentNullException(NameOf(Report))

        If Not File.Exists(Report.ReportPath) Then Throw New FileNotFoundException(RptSrvUIStrings.ErrorFileWasNotFound, Report.ReportPath)
        ' The PDF is written directly to fileName, and any export error is shown in a message box
        ' instead of being thrown.
        Dim rep As ReportDocument = AutoSetParams(Report)

        Try
            rep.ExportToDisk(ExportFormatType.PortableDocFormat, fileName)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error exporting the document", MessageBoxButton.OK, MessageBoxImage.Error)
        Finally
            If rep IsNot Nothing Then
                rep.Close()
                rep.Dispose()
            End If
        End Try

    End Sub

    Public Sub GetRptAsPdf(report As Report, filename As String)
        If report Is Nothing Then Throw New ArgumentNullException(NameOf(Report))

        If Not File.Exists(report.ReportPath) Then Throw New FileNotFoundException(RptSrvUIStrings.ErrorFileWasNotFound, report.ReportPath)

        Dim rep As ReportDocument = Nothing
        Try
            rep = AutoSetParams(report)

            If rep Is Nothing Then Return

            ' A report without records exports nothing and returns silently; the Finally block
            ' still releases the document.
            If Not rep.HasRecords Then Return

            rep.ExportTo(report, ExportTo.PDF, RptSrvUIStrings.MsgTxtSaveAsPdf, ".pdf",
                                               "PDF Datei (*.pdf)|*.pdf", filename)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error exporting the document", MessageBoxButton.OK, MessageBoxImage.Error)
        Finally
            If rep IsNot Nothing Then
                rep.Close()
                rep.Dispose()
            End If
        End Try

    End Sub

    Public Function GetRepAsStream(report As Report) As Stream
        If report Is Nothing Then Throw New ArgumentNullException(NameOf(Report))

        If Not File.Exists(report.ReportPath) Then Throw New FileNotFoundException(RptSrvUIStrings.ErrorFileWasNotFound, report.ReportPath)
        Dim stream As Stream
        Dim rep As ReportDocument = AutoSetParams(report)

        Try
            ' Any export error yields Nothing instead of an exception, so callers must check the
            ' result; the returned stream belongs to the caller.
            stream = rep.ExportToStream(ExportFormatType.PortableDocFormat)
        Catch ex As Exception
            stream = Nothing
        Finally
            If rep IsNot Nothing Then
                rep.Close()
                rep.Dispose()
            End If
        End Try

        Return stream
    End Function

    ''' <param name="report">Die Report Instanz welche gedruckt werden sollen</param>
    Public Sub Print(report As Report, printSettings As PrinterSettings,
                            startPageN As Integer, endPageN As Integer,
                            Optional crParamName As String = Nothing, Optional crParamValue As Object = Nothing)
        If report Is Nothing Then Throw New ArgumentNullException(NameOf(report))

        ' A missing settings object is reported to the user and not thrown.
        If printSettings Is Nothing Then
            System.Windows.MessageBox.Show("Es sind keine Druckereinstellungen hinterlegt.", "Fehler beim Drucken", MessageBoxButton.OK, MessageBoxImage.Warning)
            Exit Sub
        End If

        Dim printerName As String = Nothing
        Dim rep As ReportDocument = Nothing

        Try
            printerName = printSettings.PrinterName
            ' An invalid printer raises an exception that the outer Catch turns into the same user
            ' message as any other print failure.
            If Not printSettings.IsValid Then
                Throw New InvalidOperationException(String.Format("Der Drucker ""{0}"" ist nicht verfügbar.", printerName))
            End If

            rep = AutoSetParams(report)

            If Not String.IsNullOrWhiteSpace(crParamName) Then
                ' Return still runs the outer Finally, which releases the document.
                If Not SetRepParValues(rep, crParamName, crParamValue) Then Return
            End If

            rep.PrintOptions.PrinterName = printerName

            ' Get the Number of pages
            Dim reportPageRequestContext As New ReportPageRequestContext()
            Dim numberOfPages = rep.FormatEngine.GetLastPageNumber(reportPageRequestContext)

            ' printSettings belongs to the caller, so its range fields are saved here and restored
            ' in the inner Finally whatever happens.
            Dim originalPrintRange = printSettings.PrintRange
            Dim originalFromPage = printSettings.FromPage
            Dim originalToPage = printSettings.ToPage

            Try
                ' A range is used when either bound is positive: start 0 and end 5 prints pages 1
                ' to 5, start 7 and end 3 prints page 7 only, and both 0 prints everything.
                If startPageN > 0 OrElse endPageN > 0 Then
                    printSettings.PrintRange = PrintRange.SomePages
                    printSettings.FromPage = Math.Max(1, startPageN)
                    printSettings.ToPage = Math.Max(printSettings.FromPage, endPageN)
                Else
                    printSettings.PrintRange = PrintRange.AllPages
                End If

                ' The raw start and end numbers go to the PDF route, where ExportPdf clamps them
                ' in the same way.
                If IsPdfPrintWorkaroundEnabled(printerName) Then
                    PrintViaPdf(rep, printSettings, startPageN, endPageN)
                Else
                    Dim pageSettings As PageSettings = New PageSettings(printSettings)
                    ' The PageSettings is built from the already adjusted printSettings.
                    rep.PrintToPrinter(printSettings, pageSettings, False)
                End If
            Finally
                printSettings.PrintRange = originalPrintRange
                printSettings.FromPage = originalFromPage
                printSettings.ToPage = originalToPage
            End Try
        Catch ex As Exception
            ' The printer name is quoted in the message when it is known; a failure before it was
            ' read shows a generic label instead.
            Dim printerText As String = If(String.IsNullOrWhiteSpace(printerName), "unbekannter Drucker", String.Format("""{0}""", printerName))
            System.Windows.MessageBox.Show(String.Format("Der Bericht konnte nicht auf {0} gedruckt werden.{1}{2}{3}", printerText, Environment.NewLine, Environment.NewLine, ex.Message), "Fehler beim Drucken", MessageBoxButton.OK, MessageBoxImage.Warning)
        Finally
            If rep IsNot Nothing Then
                rep.Close()
                rep.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Name of the environment variable holding the semicolon-separated printer list that switches
    ''' printing to the PDF route.
    ''' </summary>
    Public Const PdfPrintWorkaroundPrintersEnvironmentVariable As String = "IXTELIX_REPORTSERVER_PDF_PRINT_PRINTERS"
    ''' <summary>
    ''' Two minutes, counted after the last printto launch, before the temporary PDF is deleted.
    ''' </summary>
    Private Const PdfPrintCleanupDelayMilliseconds As Integer = 120000
    Private Const PdfPrintDirectoryName As String = "PdfPrint"
    Private Const ReportServerTempDirectoryName As String = "IXTELIX.ReportServer"

    Public Function IsPdfPrintWorkaroundEnabled(printerName As String) As Boolean
        If String.IsNullOrWhiteSpace(printerName) Then Return False

        ' The process-level value wins; the user-level value is read only when the process has
        ' none or only whitespace, and the machine level is never read.
        Dim printerList As String = Environment.GetEnvironmentVariable(PdfPrintWorkaroundPrintersEnvironmentVariable, EnvironmentVariableTarget.Process)
        If String.IsNullOrWhiteSpace(printerList) Then
            printerList = Environment.GetEnvironmentVariable(PdfPrintWorkaroundPrintersEnvironmentVariable, EnvironmentVariableTarget.User)
        End If

        If String.IsNullOrWhiteSpace(printerList) Then Return False

        ' Entries are trimmed and compared case-insensitively, and "*" enables the route for any
        ' printer; for example "Printer A; printer b" matches "PRINTER B".
        For Each value In printerList.Split(";"c)
            Dim trimmedValue As String = value.Trim()
            If trimmedValue = "*" OrElse String.Equals(trimmedValue, printerName, StringComparison.OrdinalIgnoreCase) Then
                Return True
            End If
        Next

        Return False
    End Function

    Private Sub PrintViaPdf(reportDocument As ReportDocument, printSettings As PrinterSettings, startPageNumber As Integer, endPageNumber As Integer)
        Dim pdfFilePath As String = CreatePdfFilePath()

        Try
            ExportPdf(reportDocument, pdfFilePath, startPageNumber, endPageNumber)
            ' At least one copy is printed, even when Copies is 0 or negative.
            StartPdfPrint(pdfFilePath, printSettings.PrinterName, Math.Max(1, printSettings.Copies))
        Catch ex As Exception
            ' On failure the PDF is never scheduled for deletion and is only removed later by the
            ' one-day sweep, so the message gives its path; the original exception is kept as the
            ' inner exception.
            Throw New InvalidOperationException(String.Format("Der PDF-Druckworkaround ist fehlgeschlagen. Die erzeugte PDF-Datei bleibt unter ""{0}"" erhalten.", pdfFilePath), ex)
        End Try
    End Sub

    Private Sub ExportPdf(reportDocument As ReportDocument, pdfFilePath As String, startPageNumber As Integer, endPageNumber As Integer)
        Dim diskFileDestinationOptions As New DiskFileDestinationOptions With {.DiskFileName = pdfFilePath}
        Dim pdfFormatOptions As New PdfRtfWordFormatOptions()

        ' Uses the same clamping as Print, so the exported pages match the requested range; with
        ' both bounds at 0 the whole report is exported.
        If startPageNumber > 0 OrElse endPageNumber > 0 Then
            pdfFormatOptions.UsePageRange = True
            pdfFormatOptions.FirstPageNumber = Math.Max(1, startPageNumber)
            pdfFormatOptions.LastPageNumber = Math.Max(pdfFormatOptions.FirstPageNumber, endPageNumber)
        End If

        With reportDocument.ExportOptions
            .ExportDestinationType = ExportDestinationType.DiskFile
            .ExportFormatType = ExportFormatType.PortableDocFormat
            .ExportDestinationOptions = diskFileDestinationOptions
            .ExportFormatOptions = pdfFormatOptions
            ' Export reads the options assigned just above, so the destination and format must be
            ' set before this call.
            reportDocument.Export()
        End With
    End Sub

    Private Function CreatePdfFilePath() As String
        ' The folder sits two levels under the user's temp directory, and CreateDirectory does
        ' nothing if it already exists.
        Dim pdfDirectory As String = Path.Combine(Path.GetTempPath(), ReportServerTempDirectoryName, PdfPrintDirectoryName)
        Directory.CreateDirectory(pdfDirectory)
        ' Each new print sweeps out old leftovers before adding its own file.
        DeleteExpiredPdfFiles(pdfDirectory)
        ' A GUID in N format keeps concurrent jobs from colliding, and the Report- prefix is what
        ' DeleteExpiredPdfFiles matches.
        Return Path.Combine(pdfDirectory, $"Report-{Guid.NewGuid():N}.pdf")
    End Function

    Private Sub StartPdfPrint(pdfFilePath As String, printerName As String, copies As Integer)
        ' The shell printto verb opens the file with the registered PDF handler and passes the
        ' quoted printer name as its argument, so names containing spaces stay whole.
        Dim printStartInfo As New ProcessStartInfo(pdfFilePath) With {.Arguments = $"""{printerName}""",
                                                                      .CreateNoWindow = True,
                                                                      .UseShellExecute = True,
                                                                      .Verb = "printto",
                                                                      .WindowStyle = ProcessWindowStyle.Hidden
                                                                      }

        ' Verbs lists what the file type's registered handler offers; a handler without printto is
        ' rejected before any process starts.
        If Not printStartInfo.Verbs.Any(Function(verb) String.Equals(verb, printStartInfo.Verb, StringComparison.OrdinalIgnoreCase)) Then
            Throw New InvalidOperationException("Die registrierte PDF-Anwendung unterstützt den Windows-Befehl ""printto"" nicht.")
        End If

        ' One handler process is launched per copy; it is not awaited, and only its handle is
        ' released.
        For copyNumber As Integer = 1 To copies
            Dim printProcess = Process.Start(printStartInfo)
            If printProcess Is Nothing Then Throw New InvalidOperationException("Die registrierte PDF-Anwendung konnte nicht gestartet werden.")
            printProcess.Dispose()
        Next

        SchedulePdfDeletion(pdfFilePath)
    End Sub

    Private Sub SchedulePdfDeletion(pdfFilePath As String)
        ' The delay runs on a thread-pool thread, so printing returns at once; if the file is
        ' still in use, TryDeleteFile only traces the error.
        Task.Run(Sub()
                     Thread.Sleep(PdfPrintCleanupDelayMilliseconds)
                     TryDeleteFile(pdfFilePath)
                 End Sub)
    End Sub

    Private Sub DeleteExpiredPdfFiles(pdfDirectory As String)
        ' Files last written more than a day ago count as expired: one written 25 hours ago is
        ' deleted, while one written 23 hours ago stays.
        Dim expirationTime = DateTime.UtcNow.AddDays(-1)
        For Each pdfFilePath In Directory.EnumerateFiles(pdfDirectory, "Report-*.pdf")
            If File.GetLastWriteTimeUtc(pdfFilePath) < expirationTime Then TryDeleteFile(pdfFilePath)
        Next
    End Sub

    ''' <summary>
    ''' Only IO and access errors are swallowed and traced; any other exception propagates.
    ''' </summary>
    Private Sub TryDeleteFile(filePath As String)
        Try
            File.Delete(filePath)
        Catch ex As IOException
            Trace.WriteLine($"Die temporäre PDF-Datei ""{filePath}"" konnte nicht gelöscht werden: {ex.Message}")
        Catch ex As UnauthorizedAccessException
            Trace.WriteLine($"Die temporäre PDF-Datei ""{filePath}"" konnte nicht gelöscht werden: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Es sind nur die Letze Seite zurückgeben
    ''' </summary>
    Public Function GetLastPageNumber(report As Report, Optional crParamName As String = Nothing, Optional crParamValue As Object = Nothing) As Integer

        If report Is Nothing Then Throw New ArgumentNullException(NameOf(report))

        Dim rep As ReportDocument = AutoSetParams(report)

        Try

            If Not String.IsNullOrWhiteSpace(crParamName) Then
                ' -1 signals that the named parameter was not found; the Finally block still
                ' releases the document.
                If Not SetRepParValues(rep, crParamName, crParamValue) Then Return -1
            End If

            ' Get the Number of pages
            Dim reportPageRequestContext As New ReportPageRequestContext()
            ' Asks the format engine for the last page number of the report after its parameters
            ' have been applied.
            Return rep.FormatEngine.GetLastPageNumber(reportPageRequestContext)
        Finally
            rep.Close()
            rep.Dispose()
        End Try

    End Function

    Private Function AutoSetParams(report As Report) As ReportDocument
        If report Is Nothing Then Throw New ArgumentNullException(NameOf(report))

        ' These manager variables are updated before the file is opened, so any Variable-type
        ' parameter bound to them below reads the new values.
        report.Manager.Variables.Update("@Debug", report.Debuging)
        report.Manager.Variables.Update("@SingleDoc", True)

        Dim rep As ReportDocument = GetTmpRep(report.ReportPath)

        For Each repPar In report.Parameters
            ' Parameters of the Report that the Crystal file does not define are skipped.
            If Not IsParameterExists(rep, repPar.ParName, True) Then Continue For
            Dim crPar As ParameterField = GetParameterFieldByName(rep, repPar.ParName)

            If crPar Is Nothing Then Continue For

            Dim parValue As Object = Nothing
            Dim value2Set As Object = Nothing

            ' Variable-type parameters take the manager's current application variable. Every
            ' other parameter gets a fixed value chosen by Crystal kind: Integer.MaxValue for
            ' number and currency, a fixed DateTime for date and time kinds, False for Boolean,
            ' and the text ATNOVALUE otherwise.
            If repPar.ParameterType.ParType = ParType.Variable Then
                value2Set = report.Manager.Variables.Item(repPar.ParameterType.AppVarName)
            Else
                Select Case repPar.ParCrType
                    Case CrystalDecisions.Shared.ParameterValueKind.NumberParameter, CrystalDecisions.Shared.ParameterValueKind.CurrencyParameter
                        value2Set = Integer.MaxValue
                    Case CrystalDecisions.Shared.ParameterValueKind.DateParameter,
                         CrystalDecisions.Shared.ParameterValueKind.DateTimeParameter,
                         CrystalDecisions.Shared.ParameterValueKind.TimeParameter
                        value2Set = New DateTime(2222, 1, 1)
                    Case CrystalDecisions.Shared.ParameterValueKind.BooleanParameter
                        value2Set = False
                    Case Else
                        value2Set = "ATNOVALUE"
                End Select

            End If

            ' TryParseToParamType converts the value to the Crystal field's value type; if
            ' conversion fails, the value is passed unconverted.
            If Not ParameterExtensions.TryParseToParamType(crPar.ParameterValueType, value2Set, parValue) Then parValue = value2Set

            rep.SetParameterValue(repPar.ParName, parValue)
        Next

        Return rep
    End Function

    Private Function GetTmpRep(ByVal reportFilePath As String) As ReportDocument

        ' The provider name and connection string come from the shared ReportServerDataSet
        ' instance, so every report opens against the same data source.
        Return CrReportHelper.OpenReport(reportFilePath,
                                         ReportServerDataSet.GetInstance.RepDataProviderName,
                                         ReportServerDataSet.GetInstance.RepDataConnectionString)

    End Function

    Private Function SetRepParValues(ByVal report As ReportDocument, crParamName As String, crParamValue As Object) As Boolean
        If report Is Nothing Then Return False

        For Each pf As ParameterField In report.ParameterFields
            ' Matching ignores case under the current culture and stops at the first matching
            ' field; a Guid value is passed as its string form.
            If String.Equals(crParamName, pf.Name, StringComparison.CurrentCultureIgnoreCase) Then
                If TypeOf crParamValue Is Guid Then
                    report.SetParameterValue(pf.Name, crParamValue.ToString())
                Else
                    report.SetParameterValue(pf.Name, crParamValue)
                End If

                Return True
            End If
        Next

        ' The warning is shown before False is returned, so callers only need to release the
        ' document.
        MessageBox.Show(String.Format("The parameter ""{0}"" value is missing.", crParamName), "Print report",
                          MessageBoxButton.OK, MessageBoxImage.Warning)
        Return False
    End Function

#End Region

#Region "Helpers"

    Private Function SetZeroMargin(printSettings As PrinterSettings) As PageSettings
        ' Returns a new PageSettings bound to the given printer; no margin value is set here.
        Return New PageSettings() With {.PrinterSettings = printSettings}
    End Function

    Private Sub DebugPageSettings(pageSettings As PageSettings)
    End Sub

    Private Sub DebugPageMargins(pageMargins As CrystalDecisions.Shared.PageMargins)
        ' Each margin is multiplied by Koef into millimetres, and the results stay local.
        Dim leftMargin As Decimal = pageMargins.leftMargin * Koef
        Dim topMargin As Decimal = pageMargins.topMargin * Koef
        Dim rightMargin As Decimal = pageMargins.rightMargin * Koef
        Dim bottomMargin As Decimal = pageMargins.bottomMargin * Koef
    End Sub

#End Region

#Region "Units Converter"
    ''' <summary>
    ''' Converts through millimetres: 100 hundredths give 25.4 mm, and 25.4 / 0.0175 = 1451.43,
    ''' which rounds up to 1452.
    ''' </summary>
    Private Function HundredthsOfInchToCRUnits(value As Decimal) As Integer
        Return MilimetersToCRUnit(HundredthsOfInchToMilimeters(value))
    End Function

    Private Function CRUnitsToHundredthsOfInch(value As Integer) As Integer
        ' Reverse route: 1452 units give 25.41 mm, and 25.41 * 0.03937 * 100 = 100.04, which
        ' rounds up to 101, so a round trip can grow by one.
        Return MilimetersToHundredthsOfInch(CRUnitsToMilimeters(value))
    End Function

    Private Function CRUnitsToMilimeters(value As Integer) As Decimal
        Return value * Koef
    End Function

    Private Function HundredthsOfInchToMilimeters(value As Single) As Decimal
        ' Rounds to the nearest value at four decimals; the upward rounding happens in the Ceiling
        ' converters.
        Return CDec(Math.Round(value / 100 * 25.4, 4))
        'We need to round up the number of mm, because we want to be sure that
        'we got the number of hundredths of inch sizes or more
    End Function

    Private Function MilimetersToCRUnit(value As Decimal) As Integer
        ' Math.Ceiling lifts any fractional Crystal unit count to the next whole number.
        Return Math.Ceiling(CDec(value / Koef))
    End Function

    Private Function MilimetersToHundredthsOfInch(value As Decimal) As Integer
        ' For example, 25.4 mm gives 99.9998 before Ceiling, which makes 100.
        Return Math.Ceiling(value * MilimeterToInch * 100)
    End Function
#End Region

End Module
