' Presents the document-parameter list of the application's invoice manager as an editable
' selection with create, save, cancel, delete and copy actions. CurrentDocParam and the base
' Current are kept in step in both directions. The setter pushes a new value down into Current and
' raises PropertyChanged, and the CurrentChanged handler copies Current back up. Save, Cancel,
' Delete and the copy command all act on CurrentDocParam and return or do nothing useful when it
' is Nothing.
Imports System.Windows.Input
Imports Ixtelix.Data.Windows.Tools
Imports Ixtelix.Windows.Tools
Imports Api
Imports Api.Invoice
Imports Ixtelix.Windows.Controls.Core
Imports Ixtelix.UserManagement.Api

Public Class DocParamViewModel
    Inherits MainViewModel

    Sub New(app As Application)
        ' The base constructor runs before the check below. So when app is Nothing, the
        ' null-conditional hands Nothing to the base, and only after that does the next line
        ' throw.
        MyBase.New(app?.InvoiceManager.DocParams)

        If app Is Nothing Then Throw New ArgumentOutOfRangeException("app")
        _app = app
    End Sub

#Region "Properties"
    Private _app As Application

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

    Private _currentDocParam As DocParam
    ''' <summary>
    ''' The getter falls back to the base Current while the field is still Nothing and caches the
    ''' result. The setter ignores a value equal to the cached one, which also ends the round trip
    ''' if writing Current raises CurrentChanged back into this property.
    ''' </summary>
    Public Property CurrentDocParam As DocParam
        Get
            If _currentDocParam Is Nothing Then
                _currentDocParam = Current
            End If
            Return _currentDocParam
        End Get
        Set(value As DocParam)
            If Not Object.Equals(_currentDocParam, value) Then
                _currentDocParam = value
                CurrentDocParamChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Being Friend, this can be called from elsewhere in the assembly to re-push the same object
    ''' into Current and notify bindings without changing the selection. Save does this after a
    ''' successful write.
    ''' </summary>
    Friend Sub CurrentDocParamChanged()
        MyBase.Current = _currentDocParam
        OnPropertyChanged("CurrentDocParam")
    End Sub

#Region "Parent"
    Private Sub DocParamViewModel_CurrentChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.CurrentChanged
        CurrentDocParam = Current
    End Sub

#End Region 'Parent

#End Region 'Properties

#Region "CRUD"
    Public Overrides Function CreateNew() As Boolean
        ' AddNew on the DocParams source creates the item. Assigning it through the setter makes
        ' the base selection and the bindings follow it.
        Dim doc As DocParam = DirectCast(ItemsSource, DocParams).AddNew
        CurrentDocParam = doc
        Return True
    End Function

    ''' <summary>
    ''' Returns False in three cases: when nothing is selected, when CheckData fails (no Return
    ''' runs, so the Boolean default False comes back), or when the object's own Save fails. On
    ''' success the selection is re-pushed so bindings refresh.
    ''' </summary>
    Public Overrides Function Save() As Boolean
        If CurrentDocParam Is Nothing Then Return False

        'Data
        If CheckData(CurrentDocParam, InvoiceStrings.DocParamWindowTitle) Then
            SetBusyState()
            Dim ok = CurrentDocParam.Save()
            If ok Then
                'change Current
                CurrentDocParamChanged()
            End If
            Return ok
        End If

    End Function

    Public Overrides Function Cancel() As Boolean
        If CurrentDocParam Is Nothing Then Return False

        CurrentDocParam.Cancel()
        Return True
    End Function

    Public Overrides Function Delete() As Boolean
        If CurrentDocParam Is Nothing Then Return False
        Return DeleteWithMsg(CurrentDocParam, InvoiceStrings.DocParamWindowTitle)
    End Function

#End Region

#Region "Document Parameters"

    Public ReadOnly Property CopyDocParamCommand() As ICommand
        Get
            If _CopyDocParam Is Nothing Then
                ' The command is built once on first read and then cached in the field. Its
                ' can-execute delegate always returns True.
                _CopyDocParam = New UMRelayCommand(Me.GetType.Name, Sub() CopyDocParam(), Function() True, NameOf(CopyDocParamCommand))
            End If
            Return _CopyDocParam
        End Get
    End Property
    Private _CopyDocParam As ICommand

    Private Sub CopyDocParam()
        If Not CurrentDocParam Is Nothing Then

            SetBusyState()

            ' The parameter must be saved before copying. If TrySave refuses, nothing is copied
            ' and no message is shown here.
            If Not TrySave(CurrentDocParam, InvoiceStrings.DocParamWindowTitle, True) Then
                Return
            End If

            ' The copy returned by CopyDocParam replaces the selection, so the user goes on
            ' editing the copy rather than the source.
            CurrentDocParam = CurrentDocParam.CopyDocParam()

            System.Windows.MessageBox.Show("Doc Parameter erfolgreich kopiert", InvoiceStrings.DocParamWindowTitle, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Asterisk)
        End If

    End Sub

#End Region

End Class
