Imports System.ComponentModel
Imports Ixtelix.UserManagement.Api
Imports System.Runtime.CompilerServices
Imports Ixtelix.Windows.Controls.Core
Imports System.Windows
Imports System.Windows.Input

''' <summary>
''' Backs the login dialog: it pre-fills the last user, picks the check path from IsUserADLogin, and
''' sets Manager.LoggedUser when a check passes.
''' </summary>
Public Class LoginViewModel
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' IsUserADLogin starts True, which makes SignIn use the login-and-password path until
    ''' FindIsADLogin is called.
    ''' </summary>
    Public Sub New(manger As UserMngmtManager)
        _Manager = manger
        _isUserADLogin = True
        ' LastLoggedUser returns String.Empty when no user is found, and UserName then stays
        ' Nothing.
        If Not String.Equals(LastLoggedUser, String.Empty) Then _userName = LastLoggedUser
    End Sub

    Private _Manager As UserMngmtManager
    Public ReadOnly Property Manager As UserMngmtManager
        Get
            Return _Manager
        End Get
    End Property

    Private ReadOnly Property LastLoggedUser As String
        Get
            ' For each user, takes the largest SignOnOffTime among UMLCProofs whose APPLogin
            ' equals that user's login, orders users by that time descending and keeps the first;
            ' e.g. proofs at 09:00 for "a" and 11:00 for "b" yield "b". The query reruns on every
            ' read.
            Dim LatestLoggedUser = (From user In Manager.UMUsers
                Let LastLogin = (From proof In Manager.UMLCProofs Where proof.APPLogin = user.Login).Max(Function(proof) proof.SignOnOffTime)
                Select user, LastLogin).OrderByDescending(Function(x) x.LastLogin).FirstOrDefault
            Return If(LatestLoggedUser?.user Is Nothing, String.Empty, LatestLoggedUser.user.Login)
        End Get
    End Property

    Private Property _userName As String
    Public Property UserName As String
        Get
            Return _userName
        End Get
        Set(value As String)
            If Not Object.Equals(_userName, value) Then
                _userName = value
                ' CallerMemberName supplies "UserName" as the property name in the event.
                OnPropertyChanged()
            End If
        End Set
    End Property

    Private Property _userPassword As String
    Public Property UserPassword As String
        Get
            Return _userPassword
        End Get
        Set(value As String)
            If Not Object.Equals(_userPassword, value) Then
                _userPassword = value
                OnPropertyChanged()
            End If
        End Set
    End Property

    Private Property _isUserADLogin As Boolean
    Public Property IsUserADLogin As Boolean
        Get
            Return _isUserADLogin
        End Get
        Set(value As Boolean)
            If Not Object.Equals(_isUserADLogin, value) Then
                _isUserADLogin = value
                OnPropertyChanged()
            End If
        End Set
    End Property

    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    Protected Sub OnPropertyChanged(<CallerMemberName> Optional propertyName As String = Nothing)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    ''' <summary>
    ''' A message is shown only for an inactive user; an unknown login or a wrong password returns
    ''' False without one. On success DialogResult is set to True before closing, so the caller of
    ''' ShowDialog sees a successful login.
    ''' </summary>
    Friend Function CheckLogin(win As Window) As Boolean
        Dim isInactive As Boolean
        If Not SignIn(isInactive) Then
            If isInactive Then
                MessageBox.Show(UserManagementStrings.MsgInactiveUser, UserManagementStrings.TitleInactiveUser, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End If
            Return False
        End If
        win.DialogResult = True
        win.Close()
        Return True
    End Function

    ''' <summary>
    ''' Sets LoggedUser to the user the typed login names: a directory user when it is the current
    ''' Windows account, any other user when the password matches. An inactive user is refused
    ''' (isInactive True). No WPF type, so the rule runs without a window.
    ''' </summary>
    Friend Function SignIn(ByRef isInactive As Boolean) As Boolean
        isInactive = False
        ' With IsUserADLogin False, only a user flagged IsADLogin whose login is the current
        ' Windows account is accepted, and no password is compared.
        If Not IsUserADLogin Then
            Dim usr = Manager.UMUsers.FirstOrDefault(Function(User) User.Login = UserName AndAlso User.IsADLogin)
            If usr Is Nothing OrElse Not IsCurrentWindowsAccount(usr.Login) Then Return False
            If usr.IsInactiv Then
                isInactive = True
                Return False
            End If
            Manager.LoggedUser = usr
            Return True
        End If
        ' Otherwise login and password must both equal a stored user's values; IsADLogin is not
        ' looked at on this path.
        Dim user2 = Manager.UMUsers.FirstOrDefault(Function(User) User.Login = UserName AndAlso User.Password = UserPassword)
        If user2 Is Nothing Then Return False
        If user2.IsInactiv Then
            isInactive = True
            Return False
        End If
        Manager.LoggedUser = user2
        Return True
    End Function

    ''' <summary>
    ''' Accepts either the bare account name or domain\account, ignoring case; e.g. account "user1"
    ''' in domain "DOM" matches both "user1" and "dom\USER1".
    ''' </summary>
    Private Shared Function IsCurrentWindowsAccount(login As String) As Boolean
        If String.IsNullOrEmpty(login) Then Return False
        Dim accountName = Environment.UserName
        Dim qualifiedName = Environment.UserDomainName & "\" & accountName
        Return String.Equals(login, accountName, StringComparison.OrdinalIgnoreCase) OrElse
            String.Equals(login, qualifiedName, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Sets IsUserADLogin to False when UserName belongs to a user flagged IsADLogin and to True
    ''' otherwise, which decides the branch SignIn takes.
    ''' </summary>
    Friend Sub FindIsADLogin()
        Dim user2 = Manager.UMUsers.FirstOrDefault(Function(User) User.Login = UserName AndAlso User.IsADLogin)
        IsUserADLogin = user2 Is Nothing
    End Sub

    Private _Close As ICommand
    Public ReadOnly Property CloseCommand As ICommand
        Get
            ' Always executable; a Nothing parameter makes Close return early.
            If _Close Is Nothing Then _Close = New RelayCommand(Of Object)(AddressOf Close, Function() True)
            Return _Close
        End Get
    End Property

    Private Sub Close(win As Window)
        If win Is Nothing Then Return
        ' DialogResult False tells the caller of ShowDialog that the login was cancelled.
        win.DialogResult = False
        win.Close()
    End Sub

End Class
