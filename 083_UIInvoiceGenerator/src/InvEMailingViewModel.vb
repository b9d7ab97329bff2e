' Lets the user choose which invoices of a run are sent by email, then validates the sender
' settings and sends them through an InvEMailingManager. The list is built once from the run's
' DocHdrs, keeping only items flagged for mail dispatch and subscribing to each item's
' PropertyChanged, so selection changes refresh the summary text and select-all state. Sending
' goes from SendEMails to StartProcess, which filters the selection, runs the manager's mailing on
' a worker task with the base class's Progress, and then saves the protocol. One manager instance,
' created on first need, is shared by test sends, cancellation and real sending.
Imports Api.Invoice
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Windows
Imports System.Windows.Input
Imports Api.Invoice.Generator
Imports Ixtelix.Tasks.Wpf
Imports Ixtelix.UserManagement.Api
Imports Ixtelix.Windows.Tools

Public Class InvEMailingViewModel
    Inherits ViewModelBaseWithProgress

#Region "Members"

    ''' <summary>
    ''' Unfiltered invoice list taken from the run; DocHdrsInfoList derives from it.
    ''' </summary>
    Private _docHdrs As DocHdrs
    ''' <summary>
    ''' Cache for DocHdrsInfoList; it is filled only once, so items added to _docHdrs afterwards
    ''' never appear in the list.
    ''' </summary>
    Private _DocHdrsInfoList As ObservableCollection(Of DocHdr)
    ''' <summary>
    ''' Created lazily by SMTPTest or StartProcess. CancelProcess returns early while this is
    ''' Nothing.
    ''' </summary>
    Private InvEmailMngr As InvEMailingManager
    Private emailSendingInProgress As Boolean = False

    Private _App As Api.Application
    Private _InvoiceRunInfo As InvoiceRunInfo

    Private _SelectAll As ICommand
    Private _SendEMails As ICommand
    Private _CancelProcess As ICommand
    Private _SMTPTest As ICommand

#End Region

#Region "Constructors"
    ''' <summary>
    ''' Initializes a new instance of the <see cref="InvEMailingViewModel"/> class.
    ''' </summary>
    ''' <param name="app">The application.</param>
    ''' <param name="invoiceRunInfo">The selected invoices which will be processed.</param>
    Public Sub New(app As Api.Application, invoiceRunInfo As InvoiceRunInfo)
        ' Only app is checked. invoiceRunInfo must also be non-null, because its DocHdrsList is
        ' read two lines below.
        If app Is Nothing Then Throw New ArgumentNullException(NameOf(app))

        _InvoiceRunInfo = invoiceRunInfo
        _App = app
        _docHdrs = invoiceRunInfo.DocHdrsList
    End Sub

#End Region

#Region "Base properties"
    ''' <summary>
    ''' Gets the Application
    ''' </summary>
    ''' <value>
    ''' The Application
    ''' </value>
    Public ReadOnly Property App As Api.Application
        Get
            Return _App
        End Get
    End Property

    ''' <summary>
    ''' Gets the selected invoices which will be processed.
    ''' </summary>
    ''' <value>
    ''' The selected invoices which will be processed.
    ''' </value>
    Private ReadOnly Property InvoiceRunInfo As InvoiceRunInfo
        Get
            Return _InvoiceRunInfo
        End Get
    End Property

    ''' <summary>
    ''' Gets the selected invoices which will be processed.
    ''' </summary>
    ''' <value>
    ''' The selected invoices which will be processed.
    ''' </value>
    Public ReadOnly Property DocHdrsInfoList As ObservableCollection(Of DocHdr)
        Get
            If _DocHdrsInfoList Is Nothing Then
                ' ToList forces the filter to run right away. IsDispatchMail subscribes each kept
                ' item as a side effect, so because the list is cached, each item is subscribed
                ' only once per view model.
                _DocHdrsInfoList = New ObservableCollection(Of DocHdr)(_docHdrs.Where(Function(itm As DocHdr) IsDispatchMail(itm)).ToList())
            End If
            Return _DocHdrsInfoList
        End Get
    End Property

    ''' <summary>
    ''' Gets the mail addresses information of the items which should be send.
    ''' </summary>
    ''' <value>
    ''' The mail addresses information of the items which should be send.
    ''' </value>
    Public ReadOnly Property InvEmailAddrsInfo As String
        Get
            Dim sb As New Text.StringBuilder("Zusammenfassung:")
            sb.AppendLine()
            ' Counts only selected invoices with a non-blank address. The document count below
            ' counts every selected invoice. Example: 5 listed, 3 selected, 1
            ' of them without an address gives 2 recipients and 3 documents.
            sb.Append($" • Versand on {Me.DocHdrsInfoList.Where(Function(itm As DocHdr) Not String.IsNullOrWhiteSpace(itm.InvoiceMailAdress) AndAlso itm.IsEmailSendSelected).Count} Empfänger")
            sb.AppendLine()
            sb.Append($" • Anzahl zu versendende Dokumente : {DocHdrsInfoList.Where(Function(itm As DocHdr) itm.IsEmailSendSelected).Count}")
            Return sb.ToString
        End Get
    End Property

    ''' <summary>
    ''' Schneinfo, ob alle Objekte selektiert sind.
    ''' </summary>
    ''' <value>
    '''   Wenn <c>true</c>, dann alle selecktiert, sonnst <c>false</c>.
    ''' </value>
    Public ReadOnly Property IsAllItemsSelected As Boolean
        Get
            ' Returns True for an empty list, and False as soon as one item is unselected.
            ' SelectAll never uses the empty case because it returns early.
            For Each itm As DocHdr In DocHdrsInfoList
                If Not itm.IsEmailSendSelected Then Return False
            Next
            Return True
        End Get
    End Property
#End Region

#Region "Private Functions"

    ''' <summary>
    ''' A filter with a side effect: it returns the item's dispatch flag, and it attaches the
    ''' selection handler only to the items it keeps.
    ''' </summary>
    Private Function IsDispatchMail(ByRef itm As DocHdr) As Boolean
        If itm.InvoiceDispatchMail Then
            AddHandler itm.PropertyChanged, AddressOf DocHdrInfoItem_PropertyChanged
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Checks the sender address, address format, host, port, user and password in that order. The
    ''' first missing or wrong value shows its own message and returns False. Each check reads the
    ''' current value from the settings again.
    ''' </summary>
    Private Function CheckSenderParams() As Boolean
        If String.IsNullOrEmpty(Api.AppSettings.AppSettingsHelper.GetEMailSenderAddress(App.AppSettingsManager)) Then
            MessageBox.Show(InvoiceGeneratorStrings.SenderAddressIsNotSet, InvoiceGeneratorStrings.InvEMailingWindowTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return False
        Else
            ' Accepts a local part of letters, digits, "_", "-", "+" and ".", then either a
            ' bracketed IPv4-style host or dotted labels, ending in at least 2 letters or 1 to 3
            ' digits.
            Dim regexMail As New Text.RegularExpressions.Regex("^([a-zA-Z0-9_\-\.\+]+)@((\[[0-9]{1,3}\.[0-9]{1,3}\.[0-9]{1,3}\.)|(([a-zA-Z0-9\-]+\.)+))([a-zA-Z]{2,}|[0-9]{1,3})(\]?)$")
            ' The address is read from the settings again here, not reused from the empty check
            ' above.
            If Not regexMail.IsMatch(Api.AppSettings.AppSettingsHelper.GetEMailSenderAddress(App.AppSettingsManager)) Then
                MessageBox.Show(InvoiceGeneratorStrings.IncorrectEmailFormat, InvoiceGeneratorStrings.InvEMailingWindowTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Return False
            ElseIf (String.IsNullOrEmpty(Api.AppSettings.AppSettingsHelper.GetEMailSenderHost(App.AppSettingsManager))) Then
                MessageBox.Show(InvoiceGeneratorStrings.HostIsNotSet, InvoiceGeneratorStrings.InvEMailingWindowTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Return False
            ElseIf Api.AppSettings.AppSettingsHelper.GetEMailSenderPort(App.AppSettingsManager) = 0 Then
                MessageBox.Show(InvoiceGeneratorStrings.PortIsNotSet, InvoiceGeneratorStrings.InvEMailingWindowTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Return False
            ElseIf (String.IsNullOrEmpty(Api.AppSettings.AppSettingsHelper.GetEMailSenderUser(App.AppSettingsManager))) Then
                MessageBox.Show(InvoiceGeneratorStrings.LoginIsNotSet, InvoiceGeneratorStrings.InvEMailingWindowTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Return False
            ElseIf (String.IsNullOrEmpty(Api.AppSettings.AppSettingsHelper.GetEMailSenderPassword(App.AppSettingsManager))) Then
                MessageBox.Show(InvoiceGeneratorStrings.PasswordIsNotSet, InvoiceGeneratorStrings.InvEMailingWindowTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Return False
            End If

            Return True
        End If
    End Function
#End Region

#Region "Commands"

    ''' <summary>
    '''   Selektiert alle Rechnungen.
    ''' </summary>
    Public ReadOnly Property SelectAllCommand As ICommand
        Get
            ' Can-execute always returns True; SelectAll guards the empty case itself.
            If _SelectAll Is Nothing Then
                _SelectAll = New UMRelayCommand(Me.GetType.Name, AddressOf SelectAll,
                                     Function()
                                         Return True
                                     End Function, NameOf(SelectAllCommand))
            End If
            Return _SelectAll
        End Get
    End Property

    Private Sub SelectAll()
        If DocHdrsInfoList Is Nothing OrElse DocHdrsInfoList.Count = 0 Then Return
        ' Toggles the selection. Example: with 3 of 5 selected, IsAllItemsSelected is False, so
        ' all 5 become selected; with 5 of 5 selected, all become unselected.
        Dim value As Boolean = Not IsAllItemsSelected

        For Each item As DocHdr In DocHdrsInfoList
            item.IsEmailSendSelected = value
        Next
        ' Raised here as well so the summary refreshes even apart from the per-item handler.
        OnPropertyChanged(NameOf(InvEmailAddrsInfo))
    End Sub
    ''' <summary>
    ''' Start sending out E-mails
    ''' </summary>
    <DisplayName("Versand E-Mail")>
    Public ReadOnly Property SendEMailsCommand As ICommand
        Get
            If _SendEMails Is Nothing Then
                _SendEMails = New UMRelayCommand(Me.GetType.Name, AddressOf SendEMails,
                                      Function()
                                          ' Enabled only when at least one listed item is selected
                                          ' and no send is running.
                                          If DocHdrsInfoList.Count = 0 Then Return False
                                          If DocHdrsInfoList.Where(Function(itm As DocHdr) itm.IsEmailSendSelected).Count = 0 Then Return False
                                          If emailSendingInProgress Then Return False
                                          If IsInProgress Then Return False
                                          Return True
                                      End Function, NameOf(SendEMailsCommand))
            End If
            Return _SendEMails
        End Get
    End Property
    ''' <summary>
    ''' Cancels the current process
    ''' </summary>
    Public ReadOnly Property CancelProcessCommand As ICommand
        Get
            If _CancelProcess Is Nothing Then
                _CancelProcess = New UMRelayCommand(Me.GetType.Name, AddressOf CancelProcess,
                                Function()
                                    ' Cancelling is offered only while a send is in progress.
                                    If IsInProgress Then Return True
                                    Return False
                                End Function, NameOf(CancelProcessCommand))
            End If
            Return _CancelProcess
        End Get
    End Property

    Private Sub CancelProcess()
        ' Ignores the request when nothing is running, a cancel is already pending, the run has
        ' finished, or no manager exists yet.
        If Not IsInProgress OrElse IsCanceling OrElse IsFinished OrElse InvEmailMngr Is Nothing Then Return
        Dim result = MessageBox.Show("Are you sure you want to cancel?", "SendingMails", MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No)
        InvEmailMngr.Log.Info("Are you sure you want to cancel?")
        InvEmailMngr.Log.Info($"Es wurde {result.ToString} geklickt")
        ' IsCanceling is set before the manager is told to cancel, so the guard above blocks a
        ' second prompt while the cancel takes effect.
        If result = MessageBoxResult.Yes Then
            IsCanceling = True
            InvEmailMngr.CancelProcess()
        End If
    End Sub
    ''' <summary>
    ''' SMTPs the test.
    ''' </summary>
    <DisplayName("Versand testen")>
    Public ReadOnly Property SMTPTestCommand As ICommand
        Get
            If _SMTPTest Is Nothing Then
                ' The command parameter is expected to be a DocHdr; the can-execute function
                ' rejects anything else, and SMTPTest ignores a Nothing parameter.
                _SMTPTest = New UMRelayCommand(Of Object)(Me.GetType.Name, Sub(itm As Object) SMTPTest(TryCast(itm, DocHdr)),
                                                              Function(itm As Object)
                                                                  If Not TypeOf itm Is DocHdr Then Return False
                                                                  Return True
                                                              End Function, NameOf(SMTPTestCommand))
            End If
            Return _SMTPTest
        End Get
    End Property

    Private Sub SMTPTest(invoice As DocHdr)
        If invoice Is Nothing Then Return
        If Not CheckSenderParams() Then Return
        ' Reuses the same manager that StartProcess and CancelProcess use.
        If InvEmailMngr Is Nothing Then
            InvEmailMngr = New InvEMailingManager(InvoiceRunInfo)
        End If
        Dim adress As String = Api.AppSettings.AppSettingsHelper.GetEMailSenderAddress(App.AppSettingsManager)

        ' The dialog is pre-filled with the sender address as its DataContext, so by default the
        ' test mail goes to the sender.
        Dim reguestDlg As New DestinataryEmailRequestWindow With {.DataContext = adress}
        reguestDlg.ShowDialog()
        ' A False dialog result ends the test here.
        If Not reguestDlg.DialogResult Then Return
        adress = reguestDlg.Result
        ' An emptied or blank recipient field stops the test with an error message.
        If String.IsNullOrWhiteSpace(adress) Then
            MessageBox.Show("The recipient Email for testing is missing.", "Email Testing", MessageBoxButton.OK, MessageBoxImage.Error)
            Return
        End If
        InvEmailMngr.SMTPTest(adress, invoice)
    End Sub

#End Region

#Region "Properties Changed"

    ''' <summary>
    ''' CallerMemberName lets callers inside this class omit the property name.
    ''' </summary>
    Protected Overrides Sub OnPropertyChanged(<CallerMemberName> Optional propertyName As String = Nothing)
        MyBase.OnPropertyChanged(propertyName)
    End Sub

    Private Sub DocHdrInfoItem_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)
        ' Only selection changes matter here; any other item property change is ignored.
        If e.PropertyName = NameOf(DocHdr.IsEmailSendSelected) Then
            OnPropertyChanged(NameOf(IsAllItemsSelected))
            OnPropertyChanged(NameOf(InvEmailAddrsInfo))
        End If
    End Sub

#End Region

#Region "Start Mail preparing and sending"

    ''' <summary>
    ''' Returns False without saving a protocol when validation fails or nothing is left to send.
    ''' Otherwise the protocol is saved whatever the mailing's outcome.
    ''' </summary>
    Public Async Function StartProcess() As Task(Of Boolean)
        If InvEmailMngr Is Nothing Then
            InvEmailMngr = New InvEMailingManager(InvoiceRunInfo)
        End If

        ' The manager is created before validation, so a failed check still leaves it available
        ' for CancelProcess and later calls.
        If Not CheckSenderParams() Then Return False
        Dim DocHdrsListToSend As ObservableCollection(Of DocHdr) =
             New ObservableCollection(Of DocHdr)(DocHdrsInfoList.Where(Function(itm As DocHdr)
                                                                           If Not itm.IsEmailSendSelected Then Return False
                                                                           If Not itm.InvoiceisMailed Then
                                                                               Return True
                                                                           End If
                                                                           Return MessageBox.Show($"Achtung diese Rechnung { itm.InvNbr} wurder bereits an {itm.InvoiceMailAdress} gesendet… wollen Sie dir Rechnung wirklich nochmals versenden?", "Fakturenversand", MessageBoxButton.YesNo, MessageBoxImage.Exclamation) = MessageBoxResult.Yes
                                                                       End Function).ToList)
        ' Nothing selected, or every resend declined, returns here, so no protocol is saved.
        If DocHdrsListToSend.Count = 0 Then Return False

        Dim result As Boolean
        Try
            ' Task.Run moves the mailing off the UI thread; the base class's Progress is passed so
            ' the manager can report progress back.
            result = Await Task.Run(Async Function() Await InvEmailMngr.StartMailing(Progress, DocHdrsListToSend))

            ' On success the progress state is reset here. SendEMails resets it again in its
            ' Finally block.
            If result Then
                MessageBox.Show("Die E-Mail wurden erfolgreich versandt", "Versand von E-Mails", MessageBoxButton.OK, MessageBoxImage.Asterisk)
                ResetProgressInfo()
                IsFinished = True
                IsCanceling = False
                IsInProgress = False
            Else
                ' On failure the manager's ErrMsg is shown, and the progress flags are left for
                ' SendEMails to reset.
                MessageBox.Show(InvEmailMngr.ErrMsg, "Versand von E-Mails", MessageBoxButton.OK, MessageBoxImage.Error)
            End If
        Catch ex As Exception
            ' An exception from the mailing is logged as fatal and shown; the protocol is still
            ' saved below.
            result = False
            InvEmailMngr.Log.Fatal(ex.ToString)
            MessageBox.Show(ex.Message, InvoiceGeneratorStrings.InvEMailingWindowTitle, MessageBoxButton.OK, MessageBoxImage.Error, MessageBoxResult.OK)
        End Try
        ' Reached on success, on failure and after a caught exception alike.
        Await InvEmailMngr.SaveProtocol()

        Return result
    End Function

    ''' <summary>
    ''' Async Sub command handler: nothing can await it, so every exception must be caught here.
    ''' </summary>
    Private Async Sub SendEMails()
        Try
            UIHelper.SetWaitCursor()
            ' Setting IsInProgress before starting disables SendEMailsCommand and enables
            ' CancelProcessCommand while the send runs.
            IsFinished = False
            IsCanceling = False
            IsInProgress = True
            Await StartProcess()
        Catch ex As Exception
            MessageBox.Show(ex.ToString())
        Finally
            ' Always clears progress and marks the run finished, whatever StartProcess returned or
            ' threw.
            ResetProgressInfo()
            IsFinished = True
            IsInProgress = False
            UIHelper.RemoveWaitCursor()
        End Try
    End Sub

#End Region

End Class
