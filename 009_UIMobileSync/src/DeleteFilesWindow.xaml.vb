' A modal confirmation dialog for deleting files, offering Yes, Yes to All, No, No to All and
' Cancel. The constructor fills in the title and message and puts focus on No. Each button handler
' stores its answer in ClickResult and then closes the window. After ShowDialog returns, callers
' read ClickResult; DialogResult is True for every answer except Cancel.
Imports System.Windows.Input
Imports System.Windows.Threading
Imports Ixtelix.UserManagement.UI

Public Class DeleteFilesWindow
    Inherits UMWindowRights

    Public ClickResult As DeleteFileMsgResult

    Public Sub New(msg As String, winTitle As String)
        InitializeComponent()

        Title = winTitle
        txtMessage.Text = msg

        ' Both calls put the initial focus on No, so a key press that activates the focused button
        ' picks No rather than a deleting answer.
        btnNo.Focus()
        Keyboard.Focus(btnNo)
    End Sub

    Private Sub btnYes_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnYes.Click
        ClickResult = DeleteFileMsgResult.Yes

        DialogResult = True
        Close()
    End Sub

    Private Sub btnYesToAll_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnYesToAll.Click
        ClickResult = DeleteFileMsgResult.YesToAll

        DialogResult = True
        Close()
    End Sub

    Private Sub btnNo_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnNo.Click
        ClickResult = DeleteFileMsgResult.No

        DialogResult = True
        Close()
    End Sub

    Private Sub btnNoToAll_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnNoToAll.Click
        ClickResult = DeleteFileMsgResult.NoToAll

        DialogResult = True
        Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnCancel.Click
        ClickResult = DeleteFileMsgResult.Cancel

        DialogResult = False
        Close()
    End Sub

End Class

''' <summary>
''' Cancel is 0, the enum's default, so ClickResult reads Cancel when the window is closed without
''' pressing any button.
''' </summary>
Public Enum DeleteFileMsgResult
    Cancel = 0
    NoToAll = 1
    No = 2
    Yes = 3
    YesToAll = 4
End Enum
