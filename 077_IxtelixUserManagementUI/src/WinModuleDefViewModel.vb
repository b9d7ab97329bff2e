Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Input
Imports Ixtelix.UserManagement.Api
Imports Ixtelix.Windows.Controls.Core

''' <summary>
''' View model of the window-to-module assignment (WinModuleDefinitionWindow): the module tree and
''' the window list of TreeViewModel, and the module and window selected in the tree.
''' </summary>
Public Class WinModuleDefViewModel
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Module row currently selected in the tree, exposed through SelectedSysMod with change
    ''' notification.
    ''' </summary>
    Private _selectedSysMod As WinToModule
    ''' <summary>
    ''' Window currently selected in the tree, exposed through TVSelectedWin with change
    ''' notification.
    ''' </summary>
    Private _tvSelectedWin As UMWindow

    Public Sub New(manager As UserMngmtManager)
        _Manager = manager
        ' TreeViewModel receives the manager and this view model itself, so it can reach Manager
        ' and the two selection properties. _Manager is assigned first, so Manager already returns
        ' it if TreeViewModel reads it while it is being built.
        _TreeViewModel = New TreeViewModel(manager, Me)
    End Sub

    Private _Manager As UserMngmtManager
    Public ReadOnly Property Manager As UserMngmtManager
        Get
            Return _Manager
        End Get
    End Property

    Private _TreeViewModel As TreeViewModel
    Public ReadOnly Property TreeViewModel As TreeViewModel
        Get
            Return _TreeViewModel
        End Get
    End Property

    Public Property SelectedSysMod As WinToModule
        Get
            Return _selectedSysMod
        End Get
        Set(value As WinToModule)
            ' Equals here is the shared Object.Equals, so Nothing on either side compares without
            ' throwing. Assigning the value already held raises no PropertyChanged, which keeps
            ' two-way bindings from echoing the same change back.
            If Not Equals(_selectedSysMod, value) Then
                _selectedSysMod = value
                OnPropertyChanged("SelectedSysMod")
            End If
        End Set
    End Property

    Public Property TVSelectedWin As UMWindow
        Get
            Return _tvSelectedWin
        End Get
        Set(value As UMWindow)
            If Not Equals(_tvSelectedWin, value) Then
                _tvSelectedWin = value
                ' The name is a string literal, so renaming the property means changing this text
                ' as well, or bound views stop updating.
                OnPropertyChanged("TVSelectedWin")
            End If
        End Set
    End Property

    Private _Close As ICommand
    Public ReadOnly Property CloseCommand As ICommand
        Get
            ' The command is created on first read and reused afterwards. CanExecute is false when
            ' no parameter is bound. A parameter that is not a Window makes TryCast return
            ' Nothing, and the call is then skipped.
            If _Close Is Nothing Then _Close = New RelayCommand(Of Object)(Sub(win) TryCast(win, Window)?.Close(), Function(win) win IsNot Nothing)
            Return _Close
        End Get
    End Property

    Protected Overridable Sub OnPropertyChanged(propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

End Class
