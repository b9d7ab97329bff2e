' Turns the report files named on a document's type into previews, PDF exports and printed output.
' FindFilePath resolves a report name against a machine-wide report folder first and its User
' subfolder second. The export and preview routines take an already resolved report, check the
' document and report, and then hand off to CrRepHelpers. Printing keeps state: StartPrinting
' stores the document, the user printer definitions and an optional fallback in module fields,
' then handles the original, copy 1, copy 2 and pay-slip reports in that order, each only when its
' name is set. For a multi-page report, PrintRepDoc can split the pages into ranges that are each
' sent with different printer settings.
Imports System.IO
Imports System.Drawing.Printing
Imports System.Windows
Imports Ixtelix.ReportServer
Imports Ixtelix.ReportServer.Api
Imports Ixtelix.ReportServer.UI
Imports Ixtelix.Windows.Tools
Imports Api.Invoice
Imports UI.Common

Public Module DocPreviewAndPrint

#Region "Helper"

    ''' <summary>
    ''' A fixed subfolder of the machine-wide CommonApplicationData folder, so it is the same for
    ''' every user account.
    ''' </summary>
    Private ReadOnly Property ReportFolderPath As String
        Get
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), _
                                "Ixtelix", _
                                "Gallanix", _
                                "Reports")
        End Get
    End Property

    ''' <summary>
    ''' The User subfolder below the base report folder. FindFilePath searches it only when the base
    ''' folder lacks the file.
    ''' </summary>
    Private ReadOnly Property UserReportFolderPath As String
        Get
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), _
                                "Ixtelix", _
                                "Gallanix", _
                                "Reports", "User")
        End Get
    End Property

    ''' <summary>
    ''' The base folder wins when both folders contain the name: for a file present in both, the
    ''' base path is returned. The result is Nothing when neither file exists, and every caller here
    ''' treats that as report not found. A rooted reportName makes Path.Combine return it unchanged
    ''' for both candidates, so it is checked exactly as given.
    ''' </summary>
    Public Function FindFilePath(reportName As String) As String
        'Try Base Folder
        Dim basePath = Path.Combine(ReportFolderPath, reportName)
        'Try User Folder
        Dim userPath = Path.Combine(UserReportFolderPath, reportName)
        If File.Exists(basePath) Then Return basePath
        If File.Exists(userPath) Then Return userPath
        Return Nothing
    End Function

#End Region 'Helper

#Region "Export PDF"

    ''' <summary>
    ''' The guards run in a fixed order. A missing document or doc type exits silently, while an
    ''' empty original report name and a Nothing report each show a message. The report argument is
    ''' only used once the doc type names an original report.
    ''' </summary>
    Friend Sub ExportToPdf(SelDoc As IDocHdr, report As Report, fileName As String)
        If SelDoc Is Nothing Then Exit Sub
        If SelDoc.DocType Is Nothing Then Exit Sub

        If String.IsNullOrWhiteSpace(SelDoc.DocType.ReportOri) Then
            MessageBox.Show(InvoiceStrings.MsgTextReportDocNotChosen, InvoiceStrings.MsgTitlePreview, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Exit Sub
        End If

        If report Is Nothing Then
            MessageBox.Show(GlobalStrings.MsgTextReportFileNotFound, InvoiceStrings.MsgTitlePreview, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Exit Sub
        End If

        CrRepHelpers.ExportRepToDisk(report, fileName)

    End Sub
    ''' <summary>
    ''' Uses the same guards as ExportToPdf, but every failure returns Nothing, so callers must
    ''' check the result before reading from the stream.
    ''' </summary>
    Public Function GetPdfStrem(SelDoc As IDocHdr, report As Report) As Stream
        If SelDoc Is Nothing Then Return Nothing
        If SelDoc.DocType Is Nothing Then Return Nothing

        If String.IsNullOrWhiteSpace(SelDoc.DocType.ReportOri) Then
            MessageBox.Show(InvoiceStrings.MsgTextReportDocNotChosen, InvoiceStrings.MsgTitlePreview, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return Nothing
        End If

        If report Is Nothing Then
            MessageBox.Show(GlobalStrings.MsgTextReportFileNotFound, InvoiceStrings.MsgTitlePreview, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return Nothing
        End If

        Return CrRepHelpers.GetRepAsStream(report)

    End Function

#End Region 'Export PDF

#Region "Vorschau"
    ''' <summary>
    ''' After the shared guards, applies the doc type's first-page printer definition to the report
    ''' before previewing, but only if such a definition is found.
    ''' </summary>
    Friend Sub PreviewRepDoc(SelDoc As IDocHdr, report As Report)
        If SelDoc Is Nothing Then Exit Sub
        If SelDoc.DocType Is Nothing Then Exit Sub

        If String.IsNullOrWhiteSpace(SelDoc.DocType.ReportOri) Then
            MessageBox.Show(InvoiceStrings.MsgTextReportDocNotChosen, InvoiceStrings.MsgTitlePreview, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Exit Sub
        End If

        If report Is Nothing Then
            MessageBox.Show(GlobalStrings.MsgTextReportFileNotFound, InvoiceStrings.MsgTitlePreview, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Exit Sub
        End If

        'Printer-Einstellung aus dem Manager auslesen
        Dim printerSettings As PrinterSettings = SelDoc.DocType.Manager.PrintDefsUsers.Find(SelDoc.DocType.PrintFPageKey.GetValueOrDefault())

        'Printer-Einstellung übergeben
        If Not printerSettings Is Nothing Then
            ' Only a found definition overrides the report's printer settings. An unset first-page
            ' key reaches Find as Guid.Empty. The list searched is the one on the doc type's
            ' manager, not the list StartPrinting receives.
            report.Manager.PrinterSettings = printerSettings
        End If

        CrRepHelpers.PreviewReport(report)

    End Sub
#End Region 'Vorschau

#Region "Printing"

    ''' <summary>
    ''' These module fields are shared by the Print helpers, so StartPrinting must set them before
    ''' any helper runs. They keep their values after it returns, and the next StartPrinting call
    ''' overwrites all three.
    ''' </summary>
    Private _selDoc As IDocHdr

    Private _printDefsUsers As PrintDefsUsers
    Private _fallbackPrinterSettings As PrinterSettings

    ''' <summary>
    ''' Exits without touching the stored state when the document or its type is missing. WithOutMsg
    ''' is passed to the original and both copies, where it suppresses only the missing-printer
    ''' prompt; the pay slip gets no flag. Omitting fallbackPrinterSettings stores Nothing, which
    ''' clears any fallback left by an earlier call.
    ''' </summary>
    Friend Sub StartPrinting(SelDoc As IDocHdr, PrintDefsUsers As PrintDefsUsers, Optional WithOutMsg As Boolean = False, Optional fallbackPrinterSettings As PrinterSettings = Nothing)
        If SelDoc Is Nothing OrElse SelDoc.DocType Is Nothing Then Exit Sub
        _printDefsUsers = PrintDefsUsers
        _fallbackPrinterSettings = fallbackPrinterSettings
        _selDoc = SelDoc
        'Original drucken
        If Not String.IsNullOrWhiteSpace(_selDoc.DocType.ReportOri) Then
            PrintRepOri(WithOutMsg)
        End If

        'Kopie 1 drucken
        If Not String.IsNullOrWhiteSpace(_selDoc.DocType.ReportCopy1) Then
            PrintRepCopy1(WithOutMsg)
        End If

        'Kopie 2 drucken
        If Not String.IsNullOrWhiteSpace(_selDoc.DocType.ReportCopy2) Then
            PrintRepCopy2(WithOutMsg)
        End If

        If Not String.IsNullOrWhiteSpace(_selDoc.DocType.ReportPaySlip) Then
            'PaySlip drucken
            PrintRepPaySlip()
        End If

    End Sub

    ''' <summary>
    ''' Shown whenever a named report file is found in neither folder, whatever the value of
    ''' WithOutMsg.
    ''' </summary>
    Private Sub RepForPrintWasNotFound()
        MessageBox.Show(GlobalStrings.MsgTextReportFileNotFound, InvoiceStrings.MsgTitlePrint, MessageBoxButton.OK, MessageBoxImage.Exclamation)
    End Sub

    ''' <summary>
    ''' Resolves the original report, reads its last page number and the doc type's four printer
    ''' keys for the original, then delegates to PrintRepDoc. A missing file shows a message. A
    ''' report the server can't find by path, or a negative last page number, ends the call
    ''' silently.
    ''' </summary>
    Private Sub PrintRepOri(Optional WithOutMsg As Boolean = False)
        If _selDoc Is Nothing Then Exit Sub

        Dim equalPages As Boolean = _selDoc.DocType.AllPageEqual
        'File
        Dim filePath As String = FindFilePath(_selDoc.DocType.ReportOri)
        If filePath Is Nothing Then
            RepForPrintWasNotFound()
            Exit Sub
        End If
        'Report
        Dim report As Report = _selDoc.DocType.Manager.Application.ReportServer.Reports.FindbyPath(filePath)
        If report Is Nothing Then Exit Sub

        Dim lastPageN = CrRepHelpers.GetLastPageNumber(report)
        If lastPageN < 0 Then Exit Sub

        ' Unset keys become Guid.Empty, and PrintDefsUsers.Find decides whether that matches
        ' anything.
        Dim pageFKey As Guid = _selDoc.DocType.PrintFPageKey.GetValueOrDefault()
        Dim pageMKey As Guid = _selDoc.DocType.PrintMPageKey.GetValueOrDefault()
        Dim pageLKey As Guid = _selDoc.DocType.PrintLPageKey.GetValueOrDefault()
        Dim pageSKey As Guid = _selDoc.DocType.PrintSPageKey.GetValueOrDefault()
        PrintRepDoc(equalPages, report, lastPageN, pageFKey, pageMKey, pageLKey, pageSKey, WithOutMsg)
    End Sub
    ''' <summary>
    ''' Follows the same flow as PrintRepOri, but reads the Copy1 report name, the Copy1 equal-pages
    ''' flag and the Copy1 keys.
    ''' </summary>
    Private Sub PrintRepCopy1(Optional WithOutMsg As Boolean = False)
        If _selDoc Is Nothing Then Exit Sub

        Dim equalPages As Boolean = _selDoc.DocType.AllPageEqualCopy1
        'File
        Dim filePath As String = FindFilePath(_selDoc.DocType.ReportCopy1)
        If filePath Is Nothing Then
            RepForPrintWasNotFound()
            Exit Sub
        End If
        'Report
        Dim report As Report = _selDoc.DocType.Manager.Application.ReportServer.Reports.FindbyPath(filePath)
        If report Is Nothing Then Exit Sub

        Dim lastPageN = CrRepHelpers.GetLastPageNumber(report)
        If lastPageN < 0 Then Exit Sub

        Dim pageFKey As Guid = _selDoc.DocType.PrintFPageCopy1Key.GetValueOrDefault()
        Dim pageMKey As Guid = _selDoc.DocType.PrintMPageCopy1Key.GetValueOrDefault()
        Dim pageLKey As Guid = _selDoc.DocType.PrintLPageCopy1Key.GetValueOrDefault()
        Dim pageSKey As Guid = _selDoc.DocType.PrintSPageCopy1Key.GetValueOrDefault()
        PrintRepDoc(equalPages, report, lastPageN, pageFKey, pageMKey, pageLKey, pageSKey, WithOutMsg)
    End Sub
    ''' <summary>
    ''' Follows the same flow as PrintRepOri, but reads the Copy2 report name, the Copy2 equal-pages
    ''' flag and the Copy2 keys.
    ''' </summary>
    Private Sub PrintRepCopy2(Optional WithOutMsg As Boolean = False)
        If _selDoc Is Nothing Then Exit Sub

        Dim equalPages As Boolean = _selDoc.DocType.AllPageEqualCopy2
        'File
        Dim filePath As String = FindFilePath(_selDoc.DocType.ReportCopy2)
        If filePath Is Nothing Then
            RepForPrintWasNotFound()
            Exit Sub
        End If
        'Report
        Dim report As Report = _selDoc.DocType.Manager.Application.ReportServer.Reports.FindbyPath(filePath)
        If report Is Nothing Then Exit Sub

        Dim lastPageN = CrRepHelpers.GetLastPageNumber(report)
        If lastPageN < 0 Then Exit Sub

        Dim pageFKey As Guid = _selDoc.DocType.PrintFPageCopy2Key.GetValueOrDefault()
        Dim pageMKey As Guid = _selDoc.DocType.PrintMPageCopy2Key.GetValueOrDefault()
        Dim pageLKey As Guid = _selDoc.DocType.PrintLPageCopy2Key.GetValueOrDefault()
        Dim pageSKey As Guid = _selDoc.DocType.PrintSPageCopy2Key.GetValueOrDefault()
        PrintRepDoc(equalPages, report, lastPageN, pageFKey, pageMKey, pageLKey, pageSKey, WithOutMsg)
    End Sub
    ''' <summary>
    ''' Resolves the pay-slip report the same way as the others, showing the not-found message when
    ''' neither folder has the file, and then reads its last page number.
    ''' </summary>
    Private Sub PrintRepPaySlip()
        If _selDoc Is Nothing Then Exit Sub

        'File
        Dim filePath As String = FindFilePath(_selDoc.DocType.ReportPaySlip)
        If filePath Is Nothing Then
            RepForPrintWasNotFound()
            Exit Sub
        End If
        'Report
        Dim report As Report = _selDoc.DocType.Manager.Application.ReportServer.Reports.FindbyPath(filePath)
        If report Is Nothing Then Exit Sub

        CrRepHelpers.GetLastPageNumber(report)
    End Sub

    ''' <summary>
    ''' Looks up four printer settings in _printDefsUsers, one per key. Nothing is printed unless
    ''' printerSettingsF ends up set, whether from the lookup, the fallback or the user's dialog
    ''' choice. The other three settings only decide which page ranges are printed and with what.
    ''' </summary>
    Private Sub PrintRepDoc(equalPages As Boolean, report As Report, lastPageN As Integer, printPageFKey As Guid, printPageMKey As Guid, printPageLKey As Guid, printPageSKey As Guid, Optional WithOutMsg As Boolean = False)
        Dim printerSettingsF As PrinterSettings = _printDefsUsers.Find(printPageFKey)
        Dim printerSettingsM As PrinterSettings = _printDefsUsers.Find(printPageMKey)
        Dim printerSettingsL As PrinterSettings = _printDefsUsers.Find(printPageLKey)
        Dim printerSettingsS As PrinterSettings = _printDefsUsers.Find(printPageSKey)

        ' A missing printerSettingsF is first replaced by the fallback. Without a fallback,
        ' WithOutMsg ends the call silently; otherwise the user is asked and, on Yes, picks a
        ' printer. That choice stays local to this call, so the next report in StartPrinting asks
        ' again.
        If printerSettingsF Is Nothing Then
            If _fallbackPrinterSettings IsNot Nothing Then
                printerSettingsF = _fallbackPrinterSettings
            Else
                If WithOutMsg = True Then
                    Exit Sub
                End If
                If MessageBox.Show(InvoiceStrings.PrinterSettingsIsNotSet, InvoiceStrings.InvoiceWindowTitle, MessageBoxButton.YesNo, MessageBoxImage.Error) = MessageBoxResult.Yes Then
                    printerSettingsF = SelectPrinterSettings()
                End If
            End If
        End If

        If Not printerSettingsF Is Nothing Then
            SetBusyState()

            ' With equalPages the whole job uses printerSettingsF alone, taking the page range
            ' from its own FromPage and ToPage.
            If equalPages Then
                If Not printerSettingsF Is Nothing Then
                    CrRepHelpers.Print(report, printerSettingsF, printerSettingsF.FromPage, printerSettingsF.ToPage)
                End If
            ElseIf lastPageN = 1 Then
                'Einseitiges Dokument nur einmal drucken: mit den Einstellungen für Einzelseite, sonst der ersten Seite
                CrRepHelpers.Print(report, If(printerSettingsS, printerSettingsF), 1, 1)
            Else
                ' This is the first range of a multi-page document, printed with printerSettingsF.
                ' When printerSettingsM exists it prints only page 1. Otherwise the range ends at
                ' lastPageN minus one for each of printerSettingsL and printerSettingsS that is
                ' set. Example with lastPageN = 5: both set gives pages 1 to 3, exactly one set
                ' gives 1 to 4, and neither gives 1 to 5.
                If Not printerSettingsF Is Nothing Then
                    If Not printerSettingsM Is Nothing Then
                        'Falls die Druckeinstellungen im DocType für die Mittleren Seiten und die Printerdefaults für erste Seite gleich sind
                        CrRepHelpers.Print(report, printerSettingsF, 1, 1)
                    ElseIf Not printerSettingsS Is Nothing AndAlso Not printerSettingsL Is Nothing Then
                        'Falls Letzte Seite und Sonder Drucken mit Einstellungen belegt sind
                        CrRepHelpers.Print(report, printerSettingsF, 1, lastPageN - 2)
                    ElseIf (printerSettingsS IsNot Nothing AndAlso printerSettingsL Is Nothing) Or (printerSettingsS Is Nothing AndAlso printerSettingsL IsNot Nothing) Then
                        'Falls genau je nach dem Sonderdruck oder letzte Seite Belegt ist
                        CrRepHelpers.Print(report, printerSettingsF, 1, lastPageN - 1)
                    ElseIf printerSettingsS Is Nothing AndAlso printerSettingsL Is Nothing Then
                        'Falls Sonderdrucken und Letzte Seite nicht definiert sind 
                        CrRepHelpers.Print(report, printerSettingsF, 1, lastPageN)
                    End If
                End If

                ' printerSettingsM takes over from page 2 and stops short of the pages taken by
                ' printerSettingsL and printerSettingsS in the same way. Example with lastPageN =
                ' 5 and all four set: F prints page 1, M prints pages 2 to 3, L prints page 4 and
                ' S prints page 5.
                If Not printerSettingsM Is Nothing Then
                    If Not printerSettingsF Is Nothing Then
                        If Not printerSettingsS Is Nothing AndAlso Not printerSettingsL Is Nothing Then
                            'Falls Sonderdrucken und Letzte Seite mit Einstellungen belegt sind (Ausser die erste Seite)
                            CrRepHelpers.Print(report, printerSettingsM, 2, lastPageN - 2)
                        ElseIf (printerSettingsS IsNot Nothing AndAlso printerSettingsL Is Nothing) Or (printerSettingsS Is Nothing AndAlso printerSettingsL IsNot Nothing) Then
                            'Falls genau je nach dem Sonderdruck oder letzte Seite Belegt ist
                            CrRepHelpers.Print(report, printerSettingsM, 2, lastPageN - 1)
                        ElseIf printerSettingsS Is Nothing AndAlso printerSettingsL Is Nothing Then
                            'Falls Sonderdrucken und Letzte Seite nicht definiert sind (Ausser die erste Seite)
                            CrRepHelpers.Print(report, printerSettingsM, 2, lastPageN)
                        End If
                    Else
                        If Not printerSettingsS Is Nothing AndAlso Not printerSettingsL Is Nothing Then
                            'Falls Sonderdrucken und Letzte Seite mit Einstellungen belegt sind
                            CrRepHelpers.Print(report, printerSettingsM, 1, lastPageN - 2)
                        ElseIf (printerSettingsS IsNot Nothing AndAlso printerSettingsL Is Nothing) Or (printerSettingsS Is Nothing AndAlso printerSettingsL IsNot Nothing) Then
                            'Falls genau je nach dem Sonderdruck oder letzte Seite Belegt ist
                            CrRepHelpers.Print(report, printerSettingsM, 1, lastPageN - 1)
                        ElseIf printerSettingsS Is Nothing AndAlso printerSettingsL Is Nothing Then
                            'Falls Sonderdrucken und Letzte Seite nicht definiert sind
                            CrRepHelpers.Print(report, printerSettingsM, 1, lastPageN)
                        End If
                    End If
                End If

                ' printerSettingsL gets the second-to-last page when printerSettingsS is set,
                ' because S always takes the final page; otherwise L gets the final page itself.
                If Not printerSettingsL Is Nothing Then
                    If Not printerSettingsS Is Nothing Then
                        CrRepHelpers.Print(report, printerSettingsL, lastPageN - 1, lastPageN - 1)
                    ElseIf printerSettingsS Is Nothing Then
                        CrRepHelpers.Print(report, printerSettingsL, lastPageN, lastPageN)
                    End If
                End If

                ' printerSettingsS prints only the final page.
                If Not printerSettingsS Is Nothing Then
                    CrRepHelpers.Print(report, printerSettingsS, lastPageN, lastPageN)
                End If
            End If
        End If

    End Sub

#End Region 'Printing

#Region "Printer Selection"

    ''' <summary>
    ''' Shows the WinForms print dialog with the selection, page-range and current-page options
    ''' disabled, starting from a new PrinterSettings. It returns Nothing for any result other than
    ''' OK, and also, after showing a message, when the chosen printer reports IsValid as False.
    ''' Otherwise it returns the dialog's settings, which PrintRepDoc then uses as printerSettingsF.
    ''' </summary>
    Friend Function SelectPrinterSettings() As PrinterSettings

        Using PrintSel As New Forms.PrintDialog
            PrintSel.UseEXDialog = True
            PrintSel.AllowSelection = False
            PrintSel.AllowSomePages = False
            PrintSel.AllowCurrentPage = False
            PrintSel.PrinterSettings = New PrinterSettings()
            If PrintSel.ShowDialog <> Forms.DialogResult.OK Then
                Return Nothing
            End If
            If Not PrintSel.PrinterSettings.IsValid Then
                MessageBox.Show("Der ausgewählte Drucker ist nicht verfügbar.", InvoiceStrings.InvoiceWindowTitle, MessageBoxButton.OK, MessageBoxImage.Error)
                Return Nothing

            End If
            Return PrintSel.PrinterSettings
        End Using


    End Function

#End Region 'Printer Selection

End Module
