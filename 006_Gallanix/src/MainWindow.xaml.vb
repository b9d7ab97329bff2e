' Runs the main window's startup and shutdown. On initialization it titles the window with the
' application title and the running executable's file version, then restores the saved size and
' position. On closing it saves the placement, writes an application-close entry through the
' user-management manager, and asks the user to confirm. On Yes it closes all other windows,
' deletes a fixed set of temp folders and ends the process; on No, or if a window refuses to
' close, the close is cancelled.
Imports System.ComponentModel
Imports Ixtelix.UserManagement.Api
Imports Ixtelix.UserManagement.UI
Imports Ixtelix.Windows.Tools
Imports UI.Common

Partial Public Class MainWindow
    Inherits UMWindowRights

    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        ' In the designer the rest is skipped, so the title and saved placement apply only at run
        ' time.
        If (DesignerProperties.GetIsInDesignMode(Me)) Then Return
        Dim Info = FileVersionInfo.GetVersionInfo(Process.GetCurrentProcess.MainModule.FileName)
        Dim Version = $"V{Info.FileMajorPart}.{Info.FileMinorPart}.{Info.FileBuildPart}.{Info.FilePrivatePart} Build {Info.FileBuildPart}"
        Title = $"{AppStrings.AppTitle} - {Version}"
        WinStateSaver.Current.GetWindowSizeAndPosition(Me)
    End Sub

    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        WinStateSaver.Current.SetWindowSizeAndPosition(Me)

        Dim DirectoriesToDelete As New List(Of String)
        Dim TmpDirStr = System.IO.Path.GetTempPath()

        DirectoriesToDelete.Add(IO.Path.Combine(TmpDirStr, "ATQRTmp"))
        DirectoriesToDelete.Add(IO.Path.Combine(TmpDirStr, "IxtelixLogFile"))
        DirectoriesToDelete.Add(IO.Path.Combine(TmpDirStr, "IxtelixTemp"))
        DirectoriesToDelete.Add(IO.Path.Combine(TmpDirStr, "AtEmailTemp"))
        DirectoriesToDelete.Add(IO.Path.Combine(TmpDirStr, "AtMobile"))

        Try
            ' Written before the confirmation, so it is recorded even when the user answers No;
            ' any exception is swallowed so logging cannot block closing.
            MainApp.Instance.UMManager.CreateLCProofEntry(EntryType.ApplicationClose, False, MainApp.Instance.UMManager.LoggedUser?.Login, CInt(MainApp.Instance.Application.LicensingManager.LicReaderManager.License?.APPCode), "")
        Catch ex As Exception

        End Try

        Select Case System.Windows.Forms.MessageBox.Show(AppStrings.MsgQuestionSureWantToQuitApp, UIHelper.GetWindowTitle(Me), System.Windows.Forms.MessageBoxButtons.YesNo)
            Case System.Windows.Forms.DialogResult.Yes
                ' If any window refuses to close, the shutdown is cancelled and the temp folders
                ' stay.
                If Not UI.Common.WindowsManager.CloseAllWindows() Then
                    e.Cancel = True
                    Return
                End If
                For Each DirectoryPath In DirectoriesToDelete
                    TryDeleteDirectory(DirectoryPath)
                Next
                ' Ends the process directly instead of letting the close finish.
                Environment.Exit(0)
            Case System.Windows.Forms.DialogResult.No
                e.Cancel = True
                Return
        End Select
    End Sub

    ''' <summary>
    ''' Deletes the folder recursively and ignores failures such as locked files, so cleanup never
    ''' stops the exit.
    ''' </summary>
    Private Sub TryDeleteDirectory(path As String)
        If IO.Directory.Exists(path) Then
            Try
                IO.Directory.Delete(path, True)
            Catch ex As Exception

            End Try
        End If
    End Sub

End Class
