' Sets up the detail panel of the VAT converter for whichever tab the bound view model reports.
' There are up to four tax slots. Each slot is an old/new selector pair, a label, a filter
' checkbox and a grid column, named with suffixes 1 (no suffix) to 4. When the panel loads, a
' `Select` on `SelectedTabIndex` decides which slots are visible and writes fixed header texts
' into the labels and columns. After that, the filter checkboxes enable or disable their slot's
' selector pair and recolour its label. The generic check handlers pass every change to the view
' model's `UpdateAllSelected`. All view-model access goes through the `DataContext` cast, so
' nothing reaches the view model until `DataContext` holds a `VatConverterViewModel`.
Imports System.Windows.Controls

Public Class ConverterDetailsControl

    ''' <summary>
    ''' Repeats the `TryCast` on every access, so it returns `Nothing` whenever `DataContext` is
    ''' unset or is another type instead of throwing. Every caller checks for `Nothing` before use.
    ''' </summary>
    Private ReadOnly Property VatConverterViewModel() As VatConverterViewModel
        Get
            Return TryCast(DataContext, VatConverterViewModel)
        End Get
    End Property

    ''' <summary>
    ''' The layout is applied only when `Loaded` fires, which WPF can raise again if the control is
    ''' re-added to the visual tree. A later change to `SelectedTabIndex` while the panel stays
    ''' loaded is not reflected. Slot 1's selectors and label are never hidden here; only their
    ''' enabled state and text change.
    ''' </summary>
    Private Sub ConverterDetailsControl_Loaded(sender As Object, e As Windows.RoutedEventArgs) Handles Me.Loaded
        ' Without a matching view model, nothing below runs and the controls keep the state
        ' declared in the markup.
        If VatConverterViewModel IsNot Nothing Then

            ' Tabs 0 and 1 show two slots, tab 4 shows all four, and tab 2 shows only column 3.
            ' Tabs 3, 5, 6, 7 and 8 show only column 1 headed "MwSt-Code". Any other index matches
            ' no `Case` and changes nothing.
            Select Case VatConverterViewModel.SelectedTabIndex

                ' Two-slot layout: slots 1 and 2 get their selectors, labels, filter checkboxes
                ' and grid columns, and slots 3 and 4 are collapsed.
                Case 0
                    SelectedNewTax2.Visibility = Windows.Visibility.Visible
                    SelectedNewTax3.Visibility = Windows.Visibility.Collapsed
                    SelectedNewTax4.Visibility = Windows.Visibility.Collapsed

                    SelectedOldTax2.Visibility = Windows.Visibility.Visible
                    SelectedOldTax3.Visibility = Windows.Visibility.Collapsed
                    SelectedOldTax4.Visibility = Windows.Visibility.Collapsed

                    VatTextName2.Visibility = Windows.Visibility.Visible
                    VatTextName3.Visibility = Windows.Visibility.Collapsed
                    VatTextName4.Visibility = Windows.Visibility.Collapsed

                    chkFilterTaxSelected.Visibility = Windows.Visibility.Visible
                    chkFilterTaxSelected2.Visibility = Windows.Visibility.Visible
                    chkFilterTaxSelected3.Visibility = Windows.Visibility.Collapsed
                    chkFilterTaxSelected4.Visibility = Windows.Visibility.Collapsed


                    ' Clears the select-all box on every load, so its checked state never carries
                    ' over into a newly configured tab.
                    chkAll.IsChecked = False
                    dgcTax1.Visibility = Windows.Visibility.Visible
                    dgcTax2.Visibility = Windows.Visibility.Visible
                    dgcTax3.Visibility = Windows.Visibility.Collapsed
                    dgcTax4.Visibility = Windows.Visibility.Collapsed

                    VatTextName1.Text = "Preise MwSt. VK"
                    VatTextName2.Text = "Preise MwSt. EK"

                    ' Each header is copied from its label's text instead of repeating the
                    ' literal, so the column header and the label above the selectors always read
                    ' the same.
                    dgcTax1.Header = VatTextName1.Text
                    dgcTax2.Header = VatTextName2.Text

                ' Same visibility as tab 0 with different texts; the statements run in another
                ' order, but each sets an independent property, so the end state matches.
                Case 1
                    SelectedNewTax2.Visibility = Windows.Visibility.Visible
                    SelectedNewTax3.Visibility = Windows.Visibility.Collapsed
                    SelectedNewTax4.Visibility = Windows.Visibility.Collapsed

                    SelectedOldTax2.Visibility = Windows.Visibility.Visible
                    SelectedOldTax3.Visibility = Windows.Visibility.Collapsed
                    SelectedOldTax4.Visibility = Windows.Visibility.Collapsed

                    VatTextName2.Visibility = Windows.Visibility.Visible
                    VatTextName3.Visibility = Windows.Visibility.Collapsed
                    VatTextName4.Visibility = Windows.Visibility.Collapsed

                    chkFilterTaxSelected.Visibility = Windows.Visibility.Visible
                    chkFilterTaxSelected2.Visibility = Windows.Visibility.Visible
                    chkFilterTaxSelected3.Visibility = Windows.Visibility.Collapsed
                    chkFilterTaxSelected4.Visibility = Windows.Visibility.Collapsed

                    VatTextName1.Text = "Preis"
                    VatTextName2.Text = "Montagegebühren"

                    dgcTax1.Header = VatTextName1.Text
                    dgcTax2.Header = VatTextName2.Text

                    chkAll.IsChecked = False

                    dgcTax1.Visibility = Windows.Visibility.Visible
                    dgcTax2.Visibility = Windows.Visibility.Visible
                    dgcTax3.Visibility = Windows.Visibility.Collapsed
                    dgcTax4.Visibility = Windows.Visibility.Collapsed

                ' Hides every filter checkbox, including slot 1's, and every slot 2–4 control, and
                ' shows only grid column 3. `VatTextName1.Text` is not touched here, so it keeps
                ' whatever text it had before.
                Case 2
                    SelectedNewTax2.Visibility = Windows.Visibility.Collapsed
                    SelectedNewTax3.Visibility = Windows.Visibility.Collapsed
                    SelectedNewTax4.Visibility = Windows.Visibility.Collapsed

                    SelectedOldTax2.Visibility = Windows.Visibility.Collapsed
                    SelectedOldTax3.Visibility = Windows.Visibility.Collapsed
                    SelectedOldTax4.Visibility = Windows.Visibility.Collapsed

                    VatTextName2.Visibility = Windows.Visibility.Collapsed
                    VatTextName3.Visibility = Windows.Visibility.Collapsed
                    VatTextName4.Visibility = Windows.Visibility.Collapsed

                    chkFilterTaxSelected.Visibility = Windows.Visibility.Collapsed
                    chkFilterTaxSelected2.Visibility = Windows.Visibility.Collapsed
                    chkFilterTaxSelected3.Visibility = Windows.Visibility.Collapsed
                    chkFilterTaxSelected4.Visibility = Windows.Visibility.Collapsed

                    ' Only column 3 gets a header; the other headers keep earlier values, but
                    ' those columns are collapsed.
                    VatTextName3.Text = "Miete"
                    dgcTax3.Header = VatTextName3.Text

                    chkAll.IsChecked = False

                    dgcTax1.Visibility = Windows.Visibility.Collapsed
                    dgcTax2.Visibility = Windows.Visibility.Collapsed
                    dgcTax3.Visibility = Windows.Visibility.Visible
                    dgcTax4.Visibility = Windows.Visibility.Collapsed

                    ' With `chkFilterTaxSelected` collapsed, its `Checked` handler can no longer
                    ' enable slot 1's selectors. They and the search button are therefore enabled
                    ' directly so the tab stays usable.
                    SelectedOldTax.IsEnabled = True
                    SelectedNewTax.IsEnabled = True
                    SearchTaxButton.IsEnabled = True

                ' Single-column layout with header "MwSt-Code". Tabs 5, 6, 7 and 8 repeat this
                ' block exactly, so a change to one normally has to be copied to all five.
                Case 3
                    SelectedNewTax2.Visibility = Windows.Visibility.Collapsed
                    SelectedNewTax3.Visibility = Windows.Visibility.Collapsed
                    SelectedNewTax4.Visibility = Windows.Visibility.Collapsed

                    SelectedOldTax2.Visibility = Windows.Visibility.Collapsed
                    SelectedOldTax3.Visibility = Windows.Visibility.Collapsed
                    SelectedOldTax4.Visibility = Windows.Visibility.Collapsed

                    VatTextName2.Visibility = Windows.Visibility.Collapsed
                    VatTextName3.Visibility = Windows.Visibility.Collapsed
                    VatTextName4.Visibility = Windows.Visibility.Collapsed

                    chkFilterTaxSelected.Visibility = Windows.Visibility.Collapsed
                    chkFilterTaxSelected2.Visibility = Windows.Visibility.Collapsed
                    chkFilterTaxSelected3.Visibility = Windows.Visibility.Collapsed
                    chkFilterTaxSelected4.Visibility = Windows.Visibility.Collapsed

                    ' `VatTextName1` is collapsed in this branch only through its row of controls?
                    ' No: the label itself is never hidden here, it only gets new text that the
                    ' header then copies.
                    VatTextName1.Text = "MwSt-Code"
                    dgcTax1.Header = VatTextName1.Text

                    chkAll.IsChecked = False

                    dgcTax1.Visibility = Windows.Visibility.Visible
                    dgcTax2.Visibility = Windows.Visibility.Collapsed
                    dgcTax3.Visibility = Windows.Visibility.Collapsed
                    dgcTax4.Visibility = Windows.Visibility.Collapsed

                    SelectedOldTax.IsEnabled = True
                    SelectedNewTax.IsEnabled = True
                    SearchTaxButton.IsEnabled = True

                ' All four slots and columns are shown. Unlike the single-column tabs, no selector
                ' is enabled here; each pair stays as the markup or its filter checkbox last left
                ' it until the user ticks that checkbox.
                Case 4
                    SelectedNewTax2.Visibility = Windows.Visibility.Visible
                    SelectedNewTax3.Visibility = Windows.Visibility.Visible
                    SelectedNewTax4.Visibility = Windows.Visibility.Visible

                    SelectedOldTax2.Visibility = Windows.Visibility.Visible
                    SelectedOldTax3.Visibility = Windows.Visibility.Visible
                    SelectedOldTax4.Visibility = Windows.Visibility.Visible

                    VatTextName2.Visibility = Windows.Visibility.Visible
                    VatTextName3.Visibility = Windows.Visibility.Visible
                    VatTextName4.Visibility = Windows.Visibility.Visible

                    chkFilterTaxSelected.Visibility = Windows.Visibility.Visible
                    chkFilterTaxSelected2.Visibility = Windows.Visibility.Visible
                    chkFilterTaxSelected3.Visibility = Windows.Visibility.Visible
                    chkFilterTaxSelected4.Visibility = Windows.Visibility.Visible

                    ' For example, column 4's header becomes "Standard" because it is copied from
                    ' `VatTextName4` right after that label is set.
                    VatTextName1.Text = "Montagegebühren"
                    VatTextName2.Text = "Zuschläge"
                    VatTextName3.Text = "Abzüge"
                    VatTextName4.Text = "Standard"

                    dgcTax1.Header = VatTextName1.Text
                    dgcTax2.Header = VatTextName2.Text
                    dgcTax3.Header = VatTextName3.Text
                    dgcTax4.Header = VatTextName4.Text

                    chkAll.IsChecked = False

                    dgcTax1.Visibility = Windows.Visibility.Visible
                    dgcTax2.Visibility = Windows.Visibility.Visible
                    dgcTax3.Visibility = Windows.Visibility.Visible
                    dgcTax4.Visibility = Windows.Visibility.Visible

                ' Identical to tab 3.
                Case 5
                    SelectedNewTax2.Visibility = Windows.Visibility.Collapsed
                    SelectedNewTax3.Visibility = Windows.Visibility.Collapsed
                    SelectedNewTax4.Visibility = Windows.Visibility.Collapsed

                    SelectedOldTax2.Visibility = Windows.Visibility.Collapsed
                    SelectedOldTax3.Visibility = Windows.Visibility.Collapsed
                    SelectedOldTax4.Visibility = Windows.Visibility.Collapsed

                    VatTextName2.Visibility = Windows.Visibility.Collapsed
                    VatTextName3.Visibility = Windows.Visibility.Collapsed
                    VatTextName4.Visibility = Windows.Visibility.Collapsed

                    chkFilterTaxSelected.Visibility = Windows.Visibility.Collapsed
                    chkFilterTaxSelected2.Visibility = Windows.Visibility.Collapsed
                    chkFilterTaxSelected3.Visibility = Windows.Visibility.Collapsed
                    chkFilterTaxSelected4.Visibility = Windows.Visibility.Collapsed

                    VatTextName1.Text = "MwSt-Code"
                    dgcTax1.Header = VatTextName1.Text

                    chkAll.IsChecked = False

                    dgcTax1.Visibility = Windows.Visibility.Visible
                    dgcTax2.Visibility = Windows.Visibility.Collapsed
                    dgcTax3.Visibility = Windows.Visibility.Collapsed
                    dgcTax4.Visibility = Windows.Visibility.Collapsed

                    SelectedOldTax.IsEnabled = True
                    SelectedNewTax.IsEnabled = True
                    SearchTaxButton.IsEnabled = True

                ' Identical to tab 3.
                Case 6
                    SelectedNewTax2.Visibility = Windows.Visibility.Collapsed
                    SelectedNewTax3.Visibility = Windows.Visibility.Collapsed
                    SelectedNewTax4.Visibility = Windows.Visibility.Collapsed

                    SelectedOldTax2.Visibility = Windows.Visibility.Collapsed
                    SelectedOldTax3.Visibility = Windows.Visibility.Collapsed
                    SelectedOldTax4.Visibility = Windows.Visibility.Collapsed

                    VatTextName2.Visibility = Windows.Visibility.Collapsed
                    VatTextName3.Visibility = Windows.Visibility.Collapsed
                    VatTextName4.Visibility = Windows.Visibility.Collapsed

                    chkFilterTaxSelected.Visibility = Windows.Visibility.Collapsed
                    chkFilterTaxSelected2.Visibility = Windows.Visibility.Collapsed
                    chkFilterTaxSelected3.Visibility = Windows.Visibility.Collapsed
                    chkFilterTaxSelected4.Visibility = Windows.Visibility.Collapsed

                    VatTextName1.Text = "MwSt-Code"
                    dgcTax1.Header = VatTextName1.Text

                    chkAll.IsChecked = False

                    dgcTax1.Visibility = Windows.Visibility.Visible
                    dgcTax2.Visibility = Windows.Visibility.Collapsed
                    dgcTax3.Visibility = Windows.Visibility.Collapsed
                    dgcTax4.Visibility = Windows.Visibility.Collapsed

                    SelectedOldTax.IsEnabled = True
                    SelectedNewTax.IsEnabled = True
                    SearchTaxButton.IsEnabled = True

                ' Identical to tab 3.
                Case 7
                    SelectedNewTax2.Visibility = Windows.Visibility.Collapsed
                    SelectedNewTax3.Visibility = Windows.Visibility.Collapsed
                    SelectedNewTax4.Visibility = Windows.Visibility.Collapsed

                    SelectedOldTax2.Visibility = Windows.Visibility.Collapsed
                    SelectedOldTax3.Visibility = Windows.Visibility.Collapsed
                    SelectedOldTax4.Visibility = Windows.Visibility.Collapsed

                    VatTextName2.Visibility = Windows.Visibility.Collapsed
                    VatTextName3.Visibility = Windows.Visibility.Collapsed
                    VatTextName4.Visibility = Windows.Visibility.Collapsed

                    chkFilterTaxSelected.Visibility = Windows.Visibility.Collapsed
                    chkFilterTaxSelected2.Visibility = Windows.Visibility.Collapsed
                    chkFilterTaxSelected3.Visibility = Windows.Visibility.Collapsed
                    chkFilterTaxSelected4.Visibility = Windows.Visibility.Collapsed

                    VatTextName1.Text = "MwSt-Code"
                    dgcTax1.Header = VatTextName1.Text

                    chkAll.IsChecked = False

                    dgcTax1.Visibility = Windows.Visibility.Visible
                    dgcTax2.Visibility = Windows.Visibility.Collapsed
                    dgcTax3.Visibility = Windows.Visibility.Collapsed
                    dgcTax4.Visibility = Windows.Visibility.Collapsed

                    SelectedOldTax.IsEnabled = True
                    SelectedNewTax.IsEnabled = True
                    SearchTaxButton.IsEnabled = True

                ' Highest index handled; identical to tab 3, and any larger index falls through
                ' the `Select` untouched.
                Case 8
                    SelectedNewTax2.Visibility = Windows.Visibility.Collapsed
                    SelectedNewTax3.Visibility = Windows.Visibility.Collapsed
                    SelectedNewTax4.Visibility = Windows.Visibility.Collapsed

                    SelectedOldTax2.Visibility = Windows.Visibility.Collapsed
                    SelectedOldTax3.Visibility = Windows.Visibility.Collapsed
                    SelectedOldTax4.Visibility = Windows.Visibility.Collapsed

                    VatTextName2.Visibility = Windows.Visibility.Collapsed
                    VatTextName3.Visibility = Windows.Visibility.Collapsed
                    VatTextName4.Visibility = Windows.Visibility.Collapsed

                    chkFilterTaxSelected.Visibility = Windows.Visibility.Collapsed
                    chkFilterTaxSelected2.Visibility = Windows.Visibility.Collapsed
                    chkFilterTaxSelected3.Visibility = Windows.Visibility.Collapsed
                    chkFilterTaxSelected4.Visibility = Windows.Visibility.Collapsed

                    VatTextName1.Text = "MwSt-Code"
                    dgcTax1.Header = VatTextName1.Text


                    chkAll.IsChecked = False

                    dgcTax1.Visibility = Windows.Visibility.Visible
                    dgcTax2.Visibility = Windows.Visibility.Collapsed
                    dgcTax3.Visibility = Windows.Visibility.Collapsed
                    dgcTax4.Visibility = Windows.Visibility.Collapsed

                    SelectedOldTax.IsEnabled = True
                    SelectedNewTax.IsEnabled = True
                    SearchTaxButton.IsEnabled = True
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Checking and unchecking both end in the same view model call. The view model therefore
    ''' recomputes its selection from current state rather than from which event fired. It is not
    ''' tied to a control through `Handles`, so it runs only where it is subscribed by name.
    ''' </summary>
    Private Sub HandleCheck(sender As Object, e As Windows.RoutedEventArgs)
        If VatConverterViewModel IsNot Nothing Then
            ' Skipped silently when `DataContext` is not a `VatConverterViewModel`.
            VatConverterViewModel.UpdateAllSelected()
        End If
    End Sub

    ''' <summary>
    ''' Mirror of `HandleCheck`, kept separate so the same logic can be attached to both the checked
    ''' and unchecked events.
    ''' </summary>
    Private Sub HandleUnchecked(sender As Object, e As Windows.RoutedEventArgs)
        If VatConverterViewModel IsNot Nothing Then
            VatConverterViewModel.UpdateAllSelected()
        End If
    End Sub

    ''' <summary>
    ''' Picks the slot by comparing the sender's `Name` with string literals, so renaming a checkbox
    ''' in the markup makes its case stop matching without any error. `DirectCast` relies on every
    ''' sender listed in `Handles` being a `CheckBox`. Example: ticking `chkFilterTaxSelected3`
    ''' turns `VatTextName3` red and enables `SelectedNewTax3` and `SelectedOldTax3`. Setting
    ''' `IsChecked` from code raises `Checked` too, so the same effect follows.
    ''' </summary>
    Private Sub chkFilterTaxSelected_Checked(sender As Object, e As Windows.RoutedEventArgs) Handles chkFilterTaxSelected.Checked, chkFilterTaxSelected2.Checked, chkFilterTaxSelected3.Checked, chkFilterTaxSelected4.Checked
        Select Case DirectCast(sender, CheckBox).Name
            Case "chkFilterTaxSelected"
                ' A new brush is created on each check; the red label shows that this slot's
                ' filter is active.
                VatTextName1.Foreground = New Windows.Media.SolidColorBrush(Windows.Media.Colors.Red)
                SelectedNewTax.IsEnabled = True
                SelectedOldTax.IsEnabled = True
            Case "chkFilterTaxSelected2"
                VatTextName2.Foreground = New Windows.Media.SolidColorBrush(Windows.Media.Colors.Red)
                SelectedNewTax2.IsEnabled = True
                SelectedOldTax2.IsEnabled = True
            Case "chkFilterTaxSelected3"
                VatTextName3.Foreground = New Windows.Media.SolidColorBrush(Windows.Media.Colors.Red)
                SelectedNewTax3.IsEnabled = True
                SelectedOldTax3.IsEnabled = True
            Case "chkFilterTaxSelected4"
                VatTextName4.Foreground = New Windows.Media.SolidColorBrush(Windows.Media.Colors.Red)
                SelectedNewTax4.IsEnabled = True
                SelectedOldTax4.IsEnabled = True
        End Select
    End Sub

    ''' <summary>
    ''' Reverses the checked handler for the same slot. It resets the label to black and disables
    ''' the selector pair. Example: unticking `chkFilterTaxSelected2` clears `SelectedOldTax2`,
    ''' blackens `VatTextName2` and disables both slot 2 selectors.
    ''' </summary>
    Private Sub chkFilterTaxSelected_Unchecked(sender As Object, e As Windows.RoutedEventArgs) Handles chkFilterTaxSelected.Unchecked, chkFilterTaxSelected2.Unchecked, chkFilterTaxSelected3.Unchecked, chkFilterTaxSelected4.Unchecked
        Select Case DirectCast(sender, CheckBox).Name
            Case "chkFilterTaxSelected"
                ' Only the old-tax selector is cleared. The new-tax selector keeps its item while
                ' it is disabled, and that item is still there when the box is ticked again.
                SelectedOldTax.SelectedItem = Nothing
                VatTextName1.Foreground = New Windows.Media.SolidColorBrush(Windows.Media.Colors.Black)
                SelectedNewTax.IsEnabled = False
                SelectedOldTax.IsEnabled = False
            Case "chkFilterTaxSelected2"
                SelectedOldTax2.SelectedItem = Nothing
                VatTextName2.Foreground = New Windows.Media.SolidColorBrush(Windows.Media.Colors.Black)
                SelectedNewTax2.IsEnabled = False
                SelectedOldTax2.IsEnabled = False
            Case "chkFilterTaxSelected3"
                SelectedOldTax3.SelectedItem = Nothing
                VatTextName3.Foreground = New Windows.Media.SolidColorBrush(Windows.Media.Colors.Black)
                SelectedNewTax3.IsEnabled = False
                SelectedOldTax3.IsEnabled = False
            Case "chkFilterTaxSelected4"
                SelectedOldTax4.SelectedItem = Nothing
                VatTextName4.Foreground = New Windows.Media.SolidColorBrush(Windows.Media.Colors.Black)
                SelectedNewTax4.IsEnabled = False
                SelectedOldTax4.IsEnabled = False
        End Select
    End Sub


    ''' <summary>
    ''' `InitializeComponent` builds the controls declared in the markup and assigns the named
    ''' fields. Every handler here dereferences those fields, so it must run before any of them can
    ''' fire.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
