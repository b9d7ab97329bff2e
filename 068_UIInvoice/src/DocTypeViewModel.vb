' Presents the document-type list of the application's invoice manager as an editable selection
' with create, save, cancel, delete and copy actions. CurrentDocType and the base Current are kept
' in step both ways. The setter pushes a value into Current and raises PropertyChanged, and the
' CurrentChanged handler copies Current back. Every action works on CurrentDocType and returns
' False or does nothing when it is Nothing.
Imports System.Windows.Input
Imports Ixtelix.Data.Windows.Tools
Imports Api
Imports Api.Invoice
Imports Ixtelix.Windows.Controls.Core
Imports Ixtelix.UserManagement.Api
Imports Ixtelix.Windows.Tools

Public Class DocTypeViewModel
    Inherits MainViewModel

    Sub New(app As Application)
        ' The null-conditional lets the base constructor run with Nothing before the check below
        ' throws ArgumentNullException.
        MyBase.New(app?.InvoiceManager.DocTypes)

        If app Is Nothing Then Throw New ArgumentNullException("app")
        _app = app
    End Sub

#Region "Properties"
    Private ReadOnly _app As Application
    Public ReadOnly Property App As Application
        Get
            Return _app
        End Get
    End Property

    'Management
    Public ReadOnly Property InvoiceManager As Api.Invoice.InvoiceManager
        Get
            Return App.InvoiceManager
        End Get
    End Property

    Private _currentDocType As DocType
    ''' <summary>
    ''' The getter caches the base Current while the field is still Nothing. The setter skips values
    ''' equal to the cached one, which stops a repeated write coming back through CurrentChanged.
    ''' </summary>
    Public Property CurrentDocType As DocType
        Get
            If _currentDocType Is Nothing Then
                _currentDocType = Current
            End If
            Return _currentDocType
        End Get
        Set(value As DocType)
            If Not Object.Equals(_currentDocType, value) Then
                _currentDocType = value
                CurrentDocTypeChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Save calls this after a successful write to re-push the same object into Current and refresh
    ''' bindings.
    ''' </summary>
    Private Sub CurrentDocTypeChanged()
        MyBase.Current = _currentDocType
        OnPropertyChanged("CurrentDocType")
    End Sub

#Region "Parent"
    Private Sub DocTypeViewModel_CurrentChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.CurrentChanged
        CurrentDocType = Current
    End Sub


#End Region 'Parent

#End Region 'Properties

#Region "CRUD"
    Public Overrides Function CreateNew() As Boolean
        ' AddNew on the DocTypes source creates the item, and the setter makes it the selection.
        Dim docType As DocType = DirectCast(ItemsSource, DocTypes).AddNew
        CurrentDocType = docType
        Return True
    End Function

    ''' <summary>
    ''' Returns False when nothing is selected, when CheckData fails (the Boolean default comes back
    ''' because no Return runs), or when the object's Save fails.
    ''' </summary>
    Public Overrides Function Save() As Boolean
        If CurrentDocType Is Nothing Then Return False

        'Data
        If CheckData(CurrentDocType, InvoiceStrings.DocTypeWindowTitle) Then
            SetBusyState()
            Dim ok = CurrentDocType.Save()
            If ok Then
                'change Current
                CurrentDocTypeChanged()
            End If
            Return ok
        End If

    End Function

    Public Overrides Function Cancel() As Boolean
        If CurrentDocType Is Nothing Then Return False

        CurrentDocType.Cancel()
        Return True
    End Function

    Public Overrides Function Delete() As Boolean
        If CurrentDocType Is Nothing Then Return False
        Return DeleteWithMsg(CurrentDocType, InvoiceStrings.DocTypeWindowTitle)
    End Function

#End Region

#Region "Document Types"

    Public ReadOnly Property CopyDocTypeCommand() As ICommand
        Get
            If _CopyDocType Is Nothing Then
                ' Built once and cached. Its can-execute delegate always returns True.
                _CopyDocType = New UMRelayCommand(Me.GetType.Name, Sub() CopyDocType(), Function() True, NameOf(CopyDocTypeCommand))
            End If
            Return _CopyDocType
        End Get
    End Property
    Private _CopyDocType As ICommand

    Private Sub CopyDocType()
        If Not CurrentDocType Is Nothing Then

            ' The type must be saved first; if TrySave refuses, nothing is copied.
            If Not TrySave(CurrentDocType, InvoiceStrings.DocTypeWindowTitle, True) Then
                Return
            End If

            ' Nothing is assigned from this call, so the selection stays on the source type after
            ' copying. Unlike the parameter copy, no busy state is set here.
            CurrentDocType.CopyDocType()

            System.Windows.MessageBox.Show("DocType erfolgreich kopiert", InvoiceStrings.DocTypeWindowTitle, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Asterisk)
        End If

    End Sub

#End Region

End Class
