' Shows, for each price list type, one matching text box and one matching selection control, and
' defines event arguments that carry a price list detail item. The window reads its data from a
' PriceListViewModel held in DataContext. When the data context changes, the window moves its
' PropertyChanged subscription from the old view model to the new one and applies the field layout
' at once. Every later property change re-applies the layout. Window size and position go through
' WinStateSaver on initialization and closing, and the subscription is removed after the window
' closes.
Imports Ixtelix.Windows.Controls.Core
Imports Ixtelix.Windows.Tools
Imports Api.Pricing
Imports Ixtelix.Data.Pricing
Imports Ixtelix.UserManagement.UI
Imports Api.Common.Enumerations
Imports Api.Parts
Imports Api.Common


''' <summary>
''' Event arguments that hand one PriceListDet to handlers; the item is set once in the constructor
''' and exposed read-only.
''' </summary>
Public Class ScrollToErrorEventArgs
    Inherits EventArgs

    Private _ErrorItem As PriceListDet
    Public ReadOnly Property ErrorItem() As PriceListDet
        Get
            Return _ErrorItem
        End Get
    End Property

    Sub New(item As PriceListDet)
        _ErrorItem = item
    End Sub

End Class
Public Class CopyPriceListDetsWindow

    ''' <summary>
    ''' Returns Nothing when DataContext is empty or is not a PriceListViewModel, so every caller
    ''' checks it first.
    ''' </summary>
    Private ReadOnly Property PriceListViewModel As PriceListViewModel
        Get
            Return TryCast(Me.DataContext, PriceListViewModel)
        End Get
    End Property

#Region "Initialization"
    Private Sub CopyPriceListDetsWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        WinStateSaver.Current.GetWindowSizeAndPosition(Me)
    End Sub
    Private Sub CopyPriceListDetsWindow_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        WinStateSaver.Current.SetWindowSizeAndPosition(Me)
    End Sub
    ''' <summary>
    ''' Removes the subscription added in the data-context handler; otherwise the view model's event
    ''' keeps a reference to the closed window and keeps calling into it.
    ''' </summary>
    Private Sub CopyPriceListDetsWindow_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        If PriceListViewModel IsNot Nothing Then
            RemoveHandler PriceListViewModel.PropertyChanged, AddressOf PricelistVM_PropertyChanged
        End If
    End Sub
#End Region

    Private Sub cmdCancel_Click(sender As Object, e As RoutedEventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub


    Private Sub CopyPriceListDetsWindow_DataContextChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged

        ' Skips equal old and new values, so the handler is not added a second time and each
        ' property change runs the layout only once.
        If Not Object.Equals(e.OldValue, e.NewValue) Then

            ' Unsubscribes from the replaced view model first, so it no longer drives this
            ' window's fields.
            Dim oldViewModel As PriceListViewModel = TryCast(e.OldValue, PriceListViewModel)
            If oldViewModel IsNot Nothing Then
                RemoveHandler oldViewModel.PropertyChanged, AddressOf PricelistVM_PropertyChanged
            End If

            If PriceListViewModel IsNot Nothing Then

                AddHandler PriceListViewModel.PropertyChanged, AddressOf PricelistVM_PropertyChanged
                ' Applies the layout at once when the new view model already has a selected detail
                ' and a current price list, because no property change may follow to trigger it.
                If PriceListViewModel.SelectedPriceListDet IsNot Nothing AndAlso PriceListViewModel.CurrentPriceList IsNot Nothing Then
                    ManageActiveInputFields(PriceListViewModel.CurrentPriceList.PLType)
                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Reacts to every property name, not a specific one. The layout is re-applied only while both
    ''' a selected detail and a current price list exist; otherwise the fields keep their last
    ''' visibility.
    ''' </summary>
    Private Sub PricelistVM_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)

        If PriceListViewModel IsNot Nothing AndAlso PriceListViewModel.SelectedPriceListDet IsNot Nothing AndAlso PriceListViewModel.CurrentPriceList IsNot Nothing Then
            ManageActiveInputFields(PriceListViewModel.CurrentPriceList.PLType)
        End If

    End Sub

    ''' <summary>
    ''' Shows the text box and selector that match the price list type and collapses the others. For
    ''' example, PLType.Article makes txtArtikel and iscParts visible and collapses the remaining
    ''' six controls. PLType.None changes nothing.
    ''' </summary>
    Private Sub ManageActiveInputFields(plType As PLType)

        If plType <> PLType.None Then
            Select Case plType
                Case PLType.ObjectItem
                    txtArtikel.Visibility = Windows.Visibility.Collapsed
                    txtBehalter.Visibility = Windows.Visibility.Visible
                    txtAbfalltyp.Visibility = Windows.Visibility.Collapsed
                    txtObjectType.Visibility = Windows.Visibility.Collapsed
                    iscObjectItems.Visibility = Windows.Visibility.Visible
                    iscWasteType.Visibility = Windows.Visibility.Collapsed
                    iscParts.Visibility = Windows.Visibility.Collapsed
                    iscObjectType.Visibility = Windows.Visibility.Collapsed

                Case PLType.WasteType
                    txtArtikel.Visibility = Windows.Visibility.Collapsed
                    txtBehalter.Visibility = Windows.Visibility.Collapsed
                    txtAbfalltyp.Visibility = Windows.Visibility.Visible
                    txtObjectType.Visibility = Windows.Visibility.Collapsed
                    iscObjectItems.Visibility = Windows.Visibility.Collapsed
                    iscWasteType.Visibility = Windows.Visibility.Visible
                    iscParts.Visibility = Windows.Visibility.Collapsed
                    iscObjectType.Visibility = Windows.Visibility.Collapsed

                Case PLType.Article
                    txtArtikel.Visibility = Windows.Visibility.Visible
                    txtBehalter.Visibility = Windows.Visibility.Collapsed
                    txtAbfalltyp.Visibility = Windows.Visibility.Collapsed
                    txtObjectType.Visibility = Windows.Visibility.Collapsed
                    iscObjectItems.Visibility = Windows.Visibility.Collapsed
                    iscWasteType.Visibility = Windows.Visibility.Collapsed
                    iscParts.Visibility = Windows.Visibility.Visible
                    iscObjectType.Visibility = Windows.Visibility.Collapsed

                Case PLType.ObjectType
                    txtArtikel.Visibility = Windows.Visibility.Collapsed
                    txtBehalter.Visibility = Windows.Visibility.Collapsed
                    txtAbfalltyp.Visibility = Windows.Visibility.Collapsed
                    txtObjectType.Visibility = Windows.Visibility.Visible
                    iscObjectItems.Visibility = Windows.Visibility.Collapsed
                    iscWasteType.Visibility = Windows.Visibility.Collapsed
                    iscParts.Visibility = Windows.Visibility.Collapsed
                    iscObjectType.Visibility = Windows.Visibility.Visible

                Case Else
                    txtArtikel.Visibility = Windows.Visibility.Collapsed
                    txtBehalter.Visibility = Windows.Visibility.Collapsed
                    txtAbfalltyp.Visibility = Windows.Visibility.Collapsed
                    iscObjectItems.Visibility = Windows.Visibility.Collapsed
                    iscWasteType.Visibility = Windows.Visibility.Collapsed
                    iscParts.Visibility = Windows.Visibility.Collapsed

            End Select
        End If

    End Sub

End Class
