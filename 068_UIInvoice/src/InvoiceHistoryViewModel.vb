' Provides a read-only browser over the history entries (DocHdrHists) of the document selected in
' an InvoiceViewModel, with the base MainViewModel tracking the current entry. When the base
' raises CurrentChanged, SelDocChanged clears the cached entry and its addresses, and the property
' getters then resolve them again from the address manager by key. The details view model is kept
' on the same entry, including after the history collection reloads. Commands preview, print, or
' copy an entry back into the InvoiceViewModel as a new document, while CreateNew is refused and
' Save, Delete and Cancel act on the selected entry.
Imports Api.Invoice
Imports Ixtelix.Data
Imports Ixtelix.Data.Windows.Tools
Imports Ixtelix.UserManagement.Api
Imports Ixtelix.Windows.Tools
Imports Api.Address
Imports Ixtelix.Windows.Controls
Imports Ixtelix.ReportServer.Api
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Input
Imports Api.Financial
Imports Api.Base
Imports Api
Imports Ixtelix.Windows.Controls.Core
Imports System.Windows.Controls
Public Class InvoiceHistoryViewModel
    Inherits MainViewModel


#Region "Member"

    ''' <summary>
    ''' Created once in the constructor and kept pointing at the same entry as SelDoc by
    ''' SelDocChanged and DocHdrs_DataReloaded.
    ''' </summary>
    Private ReadOnly _invoiceDetailsViewModel As InvoiceDetailsHistoryViewModel
    ''' <summary>
    ''' Declared WithEvents so that _selDoc_PropertyChanged is attached to whichever entry is cached
    ''' here; it is reset to Nothing on every selection change.
    ''' </summary>
    Private WithEvents _selDoc As DocHdrHist
    Private _app As Api.Application
    ''' <summary>
    ''' The four address fields are caches filled lazily by their getters and cleared together in
    ''' SelDocChanged.
    ''' </summary>
    Private _invoiceAddress As Address
    Private _shippingAddress As Address
    Private _ownerAddress As Address
    Private _deliveryAddress As Address

    Private _selDocDetTabIndex As Integer
    Private _invoiceViewModel As InvoiceViewModel
    Private _printDefsUsers As PrintDefsUsers
#End Region

#Region "Konstruktor"
    Public Sub New(ByVal app As Api.Application, ByVal invoiceViewModel As InvoiceViewModel)
        ' A base constructor call must be the first statement, so the history collection reaches
        ' the base before the checks below run.
        MyBase.New(invoiceViewModel.SelDoc.DocHdrHists)

        If app Is Nothing Then Throw New ArgumentNullException("app")
        If invoiceViewModel.SelDoc.DocHdrHists Is Nothing Then Throw New ArgumentNullException("DocHdrHists")

        _app = app

        _invoiceDetailsViewModel = New InvoiceDetailsHistoryViewModel(_app)
        ' The SelDoc getter reads the base Current here, so the details view starts on whatever
        ' entry the base has selected.
        _invoiceDetailsViewModel.SelDoc = SelDoc

        _invoiceViewModel = invoiceViewModel

        AddHandler invoiceViewModel.SelDoc.DocHdrHists.DataReloaded, AddressOf DocHdrs_DataReloaded


    End Sub


#End Region


#Region "Properties"


    Public ReadOnly Property InvoiceDetailsViewModel As InvoiceDetailsHistoryViewModel
        Get
            Return _invoiceDetailsViewModel
        End Get
    End Property

    ''' <summary>
    ''' The getter caches Current on first read. The setter only forwards a different value to
    ''' Current; the cache is refreshed by SelDocChanged when CurrentChanged fires.
    ''' </summary>
    Public Property SelDoc As DocHdrHist
        Get
            If _selDoc Is Nothing Then
                _selDoc = Me.Current
            End If
            Return _selDoc
        End Get
        Set(value As DocHdrHist)
            If Not Object.Equals(Me.Current, value) Then
                Me.Current = value
            End If
        End Set
    End Property

    Public Property InvoiceAddress As Address
        Get
            ' If FindItem finds no match, the cache stays Nothing and the lookup is repeated on
            ' the next read.
            If _invoiceAddress Is Nothing AndAlso SelDoc IsNot Nothing AndAlso InvManager IsNot Nothing Then
                _invoiceAddress = InvManager.Application.AddressManager.Addresses.FindItem("Key", SelDoc.InvAddressKey)
            End If
            Return _invoiceAddress
        End Get
        Set(ByVal Value As Address)
            If Not Object.Equals(_invoiceAddress, Value) Then
                _invoiceAddress = Value

                ' The key is written back only when both the entry and the new address exist.
                ' Setting Nothing clears the cache but keeps the old key, so the next get resolves
                ' the old address again.
                If SelDoc IsNot Nothing AndAlso _invoiceAddress IsNot Nothing Then
                    SelDoc.InvAddressKey = _invoiceAddress.Key
                End If

                OnPropertyChanged("InvoiceAddress")
            End If
        End Set
    End Property

    Public Property ShippingAddress As Address
        Get
            If _shippingAddress Is Nothing AndAlso SelDoc IsNot Nothing AndAlso InvManager IsNot Nothing Then
                ' The shipping address is looked up through the entry's DeliveryAddressKey.
                _shippingAddress = InvManager.Application.AddressManager.Addresses.FindItem("Key", SelDoc.DeliveryAddressKey)
            End If
            Return _shippingAddress
        End Get
        Set(ByVal Value As Address)
            If Not Object.Equals(_shippingAddress, Value) Then
                _shippingAddress = Value

                If SelDoc IsNot Nothing AndAlso _shippingAddress IsNot Nothing Then
                    SelDoc.DeliveryAddressKey = _shippingAddress.Key
                End If


                OnPropertyChanged("ShippingAddress")
            End If
        End Set
    End Property

    Public Property OwnerAddress As Address
        Get
            If _ownerAddress Is Nothing AndAlso SelDoc IsNot Nothing AndAlso InvManager IsNot Nothing Then
                _ownerAddress = InvManager.Application.AddressManager.Addresses.FindItem("Key", SelDoc.OwnerAddressKey)
            End If
            Return _ownerAddress
        End Get
        Set(ByVal Value As Address)
            If Not Object.Equals(_ownerAddress, Value) Then
                _ownerAddress = Value

                If SelDoc IsNot Nothing AndAlso _ownerAddress IsNot Nothing Then
                    SelDoc.OwnerAddressKey = _ownerAddress.Key
                End If

                OnPropertyChanged("OwnerAddress")
            End If
        End Set
    End Property
    Public Property SelDocDetTabIndex As Integer
        Get
            Return _selDocDetTabIndex
        End Get
        Set(value As Integer)
            If value <> _selDocDetTabIndex Then
                _selDocDetTabIndex = value
                OnPropertyChanged("SelDocDetTabIndex")
            End If
        End Set
    End Property

#End Region

#Region "Properties: Manager"

    Public Property DeliveryAddress As Address
        Get
            ' Derived from the resolved invoice address rather than from the entry, so it stays
            ' Nothing until InvoiceAddress resolves.
            If _deliveryAddress Is Nothing AndAlso InvoiceAddress IsNot Nothing AndAlso InvManager IsNot Nothing Then
                _deliveryAddress = InvManager.Application.AddressManager.Addresses.FindItem("Key", InvoiceAddress.InvDeliveryAdressKey)
            End If
            Return _deliveryAddress
        End Get
        Set(ByVal Value As Address)
            If Not Object.Equals(_deliveryAddress, Value) Then
                _deliveryAddress = Value

                If InvoiceAddress IsNot Nothing AndAlso _deliveryAddress IsNot Nothing Then
                    ' The key is stored on the invoice address object, not on SelDoc.
                    InvoiceAddress.InvDeliveryAdressKey = _deliveryAddress.Key
                End If

                OnPropertyChanged("DeliveryAddress")

            End If
        End Set
    End Property

    Public ReadOnly Property InvManager As InvoiceManager
        Get
            Return _app.InvoiceManager
        End Get
    End Property

    Public ReadOnly Property FinManager As FinancialManager
        Get
            Return _app.FinancialManager
        End Get
    End Property
    Public ReadOnly Property BaseDataManager As BaseDataManager
        Get
            Return _app.BaseDataManager
        End Get
    End Property

    Public ReadOnly Property PrintDefsUsers As PrintDefsUsers
        Get
            ' Read from the invoice manager once and reused for every print.
            If _printDefsUsers Is Nothing Then
                _printDefsUsers = InvManager.PrintDefsUsers
            End If
            Return _printDefsUsers
        End Get
    End Property


#End Region

#Region "Properties: Documents"


    Public ReadOnly Property IsViewOnly As Boolean
        Get
            ' Always True, so Copy always takes the branch that closes the window.
            Return True
        End Get
    End Property
    ''' <summary>
    ''' _selDoc is cleared first so that every later SelDoc read returns the new Current. The
    ''' addresses are cleared so that they resolve against the new entry. The DocFull* names are
    ''' raised for bindings even though this class defines no such properties.
    ''' </summary>
    Private Sub SelDocChanged()

        _selDoc = Nothing
        OnPropertyChanged("SelDoc")

        _invoiceAddress = Nothing
        OnPropertyChanged("InvoiceAddress")

        _shippingAddress = Nothing
        OnPropertyChanged("ShippingAddress")

        _ownerAddress = Nothing
        OnPropertyChanged("OwnerAddress")

        _deliveryAddress = Nothing
        OnPropertyChanged("DeliveryAddress")

        OnPropertyChanged("DocFullInvoiceAddress")
        OnPropertyChanged("DocFullShippingAddress")
        OnPropertyChanged("DocFullOwnerAddress")

        InvoiceDetailsViewModel.SelDoc = SelDoc

    End Sub

    Private Sub _selDoc_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles _selDoc.PropertyChanged
        ' A change of DocTypeKey on an entry that is not new is saved at once; other property
        ' changes wait for an explicit Save.
        If SelDoc IsNot Nothing AndAlso Not SelDoc.IsNew Then
            If e.PropertyName = "DocTypeKey" Then
                Save()
            End If
        End If


    End Sub
#End Region

    Private Sub DocHdrs_DataReloaded(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Clearing first means the details view model receives a different value before the same
        ' entry is assigned again after the reload.
        Me.InvoiceDetailsViewModel.SelDoc = Nothing
        Me.InvoiceDetailsViewModel.SelDoc = SelDoc
    End Sub


    'Use application settings to Load last saved default docType

    Private Function GetDefaultDocTypeKey() As Guid

        ' When the stored key is Guid.Empty, execution reaches End Function without a Return, so
        ' the function yields the default Guid, which is Guid.Empty. Otherwise it returns the
        ' stored type if it still exists, then the manager's default type, then Guid.Empty.
        If InvoiceSettings.Default.LastDocTypeKey <> Guid.Empty Then
            Dim docType = InvManager.DocTypes.FindItem("Key", InvoiceSettings.Default.LastDocTypeKey)

            If docType IsNot Nothing Then
                Return docType.Key
            Else

                docType = InvManager.GetDefaultDocType
                If docType IsNot Nothing Then
                    Return docType.Key
                Else
                    Return Guid.Empty
                End If
            End If
        End If

    End Function
    Private Function GetDefaultDocParamKey() As Guid
        ' Returns the manager's default document parameter key, or Guid.Empty when there is none.
        Dim docParam = InvManager.GetDefaultDocParam

        If docParam IsNot Nothing Then
            Return docParam.Key
        Else
            Return Guid.Empty
        End If

    End Function
    Public Sub CopyFromHist()

        ' Copying proceeds only if the entry passes TrySave first. If the entry is Nothing, or
        ' TrySave returns False, nothing happens.
        If SelDoc IsNot Nothing AndAlso DataUIHelper.TrySave(SelDoc, "Fakturierung", True, True, False) Then
            InvoiceViewModel.AddNewInProgress = True

            Dim newDoc = SelDoc.CopyFromHist()
            ' Invoice numbers are requested on the copy before it is handed over. The invoice view
            ' switches to the copy only when CreateNewDoc accepts it.
            newDoc.GetDocInvNumbers()
            If _invoiceViewModel.CreateNewDoc(newDoc) Then
                _invoiceViewModel.SelDoc = newDoc
            End If

        End If
    End Sub
    Private _OpenDocDetBrowserCommand As ICommand
    Public ReadOnly Property OpenDocDetBrowserCommand() As ICommand
        Get
            ' The can-execute function returns False, so this command reports that it cannot run.
            ' Its action sets the detail tab index to 1.
            If _OpenDocDetBrowserCommand Is Nothing Then _OpenDocDetBrowserCommand = New UMRelayCommand(Me.GetType().Name, Sub() OpenDocDetBrowser(), Function() False, NameOf(OpenDocDetBrowserCommand))
            Return _OpenDocDetBrowserCommand
        End Get
    End Property
    Friend Sub OpenDocDetBrowser()
        Me.SelDocDetTabIndex = 1
    End Sub

    Private _PreviewRepDoc As ICommand
    Public ReadOnly Property PreviewRepDocCommand() As ICommand
        Get
            If _PreviewRepDoc Is Nothing Then _PreviewRepDoc = New UMRelayCommand(Me.GetType().Name, Sub() PreviewRepDoc(), Function() True, NameOf(PreviewRepDocCommand))
            Return _PreviewRepDoc
        End Get
    End Property
    Friend Sub PreviewRepDoc()
        ' Preview needs an entry with a document type. The type's ReportOri is turned into a file
        ' path, and that path is used to look up the report on the entry's report server.
        If SelDoc Is Nothing OrElse SelDoc.DocType Is Nothing Then Return
        Dim docName = DocPreviewAndPrint.FindFilePath(SelDoc.DocType.ReportOri)
        Dim report = SelDoc.Manager.Application.ReportServer.Reports.FindbyPath(docName)
        DocPreviewAndPrint.PreviewRepDoc(SelDoc, report)
    End Sub

    Private _Print As ICommand
    Public ReadOnly Property PrintCommand() As ICommand
        Get
            If _Print Is Nothing Then _Print = New UMRelayCommand(Me.GetType().Name, Sub() StartPrinting(), Function() True, NameOf(PrintCommand))
            Return _Print
        End Get
    End Property
    Friend Sub StartPrinting()
        ' Prints the selected entry with the cached per-user print definitions, passing False and
        ' Nothing for the remaining arguments.
        DocPreviewAndPrint.StartPrinting(SelDoc, PrintDefsUsers, False, Nothing)
    End Sub

    Private _Copy As ICommand
    Public ReadOnly Property CopyCommand() As ICommand
        Get
            ' The command parameter is expected to be the hosting window. TryCast yields Nothing
            ' for anything else, and in that case Copy closes nothing.
            If _Copy Is Nothing Then _Copy = New UMRelayCommand(Of Object)(Me.GetType().Name, Sub(win As Object) Copy(TryCast(win, Window)), Function() True, NameOf(CopyCommand))
            Return _Copy
        End Get
    End Property
    Private Sub Copy(win As Window)


        ' Both branches copy the entry; only the view-only branch also closes the window passed
        ' in.
        If IsViewOnly Then

            CopyFromHist()

            If win IsNot Nothing Then
                win.Close()
            End If
        Else
            CopyFromHist()
        End If


    End Sub


#Region "Event Handler"

    ''' <summary>
    ''' Handles the base class's CurrentChanged event, so every change of the current history entry
    ''' runs SelDocChanged.
    ''' </summary>
    Private Sub InvoiceViewModel_CurrentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.CurrentChanged
        SelDocChanged()
    End Sub

#End Region

#Region "MainCommands"
    Public Overrides Function CreateNew() As Boolean
        ' History entries cannot be created here, so the user is told and False is returned.
        MessageBox.Show(InvoiceStrings.MsgTextCanNotAddNewInstanceInHistory, InvoiceStrings.InvoiceWindowTitle, MessageBoxButton.OK)
        Return False
    End Function

    Public Overrides Function Save() As Boolean
        Dim saved As Boolean = False
        If SelDoc Is Nothing Then Return False
        ' Returns False without saving when there is no entry or when CheckData rejects it. The
        ' wait cursor is shown only around the actual save.
        If Not DataUIHelper.CheckData(SelDoc, InvoiceStrings.InvoiceWindowTitle, False, False) Then Return False
        UIHelper.SetWaitCursor()
        saved = SelDoc.Save(False)
        UIHelper.RemoveWaitCursor()

        Return saved
    End Function

    Public Overrides Function Delete() As Boolean
        If SelDoc Is Nothing Then Return False
        ' Returns False when nothing is selected; otherwise the result of
        ' DataUIHelper.DeleteWithMsg for the entry.
        Return DataUIHelper.DeleteWithMsg(SelDoc, InvoiceStrings.InvoiceWindowTitle)
    End Function

    Public Overrides Function Cancel() As Boolean
        If SelDoc Is Nothing Then Return False
        UIHelper.SetWaitCursor()
        ' Cancel is delegated to the entry, and True is returned whenever an entry exists.
        SelDoc.Cancel()
        UIHelper.RemoveWaitCursor()
        Return True
    End Function
#End Region
End Class
