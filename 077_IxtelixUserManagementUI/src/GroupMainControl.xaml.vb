' Code-behind for the groups screen, which decides which fields in the nested details control may
' be edited. Changing the current group or toggling the admin-mode checkbox updates the view
' model's AdminMode and then calls ChangeIsEnableControls. That method reads AdminMode and
' CurrentGroup to lock or unlock the name, license and observations fields.
Imports System.Windows
Imports System.Windows.Controls
Public Class GroupMainControl
  Inherits Ixtelix.Windows.Controls.MainControl

  ''' <summary>
  ''' Returns Nothing when DataContext is not a GroupViewModel, so every caller checks it first.
  ''' </summary>
  Private ReadOnly Property GroupViewModel() As GroupViewModel
    Get
      Return TryCast(DataContext, GroupViewModel)
    End Get
  End Property

  Private Sub GroupMainControl_CurrentChanged(sender As Object, e As RoutedEventArgs) Handles Me.CurrentChanged
    If GroupViewModel IsNot Nothing Then
      ChangeIsEnableControls()
    End If
  End Sub

  Private Sub chkAdminMode_Checked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
    If GroupViewModel IsNot Nothing Then
      ' AdminMode comes from AdminModeHelper, not from the checkbox state, so checking the box may
      ' still leave it False.
      GroupViewModel.AdminMode = Ixtelix.Windows.Controls.AdminModeHelper.AdminMode()
      If GroupViewModel.AdminMode Then
        CtrlGrpDetails.stkLicenseGrp.Visibility = System.Windows.Visibility.Visible
      End If
      ChangeIsEnableControls()
    End If
  End Sub

  Private Sub chkAdminMode_UnChecked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
    If GroupViewModel IsNot Nothing Then
      GroupViewModel.AdminMode = False
    End If
    ChangeIsEnableControls()
  End Sub

  Private Sub ChangeIsEnableControls()
    If GroupViewModel IsNot Nothing AndAlso GroupViewModel.CurrentGroup IsNot Nothing Then
      ' Outside admin mode, the Administrator group and license groups get all three fields
      ' locked.
      If GroupViewModel.CurrentGroup.Groupname = "Administrator" OrElse GroupViewModel.CurrentGroup.IsLicenseGroup Then
        If Not GroupViewModel.AdminMode Then 'sono visualizzate in modalita readonly anche per utenti non loggati come admin
          CtrlGrpDetails.tbGroupName.IsReadOnly = True
          CtrlGrpDetails.stkLicenseGrp.IsEnabled = False
          CtrlGrpDetails.tb_Observations.IsReadOnly = True
          Return
        End If
      End If
      ' In admin mode, Administrator still keeps its name and license settings locked. A license
      ' group such as "Sales" becomes fully editable.
      If GroupViewModel.CurrentGroup.Groupname = "Administrator" Then
        CtrlGrpDetails.tbGroupName.IsReadOnly = True
        CtrlGrpDetails.stkLicenseGrp.IsEnabled = False
      Else
        CtrlGrpDetails.tbGroupName.IsReadOnly = False
        CtrlGrpDetails.stkLicenseGrp.IsEnabled = True
      End If
      CtrlGrpDetails.tb_Observations.IsReadOnly = False
    End If
  End Sub

End Class
