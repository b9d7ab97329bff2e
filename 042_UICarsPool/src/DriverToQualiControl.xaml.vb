' Code-behind where each loaded ItemSelectControl takes focus, and cmdRemove stays enabled only
' while drivToQuali_dg has a selected item.
Imports System.Windows
Imports System.Windows.Controls
Imports Ixtelix.Windows.Controls

Partial Public Class DriverToQualiControl
    Inherits UserControl

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub iscColumn_Loaded(sender As Object, e As RoutedEventArgs)
        DirectCast(sender, ItemSelectControl).Focus()
    End Sub

    Private Sub DriverToQualiControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Set on load as well, so the button matches the initial selection before any
        ' SelectionChanged occurs.
        cmdRemove.IsEnabled = drivToQuali_dg.SelectedItem IsNot Nothing
    End Sub

    Private Sub drivToQuali_dg_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles drivToQuali_dg.SelectionChanged
        cmdRemove.IsEnabled = drivToQuali_dg.SelectedItem IsNot Nothing
    End Sub
End Class
