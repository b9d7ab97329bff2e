' Code-behind for a WPF control bound to a CommandDefinitionViewModel. It passes check-box and
' radio-button changes to the view model's access methods, and shows or hides side panels to match
' the selected tab. It also locks one tab page when a license group is chosen. Holding left Shift
' sets the IsCopyWindow flag of WinToModuleTreeViewControl, and releasing it clears the flag. Each
' handler that uses the view model first checks that it is not Nothing.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Ixtelix.UserManagement
Imports Ixtelix.Windows.Controls

Public Class CommandDefinitionMainControl

    Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub
    ''' <summary>
    ''' Gives Nothing rather than throwing when the DataContext is unset or of another type, which
    ''' is why every caller tests it.
    ''' </summary>
    Public ReadOnly Property CommandDefinitionViewModel As CommandDefinitionViewModel
        Get
            Return TryCast(DataContext, CommandDefinitionViewModel)
        End Get
    End Property


    ''' <summary>
    ''' The Preview event tunnels, so Shift is seen even when a child has focus. The flag test skips
    ''' rewriting it on key auto-repeat. Right Shift is ignored here and on key up.
    ''' </summary>
    Private Sub CommandDefinitionMainControl_PreviewKeyDown(sender As Object, e As KeyEventArgs) Handles Me.PreviewKeyDown
        If e.Key = Key.LeftShift AndAlso WinToModuleTreeViewControl.IsCopyWindow = False Then
            WinToModuleTreeViewControl.IsCopyWindow = True
        End If
    End Sub

    Private Sub CommandDefinitionMainControl_PreviewKeyUp(sender As Object, e As KeyEventArgs) Handles Me.PreviewKeyUp
        If e.Key = Key.LeftShift AndAlso WinToModuleTreeViewControl.IsCopyWindow Then
            WinToModuleTreeViewControl.IsCopyWindow = False
        End If
    End Sub

    Private Sub CommandDefinitionMainControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Starts with the first row selected.
        lvMain.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Checking and unchecking share one path, so access is recomputed the same way in both
    ''' directions.
    ''' </summary>
    Private Sub chbCommand_Checked(sender As Object, e As RoutedEventArgs)
        ChangedCheckBox(sender)
    End Sub


    Private Sub chbCommand_Unchecked(sender As Object, e As RoutedEventArgs)
        ChangedCheckBox(sender)
    End Sub

    Private Sub ChangedCheckBox(Sender As Object)
        If TypeOf (Sender) Is CheckBox Then
            Dim CurCheckBox As CheckBox = CType(Sender, CheckBox)
            If Me.CommandDefinitionViewModel IsNot Nothing Then
                ' The box's row is the command whose access changed, also when the row was not selected.
                Me.CommandDefinitionViewModel.SelectedCmd = TryCast(CurCheckBox.DataContext, Api.UMCommand)
                ' Runs only after SelectedCmd has been assigned, so the view model acts on the
                ' command of the clicked box.
                Me.CommandDefinitionViewModel.ChangedCmdAccess()
            End If
        End If

    End Sub

    Private Sub RadioButton_Checked(sender As Object, e As RoutedEventArgs)
        If Me.CommandDefinitionViewModel IsNot Nothing Then
            If TypeOf (sender) Is RadioButton Then
                Dim ofsender As RadioButton = TryCast(sender, RadioButton)
                ' IsChecked is a nullable Boolean. The Nothing test handles the indeterminate
                ' state before it is used as a condition.
                If ofsender.IsChecked IsNot Nothing AndAlso ofsender.IsChecked Then
                    ' Both updates can run for one click when a window and a tab item are both
                    ' selected.
                    If Me.CommandDefinitionViewModel IsNot Nothing AndAlso Me.CommandDefinitionViewModel.SelectedWinToMod IsNot Nothing Then
                        Me.CommandDefinitionViewModel.ChangeWindowAccess()
                    End If
                    If Me.CommandDefinitionViewModel IsNot Nothing AndAlso Me.CommandDefinitionViewModel.SelectedTabItem IsNot Nothing Then
                        Me.CommandDefinitionViewModel.ChangeTabItemAccess()
                    End If
                End If

            End If
        End If
    End Sub

    Private Sub cboGroup_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles cboGroup.SelectionChanged
        If Me.CommandDefinitionViewModel IsNot Nothing Then
            ' A license group disables tbpLVWinToCommand and moves the view to tab index 1. Any
            ' other group enables that tab page again.
            If Me.CommandDefinitionViewModel.SelectedGroup.IsLicenseGroup Then
                tbpLVWinToCommand.IsEnabled = False
                Me.CommandDefinitionViewModel.SelTabIndex = 1
            Else
                tbpLVWinToCommand.IsEnabled = True
            End If
        End If
    End Sub

    Private Sub tcCmdDef_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles tcCmdDef.SelectionChanged
        ' Index 0 hides both panels and index 1 shows them; any other index leaves them unchanged.
        ' Hidden still keeps their layout space.
        If tcCmdDef.SelectedIndex = 0 Then
            stkgrpboxes.Visibility = Visibility.Hidden
            stkTabWinBtns.Visibility = Visibility.Hidden
        ElseIf tcCmdDef.SelectedIndex = 1 Then
            stkgrpboxes.Visibility = Visibility.Visible
            stkTabWinBtns.Visibility = Visibility.Visible
        End If
    End Sub

    Private Sub chkAdminMode_Checked(sender As Object, e As RoutedEventArgs)
        ' Skipped while IsOpeningWindow is set, so the check box's initial binding does not
        ' overwrite AdminMode. It copies AdminModeHelper.AdminMode instead of setting True.
        If Me.CommandDefinitionViewModel IsNot Nothing AndAlso Not Me.CommandDefinitionViewModel.IsOpeningWindow Then
            Me.CommandDefinitionViewModel.AdminMode = AdminModeHelper.AdminMode
        End If

    End Sub

    Private Sub chkAdminMode_UnChecked(sender As Object, e As RoutedEventArgs)
        ' Unchecking clears AdminMode even while the window is opening.
        If Me.CommandDefinitionViewModel IsNot Nothing Then
            Me.CommandDefinitionViewModel.AdminMode = False
        End If
    End Sub

End Class
