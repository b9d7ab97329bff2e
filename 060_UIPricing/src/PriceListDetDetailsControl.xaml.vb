' Shows one PriceListDet, taken from the DataContext, and switches which input fields are enabled
' or visible based on the PLType of that line's parent price list. When the DataContext changes,
' the control unsubscribes from the old item's PropertyChanged, subscribes to the new item, and
' applies the field layout. Each later property change on the item applies the layout again. On
' load, the price box gets a shared digits validation, and a separate handler blocks typed text
' that is not a digit.
Imports System.Windows
Imports System.Windows.Controls
Imports Api.Pricing
Imports Ixtelix.Windows.Tools
Imports UI.Common

Public Class PriceListDetDetailsControl
   Inherits UserControl

#Region "Public Properties"

   ''' <summary>
   ''' Reads the hosting window's DataContext and returns Nothing when no window is found or the
   ''' context is not a PriceListViewModel.
   ''' </summary>
   Private ReadOnly Property PriceListViewModel As PriceListViewModel
      Get
         Return TryCast(UIHelper.GetWindow(Me)?.DataContext, PriceListViewModel)
      End Get
   End Property
#End Region

#Region "Public Properties"

   ''' <summary>
   ''' Returns Nothing when the DataContext is not a PriceListDet, so callers must check it first.
   ''' </summary>
   Private ReadOnly Property PriceListDet As PriceListDet
      Get
         Return TryCast(DataContext, PriceListDet)
      End Get
   End Property
#End Region

#Region "Private and Friend Methods"

   Private Sub PriceListDetDetailsControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

      ' Runs on every Loaded event, so the validation is assigned each time the control enters the
      ' visual tree.
      Call TextBoxValidations.AssignValidation(txbPrice, TextBoxValidations.TxbValidationType.ValidateOnlyNumbersStr)

   End Sub

   Private Sub PriceListDetDetailsControl_DataContextChanged(sender As Object, e As DependencyPropertyChangedEventArgs) _
      Handles Me.DataContextChanged

      ' Skips re-wiring when the same object is set again, which would otherwise attach a second
      ' handler.
      If Not Equals(e.OldValue, e.NewValue) Then

         Dim priceListDetOld = TryCast(e.OldValue, PriceListDet)
         If priceListDetOld IsNot Nothing Then
            ' Detaching keeps a previously shown item from continuing to drive this control's
            ' layout.
            RemoveHandler priceListDetOld.PropertyChanged, AddressOf PriceListDet_PropertyChanged
         End If

         Dim priceListDetChanged = TryCast(Me.DataContext, PriceListDet)
         If priceListDetChanged IsNot Nothing Then

            AddHandler priceListDetChanged.PropertyChanged, AddressOf PriceListDet_PropertyChanged

            ' Without a parent price list there is no type to apply, so the fields keep whatever
            ' state the last call left.
            If PriceListDet IsNot Nothing AndAlso PriceListDet.PriceList IsNot Nothing Then
               Call ManageActiveInputFields(PriceListDet.PriceList.PLType)
            End If
         End If
      End If
   End Sub

   Private Sub PriceListDet_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)

      ' Reacts to any property name, so changing PriceList to one of type Article immediately
      ' switches from the weight range to the number range.
      If PriceListDet IsNot Nothing AndAlso PriceListDet.PriceList IsNot Nothing Then
         Call ManageActiveInputFields(PriceListDet.PriceList.PLType)
      End If
   End Sub

   Private Sub ManageActiveInputFields(priceListType As PLType)

      ' COMPLETE changes nothing here, leaving the enabled and visible states from the previous
      ' item or type.
      If Not priceListType = PLType.COMPLETE Then

         Select Case priceListType

            ' Tour-based lines are priced by weight range and a container object item, so the
            ' count range is disabled.
            Case PLType.WithTour

               txtWeightFrom.IsEnabled = True
               txtWeightTo.IsEnabled = True
               txtNbrFrom.IsEnabled = False
               txtNbrTo.IsEnabled = False
               txtArtikel.Visibility = Visibility.Collapsed
               txtBehalter.Visibility = Visibility.Visible
               txtAbfalltyp.Visibility = Visibility.Collapsed
               txtObjectType.Visibility = Visibility.Collapsed
               iscObjectItems.Visibility = Visibility.Visible
               iscWasteType.Visibility = Visibility.Collapsed
               iscParts.Visibility = Visibility.Collapsed
               iscObjectType.Visibility = Visibility.Collapsed

               If PriceListDet.ObjectItem IsNot Nothing Then
                  Dim oi = TryCast(PriceListDet.ObjectItem, Api.Parts.ObjectItem)
                  ' Presets the tax key selector from the selected object item.
                  iscIdentTaxKey.SelectedValue = oi.IdentTaxKey
               End If

            ' Same weight-range setup as WithTour, but the item is chosen by waste type instead of
            ' a container.
            Case PLType.WithoutTour

               txtWeightFrom.IsEnabled = True
               txtWeightTo.IsEnabled = True
               txtNbrFrom.IsEnabled = False
               txtNbrTo.IsEnabled = False
               txtArtikel.Visibility = Visibility.Collapsed
               txtBehalter.Visibility = Visibility.Collapsed
               txtAbfalltyp.Visibility = Visibility.Visible
               txtObjectType.Visibility = Visibility.Collapsed
               iscObjectItems.Visibility = Visibility.Collapsed
               iscWasteType.Visibility = Visibility.Visible
               iscParts.Visibility = Visibility.Collapsed
               iscObjectType.Visibility = Visibility.Collapsed

            ' Articles use a quantity range instead of a weight range, the reverse of the other
            ' types.
            Case PLType.Article

               txtWeightFrom.IsEnabled = False
               txtWeightTo.IsEnabled = False
               txtNbrFrom.IsEnabled = True
               txtNbrTo.IsEnabled = True
               txtArtikel.Visibility = Visibility.Visible
               txtBehalter.Visibility = Visibility.Collapsed
               txtAbfalltyp.Visibility = Visibility.Collapsed
               txtObjectType.Visibility = Visibility.Collapsed
               iscObjectItems.Visibility = Visibility.Collapsed
               iscWasteType.Visibility = Visibility.Collapsed
               iscParts.Visibility = Visibility.Visible
               iscObjectType.Visibility = Visibility.Collapsed

               If PriceListDet.Part IsNot Nothing Then
                  Dim p = TryCast(PriceListDet.Part, Api.Parts.Part)
                  ' For articles, the tax key comes from the part's TaxCodeER.
                  iscIdentTaxKey.SelectedValue = p.TaxCodeER
               End If

            ' Object types use the weight range and show the object type selector.
            Case PLType.ObjectType

               txtWeightFrom.IsEnabled = True
               txtWeightTo.IsEnabled = True
               txtNbrFrom.IsEnabled = False
               txtNbrTo.IsEnabled = False
               txtArtikel.Visibility = Visibility.Collapsed
               txtBehalter.Visibility = Visibility.Collapsed
               txtAbfalltyp.Visibility = Visibility.Collapsed
               txtObjectType.Visibility = Visibility.Visible
               iscObjectItems.Visibility = Visibility.Collapsed
               iscWasteType.Visibility = Visibility.Collapsed
               iscParts.Visibility = Visibility.Collapsed
               iscObjectType.Visibility = Visibility.Visible

            ' Unknown types disable both ranges and hide every selector, but iscIdentTaxKey is
            ' left untouched.
            Case Else
               ' deactivate all

               txtWeightFrom.IsEnabled = False
               txtWeightTo.IsEnabled = False
               txtNbrFrom.IsEnabled = False
               txtNbrTo.IsEnabled = False
               txtArtikel.Visibility = Visibility.Collapsed
               txtBehalter.Visibility = Visibility.Collapsed
               txtAbfalltyp.Visibility = Visibility.Collapsed
               iscObjectItems.Visibility = Visibility.Collapsed
               iscWasteType.Visibility = Visibility.Collapsed
               iscParts.Visibility = Visibility.Collapsed
               txtObjectType.Visibility = Visibility.Collapsed
               iscObjectType.Visibility = Visibility.Collapsed

         End Select
      End If
   End Sub

   Private Sub NumberValidationTextBox(sender As Object, e As Input.TextCompositionEventArgs)

      ' The pattern matches any character that is not a digit. Setting Handled then drops that
      ' input, so "7" passes while ",", "." or "-" are rejected.
      Dim regex = New Text.RegularExpressions.Regex("[^0-9]")
      e.Handled = regex.IsMatch(e.Text)

   End Sub
#End Region

End Class
