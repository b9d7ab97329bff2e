Imports System.Windows.Media
Imports Ixtelix.Windows.Tools

Namespace FontSelector

    ''' <summary>
    ''' Dialog to choose a font (family, size, bold, italic) and, where asked for, its colour.
    ''' Font holds the choice: set it before ShowDialog, read it after OK.
    ''' </summary>
    Public Class ColorFontWindow
        Inherits Window

        ''' <summary>
        ''' Families are displayed by their Source name, and ShowFont also matches by Source, so the
        ''' list text and the lookup key are the same string.
        ''' </summary>
        Private ReadOnly lstFamily As New ListBox With {.Height = 200, .DisplayMemberPath = "Source"}
        Private ReadOnly txtSize As New TextBox
        Private ReadOnly chkBold As New CheckBox With {.Content = "Bold"}
        Private ReadOnly chkItalic As New CheckBox With {.Content = "Italic"}
        ''' <summary>
        ''' Items are KeyValuePair(name, Color). Key is shown, and Value is what SelectedValue
        ''' accepts and returns, so ShowFont can select by a Color and OkClick can read one back.
        ''' </summary>
        Private ReadOnly cboColor As New ComboBox With {.DisplayMemberPath = "Key", .SelectedValuePath = "Value"}

        Public Property Font As FontInfo

        ''' <summary>
        ''' The three flags only collapse controls. ShowFont still fills hidden controls and OkClick
        ''' still reads them, so a hidden bold box carries the incoming weight into the result
        ''' unchanged.
        ''' </summary>
        Public Sub New(showColor As Boolean, showSize As Boolean, showStyle As Boolean)
            Title = "Font"
            Width = 320
            SizeToContent = SizeToContent.Height
            WindowStartupLocation = WindowStartupLocation.CenterOwner
            lstFamily.ItemsSource = Fonts.SystemFontFamilies.OrderBy(Function(f) f.Source).ToList()
            ' Reflection over the static properties of Colors, read with GetValue(Nothing) because
            ' they are shared. It yields one named entry per predefined colour.
            cboColor.ItemsSource = GetType(Colors).GetProperties().Select(Function(p) New KeyValuePair(Of String, Color)(p.Name, CType(p.GetValue(Nothing), Color))).ToList()
            txtSize.Visibility = If(showSize, Visibility.Visible, Visibility.Collapsed)
            chkBold.Visibility = If(showStyle, Visibility.Visible, Visibility.Collapsed)
            chkItalic.Visibility = chkBold.Visibility
            cboColor.Visibility = If(showColor, Visibility.Visible, Visibility.Collapsed)
            Dim btnOk As New Button With {.Content = "OK", .IsDefault = True, .MinWidth = 70, .Margin = New Thickness(0, 0, 5, 0)}
            Dim btnCancel As New Button With {.Content = "Cancel", .IsCancel = True, .MinWidth = 70}
            AddHandler btnOk.Click, AddressOf OkClick
            Dim buttons As New StackPanel With {.Orientation = Orientation.Horizontal, .HorizontalAlignment = HorizontalAlignment.Right, .Margin = New Thickness(0, 10, 0, 0)}
            buttons.Children.Add(btnOk)
            buttons.Children.Add(btnCancel)
            Dim panel As New StackPanel With {.Margin = New Thickness(10)}
            For Each element As UIElement In {lstFamily, txtSize, chkBold, chkItalic, cboColor, buttons}
                panel.Children.Add(element)
            Next
            Content = panel
            ' Filling the controls waits for Loaded, so a Font assigned after construction but
            ' before ShowDialog is still shown.
            AddHandler Loaded, AddressOf ShowFont
        End Sub

        Private Sub ShowFont(sender As Object, e As RoutedEventArgs)
            If Font Is Nothing Then Return
            ' The family is looked up by its Source text. If no system family has that Source, the
            ' selection becomes Nothing and the scroll call has nothing to bring into view.
            If Font.Family IsNot Nothing Then lstFamily.SelectedItem = Fonts.SystemFontFamilies.FirstOrDefault(Function(f) f.Source = Font.Family.Source)
            lstFamily.ScrollIntoView(lstFamily.SelectedItem)
            ' ToString and the Double.TryParse in OkClick both use the current culture, so a
            ' displayed size such as 10.5 parses back to the same value.
            txtSize.Text = Font.Size.ToString()
            ' Only exactly Bold checks the box; SemiBold, for example, shows unchecked, and
            ' pressing OK then writes Normal.
            chkBold.IsChecked = Font.Weight = FontWeights.Bold
            chkItalic.IsChecked = Font.Style = FontStyles.Italic
            If Font.BrushColor IsNot Nothing Then cboColor.SelectedValue = Font.BrushColor.Color
        End Sub

        Private Sub OkClick(sender As Object, e As RoutedEventArgs)
            Dim size As Double
            ' Family comes from the list, else from the previous Font. Size comes from the text
            ' when it parses to a value above 0, else from the previous Font, else 12. For
            ' example, "abc" with no Font gives 12.0, and "0" with a previous size of 10 gives 10.
            Dim result As New FontInfo(If(TryCast(lstFamily.SelectedItem, FontFamily), Font?.Family), If(Double.TryParse(txtSize.Text, size) AndAlso size > 0, size, If(Font?.Size, 12.0)))
            result.Weight = If(chkBold.IsChecked = True, FontWeights.Bold, FontWeights.Normal)
            result.Style = If(chkItalic.IsChecked = True, FontStyles.Italic, FontStyles.Normal)
            ' Stretch cannot be edited here; it is carried over from the incoming Font, or is
            ' Normal when there is none.
            result.Stretch = If(Font Is Nothing, FontStretches.Normal, Font.Stretch)
            ' A chosen colour wins. Otherwise the incoming brush is reused, and with neither,
            ' BrushColor stays as the FontInfo constructor left it.
            If cboColor.SelectedValue IsNot Nothing Then
                result.BrushColor = New SolidColorBrush(CType(cboColor.SelectedValue, Color))
            ElseIf Font?.BrushColor IsNot Nothing Then
                result.BrushColor = Font.BrushColor
            End If
            ' Font is replaced only on OK. Cancel leaves the caller's Font untouched, so it should
            ' be read only when ShowDialog returns True.
            Font = result
            DialogResult = True
        End Sub

    End Class

End Namespace
