' Sends invoice documents by e-mail as PDF attachments, one message per document header, and
' records the run in a database protocol. A caller first calls StartMailing with a progress sink
' and the document list; it loads the SMTP settings, opens a new protocol and runs SendEmails on a
' thread-pool task, which finds the report file, renders a PDF for each document, builds a subject
' and body in the document's language, sends, and marks the document as mailed. SaveProtocol is
' meant to follow, because it reads the duration and description that StartMailing fills.
' CancelProcess signals the token source that the sending loop checks between documents, and
' progress and log text reach the caller through the shared progress field. SMTPTest builds the
' same message without attachment and sends it to one given address.
Imports System.Text
Imports System.Threading
Imports System.Windows
Imports Api.TechnicalData
Imports Ixtelix.Tasks
Imports System.Net.Mail
Imports Ixtelix.EMailUtility
Imports Ixtelix.ReportServer.Api
Imports Ixtelix.ReportServer.UI
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Collections.ObjectModel

Public Class InvEMailingManager

    ''' <summary>
    ''' Protocol name given to InitNewProtocol after DBLogger.AddDateToProtName has added the date
    ''' to it.
    ''' </summary>
    Private Const PROTOCOL_NAME As String = "Rechnungsversand per E-Mail"

    Sub New(invoiceRunInfo As InvoiceRunInfo)
        _InvoiceRunInfo = invoiceRunInfo
    End Sub

    Private _InvoiceRunInfo As InvoiceRunInfo

    Public ReadOnly Property InvoiceRunInfo As InvoiceRunInfo
        Get
            Return _InvoiceRunInfo
        End Get
    End Property

    Private _AppSettingsManager As AppSettings.AppSettingsManager
    Public ReadOnly Property AppSettingsManager As AppSettings.AppSettingsManager
        Get
            If (_AppSettingsManager Is Nothing) Then
                ' Resolved lazily from the run's application; if TryCast finds another type the
                ' field stays Nothing and the lookup is repeated on the next access.
                _AppSettingsManager = TryCast(InvoiceRunInfo.InvRun.Manager.Application.AppSettingsManager, AppSettings.AppSettingsManager)
            End If
            Return _AppSettingsManager
        End Get
    End Property


    Private _TechnicalDataManager As TechnicalDataManager
    Private ReadOnly Property TechnicalDataManager As TechnicalDataManager
        Get
            If (IsNothing(_TechnicalDataManager)) Then
                _TechnicalDataManager = TryCast(InvoiceRunInfo.InvRun.Manager.Application.TechnicalDataManager, TechnicalDataManager)
            End If
            Return _TechnicalDataManager
        End Get
    End Property


    Private _log As DBLogger
    ''' <summary>
    ''' The first access takes the shared DBLogger.Log, sets the Info level and subscribes
    ''' Log_TextWrited, so every written log line is also forwarded as a progress message; caching
    ''' in _log keeps the handler from being added twice by this instance.
    ''' </summary>
    Public ReadOnly Property Log As DBLogger
        Get
            If (IsNothing(_log)) Then
                _log = DBLogger.Log
                _log.WriteLogLevel = Ixtelix.Core.Logging.LogLevel.Info
                AddHandler _log.TextWrited, AddressOf Log_TextWrited
            End If
            Return _log
        End Get
    End Property

    ''' <summary>
    ''' Text collected during a run and stored as the protocol description in SaveProtocol;
    ''' StartMailing clears it at the start of each run.
    ''' </summary>
    Friend ReadOnly Property LogDescription As New StringBuilder

    Private ReadOnly Property ReportFolderPath As String
        Get
            ' Reports are searched here first and then in the User subfolder, both under the
            ' machine-wide common application data folder.
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Ixtelix", "Gallanix", "Reports")
        End Get
    End Property

    Private ReadOnly Property UserReportFolderPath As String
        Get
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Ixtelix", "Gallanix", "Reports", "User")
        End Get
    End Property


    ''' <summary>
    ''' Message of the last failure; SendEmails resets it to empty as soon as at least one mail has
    ''' been sent.
    ''' </summary>
    Private _errMsg As String = ""
    Public ReadOnly Property ErrMsg As String
        Get
            Return _errMsg
        End Get
    End Property

#Region "InvoiceToFile"

    ''' <summary>
    ''' Every document is rendered with the report of the first item's document type; an empty list
    ''' throws from First, and StartMailing catches that and returns False.
    ''' </summary>
    Private Function SendEmails(ByRef docHdrList As ObservableCollection(Of DocHdr)) As Boolean
        Dim emailManager As EmailManager = EmailManager.Instance
        Dim reportName As String = docHdrList.First.DocType.ReportOri
        Dim reportPath As String = FindFilePath(reportName)
        If (String.IsNullOrWhiteSpace(reportPath)) Then
            Log.[Error]("Report File Path Was not found")
            _errMsg = "Report File Path Was not found"
            Return False
        End If
        ' The report is resolved by its full path through the report server; Nothing means no
        ' report instance could be obtained, and nothing is sent.
        Dim rpt As Ixtelix.ReportServer.Api.Report = AppSettingsManager.Application.ReportServer.Reports.FindbyPath(reportPath)
        If (IsNothing(rpt)) Then
            Log.[Error]("Couldn't Creat an Instance Of Report")
            _errMsg = "Couldn't Creat an Instance Of Report"
            Return False
        End If
        ' The progress maximum is the document count; each document is then reported twice with
        ' the same value, once while the PDF is prepared and once while it is sent.
        Report(value:=0, maximum:=docHdrList.Count)
        Dim count As Integer = 0
        Dim NbOfEmailSent As Integer = 0
        For Each docHdr As DocHdr In docHdrList
            ' Cancellation is checked only before each document, so a send already running
            ' finishes and the function returns a result based on the mails sent so far.
            If (cts IsNot Nothing AndAlso cts.IsCancellationRequested) Then Exit For
            count += 1
            Report(value:=count, progressText:=CreateProgressText(docHdr.InvNbr, count, docHdrList.Count, False))
            ' Documents without an address are skipped and not counted as sent, but count has
            ' already advanced so the progress stays in step with the list.
            If (String.IsNullOrEmpty(docHdr.InvoiceMailAdress)) Then
                Log.Warning($"Invoice Number : {docHdr.InvNbr} doesn't have an Invoicing Email Address")
                Continue For
            End If
            ' The QR reference is updated and the ActDocument report variable is set to this
            ' document's key before GetRepAsStream runs, so the rendered PDF shows this document
            ' and not the previous one.
            QrReferenceExtension.UpdateQrReference(docHdr)
            AppSettingsManager.Application.ReportServer.Variables.Update(RptVariables.ActDocument, docHdr.Key)
            Dim stream As Stream = CrRepHelpers.GetRepAsStream(rpt)
            If (IsNothing(stream)) Then
                Log.Warning($"Couldn't Creat An Invoice PDF File to the EmailAddress : {docHdr.InvoiceMailAdress} with the invoice number : {docHdr.InvNbr}" & "E-Mail Is Not Sent!")
                Continue For
            End If
            Report(value:=count, progressText:=CreateProgressText(docHdr.InvNbr, count, docHdrList.Count, True))
            Dim Message As New MailMessage With {.IsBodyHtml = True}
            Dim EmailFooterPart1 As String
            Dim EmailTexterX As String
            Dim EmailFooterPart2 As String
            Dim EmailFooterPart3 As String
            Dim DocumentNameTxtX As String
            ' Recipients come from the InvoiceMailAdresses list, while the empty check above and
            ' the log lines use the single InvoiceMailAdress.
            For Each address As String In docHdr.InvoiceMailAdresses
                Message.[To].Add(address)
            Next

            Select Case docHdr.LanguageCode
                Case "D"
                    Message.Subject = docHdr.DocType.EmailSubjectD
                    EmailTexterX = docHdr.DocType.EmailTextD
                    EmailFooterPart1 = ""
                    EmailFooterPart2 = ""
                    EmailFooterPart3 = ""
                    DocumentNameTxtX = docHdr.DocType.DocNameTxtD
                Case "F"
                    Message.Subject = docHdr.DocType.EmailSubjectF
                    EmailTexterX = docHdr.DocType.EmailTextF
                    EmailFooterPart1 = ""
                    EmailFooterPart2 = ""
                    EmailFooterPart3 = ""
                    DocumentNameTxtX = docHdr.DocType.DocNameTxtF
                Case "I"
                    Message.Subject = docHdr.DocType.EmailSubjectI
                    EmailTexterX = docHdr.DocType.EmailTextI
                    EmailFooterPart1 = ""
                    EmailFooterPart2 = ""
                    EmailFooterPart3 = ""
                    DocumentNameTxtX = docHdr.DocType.DocNameTxtI
                Case "E"
                    Message.Subject = docHdr.DocType.EmailSubjectE
                    EmailTexterX = docHdr.DocType.EmailTextE
                    EmailFooterPart1 = ""
                    EmailFooterPart2 = ""
                    EmailFooterPart3 = ""
                    DocumentNameTxtX = docHdr.DocType.DocNameTxtE
                Case Else
                    Message.Subject = docHdr.DocType.EmailSubjectD
                    EmailTexterX = docHdr.DocType.EmailTextD
                    EmailFooterPart1 = ""
                    EmailFooterPart2 = ""
                    EmailFooterPart3 = ""
                    DocumentNameTxtX = docHdr.DocType.DocNameTxtD
            End Select
            ' Falls back to the document number when the invoice number is blank; for example with
            ' InvNbr empty and DocNr 4711 the subject gets " 4711" appended and the attachment is
            ' named DocNameTxt_4711.pdf.
            Dim InvoiceNr As String = docHdr.InvNbr
            If (String.IsNullOrWhiteSpace(InvoiceNr)) Then
                InvoiceNr = docHdr.DocNr
            End If
            Message.Subject &= $" {InvoiceNr}"
            ' The four parts are joined with newlines and converted from RTF to HTML, which
            ' matches IsBodyHtml set on the message.
            Dim messageBody As String = $"{EmailFooterPart1}{vbNewLine}{EmailTexterX}{vbNewLine}{EmailFooterPart2}{vbNewLine}{EmailFooterPart3}"
            Message.Body = Ixtelix.EMailUtility.EmailManager.RtfToHtml(messageBody)
            Message.Attachments.Add(New Attachment(stream, $"{DocumentNameTxtX}_{InvoiceNr}.pdf"))
            ' Only on success is the counter raised, the document flagged InvoiceisMailed and
            ' saved with Save(False); on failure the email manager's error text is added to the
            ' warning and the flag is left unchanged.
            If (emailManager.SMTPSend(Message, SMTPSettings)) Then
                NbOfEmailSent += 1
                Log.Info($"Email {count} Has Been Sent to the Email Address : {docHdr.InvoiceMailAdress} with the invoice Number : {docHdr.InvNbr}")
                docHdr.InvoiceisMailed = True
                docHdr.Save(False)
            Else
                Log.Warning($"Could Not Send An email to {docHdr.InvoiceMailAdress} with the invoice number : {docHdr.InvNbr}{vbCrLf}" & emailManager.ErrorMsg)
            End If
            ' Disposing the message also disposes its attachments and with them the PDF stream of
            ' this iteration.
            Message.Dispose()
        Next
        ' One sent mail is enough for True; for example 10 documents with 9 skipped and 1 sent
        ' return True with an empty ErrMsg, while none sent copies whatever error text the email
        ' manager last recorded.
        If (NbOfEmailSent > 0) Then
            _errMsg = ""
            Return True
        Else
            _errMsg = emailManager.ErrorMsg
            Return False
        End If
    End Function

#End Region

#Region "Cancel"

    ''' <summary>
    ''' Created anew by StartMailing for each run; before the first run CancelProcess does nothing.
    ''' </summary>
    Private cts As CancellationTokenSource

    ''' <summary>
    ''' Switches the progress display to indeterminate before signalling, so the caller sees the
    ''' cancel while the current document completes.
    ''' </summary>
    Public Sub CancelProcess()
        If (cts IsNot Nothing) Then
            Log.Warning("Wägedaten Import wird abgebrochen...")
            Report(progressText:="Wägedaten Import wird abgebrochen...", isIndeterminate:=True)
            cts.Cancel()
        End If
    End Sub


    ''' <summary>
    ''' Progress sink stored by StartMailing; Report ignores calls while it is Nothing, so SMTPTest
    ''' before any run reports no progress.
    ''' </summary>
    Private progress As IProgress(Of ProgressInfo)
#End Region
    ''' <summary>
    ''' Does nothing for a Nothing invoice; otherwise reloads the SMTP settings, builds the subject
    ''' and body as SendEmails does for the invoice's language, sends without attachment and shows
    ''' success, the email manager's error or any exception in a message box.
    ''' </summary>
    Public Sub SMTPTest(ByVal destinataryEmail As String, ByVal invoice As DocHdr)
        If invoice IsNot Nothing Then

            InitSenderParams()

            Try
                Dim emailManager As EmailManager = EmailManager.Instance

                Dim Message As New MailMessage With {.IsBodyHtml = True}
                Message.[To].Add(destinataryEmail)

                Dim EmailFooterPart1 As String
                Dim EmailTexterX As String
                Dim EmailFooterPart2 As String
                Dim EmailFooterPart3 As String
                Select Case invoice.LanguageCode
                    Case "D"
                        Message.Subject = invoice.DocType.EmailSubjectD
                        EmailTexterX = invoice.DocType.EmailTextD
                        EmailFooterPart1 = ""
                        EmailFooterPart2 = ""
                        EmailFooterPart3 = ""
                    Case "F"
                        Message.Subject = invoice.DocType.EmailSubjectF
                        EmailTexterX = invoice.DocType.EmailTextF
                        EmailFooterPart1 = ""
                        EmailFooterPart2 = ""
                        EmailFooterPart3 = ""
                    Case "I"
                        Message.Subject = invoice.DocType.EmailSubjectI
                        EmailTexterX = invoice.DocType.EmailTextI
                        EmailFooterPart1 = ""
                        EmailFooterPart2 = ""
                        EmailFooterPart3 = ""
                    Case "E"
                        Message.Subject = invoice.DocType.EmailSubjectE
                        EmailTexterX = invoice.DocType.EmailTextE
                        EmailFooterPart1 = ""
                        EmailFooterPart2 = ""
                        EmailFooterPart3 = ""
                    Case Else
                        Message.Subject = invoice.DocType.EmailSubjectD
                        EmailTexterX = invoice.DocType.EmailTextD
                        EmailFooterPart1 = ""
                        EmailFooterPart2 = ""
                        EmailFooterPart3 = ""
                End Select
                Dim InvoiceNr As String = invoice.InvNbr
                If (String.IsNullOrWhiteSpace(InvoiceNr)) Then
                    InvoiceNr = invoice.DocNr
                End If
                Message.Subject &= $" {InvoiceNr}"
                Dim messageBody As String = $"{EmailFooterPart1}{vbNewLine}{EmailTexterX}{vbNewLine}{EmailFooterPart2}{vbNewLine}{EmailFooterPart3}"
                Message.Body = Ixtelix.EMailUtility.EmailManager.RtfToHtml(messageBody)

                If (emailManager.SMTPSend(Message, SMTPSettings)) Then
                    MessageBox.Show("Der Testversand an Ihre eigene Adresse war erfolgreich", "Versandtest", MessageBoxButton.OK, MessageBoxImage.Information)
                Else
                    MessageBox.Show(emailManager.ErrorMsg, "Versandtest", MessageBoxButton.OK, MessageBoxImage.Error)
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Versandtest", MessageBoxButton.OK, MessageBoxImage.Error)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The order matters: the progress sink is stored, the protocol opened and the description
    ''' cleared before logging, and InitSenderParams must run before SMTPSettings is logged and used
    ''' by SendEmails.
    ''' </summary>
    Public Async Function StartMailing(ByVal progress As IProgress(Of ProgressInfo), ByVal DocHdrsInfoList As ObservableCollection(Of DocHdr)) As Task(Of Boolean)
        Me.progress = progress
        Dim sendingSuccess As Boolean
        Dim sendingStartTime As DateTime = DateTime.Now
        Log.InitNewProtocol(TechnicalDataManager, ProtcolTypeCode.InvoiceEMailing, DBLogger.AddDateToProtName(PROTOCOL_NAME), "")
        LogDescription.Clear()
        InitSenderParams()

        Log.Info(InvoiceGeneratorStrings.LogEmailSendingInitiatedBy)
        LogDescription.AppendLine(InvoiceGeneratorStrings.LogEmailSendingInitiatedBy)
        Log.Info(String.Format(InvoiceGeneratorStrings.LogStartTime, sendingStartTime))
        LogDescription.AppendLine(String.Format(InvoiceGeneratorStrings.LogStartTime, sendingStartTime))

        ' The password is never written to the log; it appears as five asterisks when set and as
        ' empty text otherwise.
        Dim connexcionInfo As String = $"Host : {SMTPSettings.Host}{vbNewLine} Port : {SMTPSettings.Port}{vbNewLine} Sender : {SMTPSettings.SenderAddress}{vbNewLine} login : {SMTPSettings.Login}{vbNewLine} Password : {IIf(String.IsNullOrWhiteSpace(SMTPSettings.Password), "", "*****")}" & vbCrLf

        Log.Info(connexcionInfo)

        Log.Info($"Invoice run : {InvoiceRunInfo.InvRun.RunNr}")
        ' This count is only logged; SendEmails processes every item of the list whether or not
        ' IsEmailSendSelected is set.
        Log.Info($"Number Of Addresses with Email true : {DocHdrsInfoList.Where(Function(itm) itm.IsEmailSendSelected).Count}")
        Log.Info("E-MailVersand gestartet... ")
        Try
            cts = New CancellationTokenSource
            ' If the token is already cancelled before the task starts, the await throws, the
            ' Catch below records the exception and the result is False.
            sendingSuccess = Await Task.Run(Function()
                                                Return SendEmails(DocHdrsInfoList)
                                            End Function, cts.Token)
        Catch ex As Exception
            sendingSuccess = False
            Log.Fatal(ex)
            _errMsg = ex.Message
        Finally
            Dim sendingEndTime As DateTime = DateTime.Now
            ' Set in Finally so SaveProtocol has a duration even after a failure; DateDiff in
            ' seconds counts whole second boundaries between start and end.
            duration = CInt(DateDiff(DateInterval.Second, sendingStartTime, sendingEndTime))
        End Try
        Return sendingSuccess
    End Function
    Private duration As Integer

    ''' <summary>
    ''' Does nothing if the logger was never created; otherwise appends duration and end time to log
    ''' and description, reports an indeterminate state with the cancel button disabled and awaits
    ''' the protocol save.
    ''' </summary>
    Public Async Function SaveProtocol() As Task
        If IsNothing(_log) Then
        Else
            Dim endTime As DateTime = DateTime.Now
            Log.Info("Dauer in Sekunden: " & duration.ToString)
            LogDescription.AppendLine("Dauer in Sekunden: " & duration.ToString)
            Log.InfoFormat(InvoiceGeneratorStrings.LogEnded, endTime.ToString("G"))
            LogDescription.AppendFormat(InvoiceGeneratorStrings.LogEnded, endTime.ToString("G"))
            Log.Description = LogDescription.ToString
            Report("Protokoll wird gespeichert...", Nothing, Nothing, Nothing, Nothing, True, True)
            Await Log.SaveProtocolAsync("", "")
            Report(InvoiceGeneratorStrings.MsgEndOfSendingInv, Nothing, Nothing, Nothing, Nothing, True, True)
        End If
    End Function

    ''' <summary>
    ''' Returns False when any of the five sender settings is missing, meaning a Nothing string or a
    ''' port of -1; empty strings pass because only Nothing is checked.
    ''' </summary>
    Public Function CheckSysParams() As Boolean
        Dim EMailSenderAddress As String = Api.AppSettings.AppSettingsHelper.GetEMailSenderAddress(AppSettingsManager)
        If IsNothing(EMailSenderAddress) Then
            Return False
        End If
        Dim EMailSenderHost As String = Api.AppSettings.AppSettingsHelper.GetEMailSenderHost(AppSettingsManager)
        If IsNothing(EMailSenderHost) Then
            Return False
        End If
        Dim EMailSenderPort As Integer = Api.AppSettings.AppSettingsHelper.GetEMailSenderPort(AppSettingsManager)
        If EMailSenderPort = -1 Then
            Return False
        End If

        Dim EMailSenderUser As String = Api.AppSettings.AppSettingsHelper.GetEMailSenderUser(AppSettingsManager)
        If IsNothing(EMailSenderUser) Then
            Return False
        End If

        Dim EMailSenderPassword As String = Api.AppSettings.AppSettingsHelper.GetEMailSenderPassword(AppSettingsManager)
        If IsNothing(EMailSenderPassword) Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Reads the same five settings as CheckSysParams without checking them and replaces
    ''' SMTPSettings, so each send uses the values current at that moment.
    ''' </summary>
    Private Sub InitSenderParams()
        Dim EMailSenderAddress As String = Api.AppSettings.AppSettingsHelper.GetEMailSenderAddress(AppSettingsManager)
        Dim EMailSenderHost As String = Api.AppSettings.AppSettingsHelper.GetEMailSenderHost(AppSettingsManager)
        Dim EMailSenderPort As Integer = Api.AppSettings.AppSettingsHelper.GetEMailSenderPort(AppSettingsManager)
        Dim EMailSenderUser As String = Api.AppSettings.AppSettingsHelper.GetEMailSenderUser(AppSettingsManager)
        Dim EMailSenderPassword As String = Api.AppSettings.AppSettingsHelper.GetEMailSenderPassword(AppSettingsManager)
        SMTPSettings = New SMTPSettings(EMailSenderAddress, EMailSenderHost, EMailSenderPort, EMailSenderUser, EMailSenderPassword, True)
    End Sub

    Private SMTPSettings As SMTPSettings

    ''' <summary>
    ''' Finds a file in report folder or user report Folder
    ''' </summary>
    ''' <param name="reportName">The name of the file including the extension</param>
    ''' <returns>the path of file if found</returns>
    Private Function FindFilePath(ByVal reportName As String) As String
        Dim reportFilePath As String = Path.Combine(ReportFolderPath, reportName)
        Dim userReportFilePath As String = Path.Combine(UserReportFolderPath, reportName)
        ' When both folders hold a file with the name, the one in the main report folder wins;
        ' Nothing is returned when neither has it.
        If (File.Exists(reportFilePath)) Then
            Return reportFilePath
        ElseIf (File.Exists(userReportFilePath)) Then
            Return userReportFilePath
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Forwards its arguments unchanged into a ProgressInfo; the defaults of -1 and Nothing are
    ''' passed on as they are.
    ''' </summary>
    Private Sub Report(Optional message As String = Nothing, Optional value As Double = -1, Optional progressText As String = Nothing, Optional maximum As Double = -1, Optional minimum As Double = -1, Optional isIndeterminate As Boolean = False, Optional cancelBtnIsDisabled As Boolean = False)
        If (progress Is Nothing) Then
        Else
            progress.Report(New ProgressInfo(message, value, progressText, maximum, minimum, isIndeterminate, cancelBtnIsDisabled))
        End If
    End Sub

    ''' <summary>
    ''' For example invoice R-100 as the third of ten documents gives "Dokument R-100 wird
    ''' aufbereitet 3 von 10" while preparing and the wird gesendet form while sending.
    ''' </summary>
    Private Shared Function CreateProgressText(invNbr As String, count As Integer, maximum As Integer, isSending As Boolean) As String
        Dim progressText As New StringBuilder
        If (Not isSending) Then
            progressText.AppendFormat("Dokument {0} wird aufbereitet {1} von {2}", invNbr, count, maximum)
        Else
            progressText.AppendFormat("Dokument {0} wird gesendet {1} von {2}", invNbr, count, maximum)
        End If
        Return progressText.ToString()
    End Function

    ''' <summary>
    ''' Forwards every text written to the logger as the progress message, so the caller sees the
    ''' log lines live.
    ''' </summary>
    Private Sub Log_TextWrited(sender As Object, e As Ixtelix.Core.Logging.TextWritedEventArgs)
        Report(e.Text)
    End Sub


    ''' <summary>
    ''' Saves the image in the given format into a memory stream and returns those bytes as a Base64
    ''' string.
    ''' </summary>
    Public Shared Function ImageToBase64String(image As Image, imageFormat As ImageFormat) As String
        Using ms As New MemoryStream
            image.Save(ms, imageFormat)
            Dim base64String As String = Convert.ToBase64String(ms.ToArray)
            ms.Close()
            Return base64String
        End Using
    End Function
End Class
