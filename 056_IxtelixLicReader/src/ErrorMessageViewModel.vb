' Holds a title, a message and a LicReaderManager for binding in an error view. Each setter raises
' PropertyChanged only when the new value differs. A command closes whichever Window is passed as
' its parameter.
Imports System.Windows
Imports System.Windows.Input
Imports Ixtelix.Windows.Controls.Core

Public Class ErrorMessageViewModel
    Inherits Ixtelix.Windows.Controls.Core.ViewModelBase
    ' Indicates a problem description If license is no ok.
    Private _message As String
    Private _title As String
    Private _licReaderManager As LicReaderManager

#Region "Constructor"

    Sub New(ByVal message As String, ByVal title As String, ByVal licReaderManager As LicReaderManager)
        ' Assigning through the properties raises change notifications during construction.
        Me.Message = message
        Me.Title = title
        Me.LicReaderManager = licReaderManager
    End Sub

#End Region

#Region "Properties"

    Public Property Message As String
        Get
            Return _message
        End Get
        Set(value As String)
            ' Object.Equals accepts Nothing on either side, so setting Nothing over Nothing raises
            ' no notification.
            If Not Object.Equals(_message, value) Then
                _message = value
                OnPropertyChanged("Message")
            End If
        End Set
    End Property

    Public Property Title As String
        Get
            Return _title
        End Get
        Set(value As String)
            If Not Object.Equals(_title, value) Then
                _title = value
                OnPropertyChanged("Title")
            End If
        End Set
    End Property

    Public Property LicReaderManager As LicReaderManager
        Get
            Return _licReaderManager
        End Get
        Set(value As LicReaderManager)
            If Not Object.Equals(_licReaderManager, value) Then
                _licReaderManager = value
                OnPropertyChanged("LicReaderManager")
            End If
        End Set
    End Property

#End Region

#Region "Commands"

    Private _CloseWin As ICommand
    Public ReadOnly Property CloseWinCommand() As ICommand
        Get
            If _CloseWin Is Nothing Then
                ' Built on first access and cached after that. The predicate disables the command
                ' when no window is bound as its parameter.
                _CloseWin = New RelayCommand(Of Window)(AddressOf CloseWin, Function(win) win IsNot Nothing)
            End If
            Return _CloseWin
        End Get
    End Property
    Private Sub CloseWin(win As Window)
        ' Guards direct calls that bypass the can-execute check.
        If win IsNot Nothing Then
            win.Close()
        End If
    End Sub

#End Region

End Class
