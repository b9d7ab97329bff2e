' Dialog for creating or editing a SystemModule taken from the DataContext, which reports the
' outcome through DialogResult. EditMode must be set before the window loads, because the Loaded
' handler reads it to switch the title and hide the module-number field. Save and Cancel set a
' flag before closing so that the Closing handler lets them through. Any other close asks whether
' to save, and it validates with DataUIHelper.CheckData before accepting.
Imports System.ComponentModel
Imports System.Windows
Imports Ixtelix.Data.Windows.Tools
Imports Api.AppSettings
Imports Ixtelix.UserManagement.UI
Imports Ixtelix.Windows.Controls.Core

Public Class SystemModuleWindow
    Inherits UMWindowRights

    ''' <summary>
    ''' Set only by the button handlers just before Close, so Closing skips the save prompt.
    ''' </summary>
    Private buttonClicked As Boolean

    Sub New()
        buttonClicked = False
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent() 'NOTRANS
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub

    Private ReadOnly Property SystemModule As SystemModule
        Get
            ' Nothing when the DataContext holds some other type.
            Return TryCast(DataContext, SystemModule)
        End Get
    End Property

    Private _editMode As Boolean
    Public Property EditMode As Boolean
        Get
            Return _editMode
        End Get
        Set(value As Boolean)
            _editMode = value
        End Set
    End Property

    Private Sub SystemModuleWindow_loaded(sender As Object, e As RoutedEventArgs) _
        Handles MyBase.Loaded
        If EditMode Then
            tbTitle.Text = AppSettingsStrings.EditModuleWindowTitile
            txtModuleNbr.Visibility = Visibility.Collapsed
            lbModuleNbr.Visibility = Visibility.Collapsed
            ' The parent module controls appear only when ParentModuleNbr converts to True.
            If SystemModule.ParentModuleNbr Then
                lbParentModule.Visibility = Visibility.Visible
                iscParentModule.Visibility = Visibility.Visible
            End If
        End If
    End Sub

    Private Sub SystemModulesWindow_Closing(sender As Object, e As CancelEventArgs) _
        Handles Me.Closing
        If buttonClicked Then Return
        Select Case MessageBox.Show(AppSettingsStrings.MsgQuestionSaveNewModule, Title _
            , MessageBoxButton.YesNoCancel, MessageBoxImage.Question, MessageBoxResult.Cancel)
            ' Cancel is also the default result, so dismissing the message box keeps the window
            ' open.
            Case MessageBoxResult.Cancel
                e.Cancel = True
            Case MessageBoxResult.Yes
                ' Invalid data cancels the close so the user can correct it.
                If Not DataUIHelper.CheckData(SystemModule, Title, True, True) Then
                    e.Cancel = True
                Else
                    DialogResult = True
                End If
            Case MessageBoxResult.No
                DialogResult = False
        End Select
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As RoutedEventArgs) _
        Handles btnCancel.Click
        buttonClicked = True
        DialogResult = False
        Close()
    End Sub

    Private Sub btnSave_Click(sender As Object, e As RoutedEventArgs) _
        Handles btnSave.Click
        If Not DataUIHelper.CheckData(SystemModule, Title, True, True) Then
            ' Failed validation leaves the window open and unflagged.
            txtModuleNbr.Focus()
            Return
        End If
        buttonClicked = True
        DialogResult = True
        Close()
    End Sub

End Class
