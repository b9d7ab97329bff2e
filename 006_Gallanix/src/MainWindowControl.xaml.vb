' Code-behind for the main window's user control: it accepts dropped buttons or text blocks onto
' the favourites tab, and on load picks which tab opens from the MainApp view model.
Imports Api.Base
Imports Api.CashDesk
Imports UI.CashDesk
Imports UI.Disposition
Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' Interaction logic for MainWindowControl.xaml
''' </summary>
Partial Public Class MainWindowControl
    Inherits UserControl

#Region "Constructor"

    Public Sub New()
        InitializeComponent()
    End Sub

#End Region '"Constructor"

#Region "Methods"

    Private Sub tbpFav_Drop(sender As Object, e As DragEventArgs) Handles tbpFav.Drop
        ' A dropped Button is preferred; a TextBlock is used only when the data holds no Button.
        Dim btn As Object = TryCast(e.Data, DataObject).GetData(GetType(Button))
        If btn Is Nothing Then btn = TryCast(e.Data, DataObject).GetData(GetType(System.Windows.Controls.TextBlock))

        If btn IsNot Nothing Then
            TryCast(DataContext, MainApp).AddToFavourites(TryCast(btn, FrameworkElement))
        End If
    End Sub

    Private Sub MainWindowControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' The designer has no MainApp context, so the tab logic is skipped there.
        If ComponentModel.DesignerProperties.GetIsInDesignMode(Me) Then Return

        Dim vm = TryCast(DataContext, MainApp)

        If vm IsNot Nothing Then
            ' Both rules fall back to tab 1. For example, SelectedTabIndex 3, or 0 with no
            ' favourites, opens tab 1; the view model's value is not changed.
            If vm.SelectedTabIndex >= 2 Then
                tabControl.SelectedIndex = 1
            End If

            If vm.SelectedTabIndex = 0 AndAlso vm.UserMenuFavorites.Count = 0 Then
                tabControl.SelectedIndex = 1
            End If
        End If
    End Sub

#End Region '"Methods"
End Class
