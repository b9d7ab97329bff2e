' Shows an authorization dialog that either logs in a user or re-verifies the user who is already
' logged in. The choice depends on whether the security manager has an active user ID. On success
' the authenticated user is stored in AuthUserInfo, DialogResult becomes True and the window
' closes. On failure the error text is shown and the window stays open for another try. If the
' login dialog is cancelled, the window closes with DialogResult False.
Imports Ixtelix.Core.Logging
Imports Ixtelix.Core.Wpf
Imports Ixtelix.ReportServer.Api
Imports Ixtelix.ReportServer.UI
Imports  Api.CashDesk
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Tools
Imports  Api 

Imports System.Windows
Imports Ixtelix.UserManagement.UI
Imports Ixtelix.UserManagement.Api

Partial Public Class AuthorizeWindow
    Inherits IxtelixWindow

    Private ReadOnly _app As Api.Application

    Public Property Title2 As String
        Get
            Return CashDeskStrings.AuthUserWinTitle
        End Get
        Set(value As String)

        End Set
    End Property

    Public Property AuthUserInfo As IUserInfo

    Sub New(ByVal app As Api.Application)

        InitializeComponent()
        _app = app
    End Sub

    Private Sub BtnAuthorize_Click(sender As Object, e As RoutedEventArgs) Handles BtnAuthorize.Click

        ClearErrors()

        Dim welcomMsg As String
        Dim authTitle As String
        Dim userInfo As IUserInfo = Nothing
        Dim errorMsg As String = String.Empty

        ' An empty GUID means no user is logged in yet, so a full login dialog is shown.
        If _app.SecurityManager.ActiveUserID = Guid.Empty Then
            welcomMsg = CashDeskStrings.WelcomeMsg
            authTitle = CashDeskStrings.AuthUserWinTitle

            Dim sucess = UserManagementUiHelper.ShowLoginDialog(_app.SecurityManager, errorMsg, userInfo, BtnCancel)
            ' A failed login with no user returned counts as a cancel, so the caller gets
            ' DialogResult False.
            If sucess = False AndAlso userInfo Is Nothing Then
                Me.DialogResult = False
                Me.Close()
                Return
            End If
            ' A failed login that still returned a user is discarded, so the error branch below
            ' shows errorMsg instead.
            If sucess = False Then
                userInfo = Nothing
            End If

        Else

            welcomMsg = CashDeskStrings.VerificationMessage
            authTitle = CashDeskStrings.AuthenticationTitle

            ' A user is already logged in, so only that user's credentials are checked again,
            ' looked up by the active user name.
            userInfo = Api.UserManagementService.AuthenticateUser(_app.SecurityManager, GuiderWebApp.UserManage, _app.SecurityManager.ActiveUser.UserName, BtnCancel, errorMsg)
        End If

        Me.Title = authTitle
        TxtWelcome.Text = welcomMsg

        ' Callers should read AuthUserInfo only after DialogResult is True; otherwise it keeps its
        ' previous value.
        If Not userInfo Is Nothing Then
            AuthUserInfo = userInfo
            lblError.Content = String.Empty
            Me.DialogResult = True
            Me.Close()
        Else
            DisplayError(String.Format(errorMsg))
            Return
        End If
    End Sub
End Class
